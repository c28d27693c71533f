' Coordinates the delivery notes (remitos) of the session's branch: it holds the current remito,
' its lines and related entities, searches remitos and products, validates lines, and writes
' remitos and their stock movements. All writes go through the connection and transaction from
' getConn/gettrn, and no method here commits, so the caller owns the commit. A single Movimiento
' instance is reused for every stock movement; its fields are overwritten before each Insert.
' Lines can be built from an invoice (CargarProductosDeFactura), checked (ControlarProductos_stk,
' ControlarProdDeposito), then saved by PresistirRemito, PersistirAnulacion or
' PersistirReingresarProductos depending on the remito's state.
Imports modEntities, System.Windows.Forms
Public Class ClsRemito : Inherits ClsMain
    ''' <summary>
    ''' Comma-separated producto_stk ids of the current remito's lines, rebuilt by FindProductos_Stk
    ''' on each call and passed as the exclusion filter of the product search.
    ''' </summary>
    Dim blacklist As String
    ''' <summary>
    ''' Shared loop counter, used by the quantity loop in CargarProductosDeFactura.
    ''' </summary>
    Dim i As Integer
    Private _Remito As Remito
    Private _Usuario As usuario
    Private _Remito_linea As remito_linea
    Private _Movimiento As modEntities.movimiento
    Private Property _Producto_Stk As producto_stk
    Private Property _Material As material
    Private Property _Rubro As rubro
    Private _MesaEntradaLinea As mesa_entrada_linea

    Private _Factura As factura
    Private _Entidad As entidad
    Private Property _lst_Remito As List(Of remito)
    Private Property _Remitos_pendientes_sucural As List(Of remito)
    Private Property _Remitos_confirmados_sucural As List(Of remito)
    Private Property _Prod_Buffer As List(Of producto)
    Private Property _Productos_Buscados As List(Of producto_stk)
    Private Property _Entidades As List(Of entidad)
    Private Property _lst_Orden As List(Of orden)

    ''' <summary>
    ''' Remitos whose ids BuscarRemitos removes from its results after each query.
    ''' </summary>
    Private Property _blkLstRemito As List(Of remito)

    ''' <summary>
    ''' Like most properties below, the getter creates an empty instance when the field is Nothing,
    ''' so readers never see Nothing. Assigning Nothing resets it, and the next read returns a fresh
    ''' object; CargarProductosDeFactura relies on this to start each line from a blank
    ''' remito_linea.
    ''' </summary>
    Public Property Entidades() As List(Of entidad)
        Get
            If _Entidades Is Nothing Then
                _Entidades = New List(Of entidad)
            End If
            Return _Entidades
        End Get
        Set(ByVal value As List(Of entidad))
            _Entidades = value
        End Set
    End Property
    Public Property Producto_Stk As producto_stk
        Get
            If _Producto_Stk Is Nothing Then
                _Producto_Stk = New producto_stk
            End If
            Return _Producto_Stk
        End Get
        Set(value As producto_stk)
            _Producto_Stk = value
        End Set
    End Property

    Public Property Material As material
        Get
            If _Material Is Nothing Then
                _Material = New material
            End If
            Return _Material
        End Get
        Set(value As material)
            _Material = value
        End Set
    End Property

    Public Property Rubro As rubro
        Get
            If _Rubro Is Nothing Then
                _Rubro = New rubro
            End If
            Return _Rubro
        End Get
        Set(value As rubro)
            _Rubro = value
        End Set
    End Property

    Public Property Movimiento As movimiento
        Get
            If _Movimiento Is Nothing Then
                _Movimiento = New movimiento
            End If
            Return _Movimiento
        End Get
        Set(value As movimiento)
            _Movimiento = value
        End Set
    End Property

    Public Property Remito As modEntities.remito
        Get
            If _Remito Is Nothing Then
                _Remito = New remito
            End If
            Return _Remito
        End Get
        Set(value As modEntities.remito)
            _Remito = value
        End Set
    End Property

    Public Property Remito_linea As remito_linea
        Get
            If _Remito_linea Is Nothing Then
                _Remito_linea = New remito_linea
            End If
            Return _Remito_linea
        End Get
        Set(value As remito_linea)
            _Remito_linea = value
        End Set
    End Property

    Public Property Usuario As usuario
        Get
            If _Usuario Is Nothing Then
                _Usuario = New usuario
            End If
            Return _Usuario
        End Get
        Set(value As usuario)
            _Usuario = value
        End Set
    End Property

    Public Property MesaEntradaLinea As mesa_entrada_linea
        Get
            If _MesaEntradaLinea Is Nothing Then
                _MesaEntradaLinea = New mesa_entrada_linea
            End If
            Return _MesaEntradaLinea
        End Get
        Set(value As mesa_entrada_linea)
            _MesaEntradaLinea = value
        End Set
    End Property


    Public Property lst_Remito As List(Of remito)
        Get
            If _lst_Remito Is Nothing Then
                _lst_Remito = New List(Of remito)
            End If
            Return _lst_Remito
        End Get
        Set(value As List(Of remito))
            _lst_Remito = value
        End Set
    End Property

    Public Property Remitos_pendientes_sucural As List(Of remito)
        Get
            If _Remitos_pendientes_sucural Is Nothing Then
                _Remitos_pendientes_sucural = New List(Of remito)
            End If
            ' The query runs on every read with the "si" flag for the session's branch, so the
            ' value stored by the setter or the check above is replaced each time.
            _Remitos_pendientes_sucural = remito.FillListByParameters(False, ClsVariablesSesion.Instancia.Sucursal.id, 0, -1, "si", Date.MinValue, Date.MinValue, Nothing, False, False, 0, 0, Nothing, Nothing, False)
            Return _Remitos_pendientes_sucural
        End Get
        Set(value As List(Of remito))
            _Remitos_pendientes_sucural = value
        End Set
    End Property

    Public Property Remitos_confirmados_sucural As List(Of remito)
        Get
            If _Remitos_confirmados_sucural Is Nothing Then
                _Remitos_confirmados_sucural = New List(Of remito)
            End If
            ' Same query as Remitos_pendientes_sucural but with the "no" flag; it is re-run on
            ' each read.
            _Remitos_confirmados_sucural = remito.FillListByParameters(False, ClsVariablesSesion.Instancia.Sucursal.id, 0, -1, "no", Date.MinValue, Date.MinValue, Nothing, False, False, 0, 0, Nothing, Nothing, False)
            Return _Remitos_confirmados_sucural
        End Get
        Set(value As List(Of remito))
            _Remitos_confirmados_sucural = value
        End Set
    End Property

    Public Property Productos_Buscados() As List(Of producto_stk)
        Get
            If _Productos_Buscados Is Nothing Then
                _Productos_Buscados = New List(Of producto_stk)
            End If
            Return _Productos_Buscados
        End Get
        Set(ByVal value As List(Of producto_stk))
            _Productos_Buscados = value
        End Set
    End Property

    Public Property Entidad As entidad
        Get
            If _Entidad Is Nothing Then
                _Entidad = New entidad
            End If
            Return _Entidad
        End Get
        Set(value As entidad)
            _Entidad = value
        End Set
    End Property

    Public Property lst_Orden As List(Of orden)
        Get
            If _lst_Orden Is Nothing Then
                _lst_Orden = New List(Of orden)
            End If
            Return _lst_Orden
        End Get
        Set(value As List(Of orden))
            _lst_Orden = value
        End Set
    End Property

    Public Property Factura As factura
        Get
            If _Factura Is Nothing Then
                _Factura = New factura
            End If
            Return _Factura
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property

    Public Property blkLstRemito As List(Of remito)
        Get
            If _blkLstRemito Is Nothing Then
                _blkLstRemito = New List(Of remito)
            End If
            Return _blkLstRemito
        End Get
        Set(value As List(Of remito))
            _blkLstRemito = value
        End Set
    End Property

    ''' <summary>
    ''' tipo picks the branch filter: "ambos" passes the session branch as both origin and
    ''' destination; "emitidos" and "recibidos" also filter by entidad.id, so entidad must be
    ''' supplied for those two. Any other tipo leaves lst_Remito as it was, and the blacklist filter
    ''' below still applies.
    ''' </summary>
    Public Sub BuscarRemitos(pendientes As String, tipo As String, Optional entidad As entidad = Nothing)
        Select Case tipo
            Case "ambos"
                lst_Remito = remito.FillListByParameters(True, ClsVariablesSesion.Instancia.Sucursal.id, ClsVariablesSesion.Instancia.Sucursal.id, 0, pendientes, Date.MinValue, Date.MinValue, Nothing, False, False, 0, 0, Nothing, Nothing, False)

            Case "emitidos"
                lst_Remito = remito.FillListByParameters(False, ClsVariablesSesion.Instancia.Sucursal.id, 0, 0, pendientes, Date.MinValue, Date.MinValue, Nothing, False, True, entidad.id, 0, Nothing, Nothing, False)
            Case "recibidos"
                lst_Remito = remito.FillListByParameters(False, 0, ClsVariablesSesion.Instancia.Sucursal.id, 0, pendientes, Date.MinValue, Date.MinValue, Nothing, False, False, 0, entidad.id, Nothing, Nothing, False)
        End Select
        If Not blkLstRemito.Count = 0 Then
            ' Drops every result whose id matches a remito in blkLstRemito, e.g. results 3, 7 and
            ' 9 with 7 blacklisted leave 3 and 9.
            lst_Remito.RemoveAll(Function(x) blkLstRemito.Exists(Function(y) y.id = x.id))
        End If
    End Sub

    ''' <summary>
    ''' Works by EstadoFila: "N" inserts the remito, its lines and egress movements; "U" stamps
    ''' delivery, updates, and books ingress movements; any other state returns True without
    ''' writing. With persistir True a failure rolls back and shows the message, returning False;
    ''' with False it rethrows a new Exception carrying only the message, so the caller decides
    ''' about the transaction.
    ''' </summary>
    Public Function PresistirRemito(Optional persistir As Boolean = True) As Boolean
        If Me.Remito.EstadoFila = "N" Then
            Try
                With Me.Remito
                    ' Insert returns the new id, which must be stored before the lines are
                    ' inserted because each line takes it as remito_id.
                    .id = .Insert(Me.getConn, Me.gettrn)

                    For Each rl In .lst_RemitoLinea
                        rl.remito_id = .id
                        rl.EstadoFila = "N"
                        rl.Insert(Me.getConn, Me.gettrn)


                        ' Only lines tied to a stock item move stock; free-text lines are saved
                        ' without a movement.
                        If rl.producto_stk_id > 0 Then
                            Me.Movimiento.estado = "TRASLADO"
                            Me.Movimiento.producto_stk_id = rl.producto_stk_id
                            ' A branch destination books the egress from the product's own
                            ' deposit; an external entity books it from that entity's first
                            ' provider deposit and fails the whole remito when it has none. When
                            ' neither destination is set, deposito_id and the state id keep
                            ' whatever the previous line left in Movimiento.
                            If (.sucursal_destino_id > 0) Then
                                Me.Movimiento.deposito_id = rl.Producto_Stk.v_deposito_id
                                Me.Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("TRASLADO SUCURSAL", "EGRESO")
                            ElseIf Not (.entidad_destino_id = 0) Then
                                If .EntidadDestino.vLstDepositoEntidadProv.Count = 0 Then Throw New Exception("No se pudo crear un depósito para el proveedor")
                                Me.Movimiento.deposito_id = .EntidadDestino.vLstDepositoEntidadProv.First.deposito_id
                                Me.Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("TRASLADO EXTERNO", "EGRESO")
                            End If
                            Me.Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                            Me.Movimiento.EstadoFila = "N"
                            Me.Movimiento.remito_id = rl.Remito.id
                            Me.Movimiento.Insert(Me.getConn, Me.gettrn)
                        End If
                    Next
                End With
                Return True
            Catch ex As Exception
                If persistir Then
                    Me.gettrn.Rollback()
                    MessageBox.Show(ex.Message)
                Else
                    Throw New Exception(ex.Message)
                End If
                Return False
            End Try
        ElseIf Me.Remito.EstadoFila = "U" Then
            Try
                With Me.Remito
                    ' Receiving marks the remito delivered with FechaHora before updating it.
                    .entregado = FechaHora
                    .Update(Me.getConn, Me.gettrn)
                    For Each rl In .lst_RemitoLinea
                        rl.Update(Me.getConn, Me.gettrn)


                        If rl.producto_stk_id > 0 Then
                            Me.Movimiento.estado = "RECIBIDO"
                            Me.Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("RECIBIDO", "INGRESO")
                            Me.Movimiento.producto_stk_id = rl.producto_stk_id
                            ' The ingress goes to each line's destination deposit, so lines must
                            ' have deposito_destino_id set first (see ControlarProdDeposito).
                            Me.Movimiento.deposito_id = rl.deposito_destino_id
                            Me.Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                            Me.Movimiento.EstadoFila = "N"
                            Me.Movimiento.remito_id = rl.Remito.id
                            Me.Movimiento.Insert(Me.getConn, Me.gettrn)
                        End If
                    Next
                End With
                Return True
            Catch ex As Exception
                If persistir Then
                    Me.gettrn.Rollback()
                    MessageBox.Show(ex.Message)
                Else
                    Throw New Exception(ex.Message)
                End If
                Return False
            End Try
        End If
        Return True
    End Function
    ''' <summary>
    ''' Cancels a remito: updates it and returns stock to each line's origin deposit with a
    ''' "RE-ANULADO" ingress. Lines with deposito_origen_id 0 get no movement. Any failure rolls
    ''' back and shows the message.
    ''' </summary>
    Public Function PersistirAnulacion() As Boolean
        Try
            With Me.Remito
                .Update(Me.getConn, Me.gettrn)
                For Each rl In .lst_RemitoLinea
                    If rl.deposito_origen_id > 0 Then
                        Me.Movimiento.producto_stk_id = rl.producto_stk_id
                        Me.Movimiento.estado = "INGRESO"
                        Me.Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("RE-ANULADO", "INGRESO")
                        Me.Movimiento.deposito_id = rl.deposito_origen_id
                        Me.Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                        Me.Movimiento.EstadoFila = "N"
                        Me.Movimiento.remito_id = rl.Remito.id
                        Me.Movimiento.Insert(Me.getConn, Me.gettrn)
                    End If
                Next
            End With
            Return True
        Catch ex As Exception
            Me.gettrn.Rollback()
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Searches stock items by code in the session's branch, excluding items already on the remito.
    ''' For lines with producto_stk_id 12 and 15, blacklist becomes "12,15," and then "12,15" after
    ''' the trailing comma is cut.
    ''' </summary>
    Public Sub FindProductos_Stk(Optional ByVal cod As String = "")
        blacklist = ""
        If Me.Remito.lst_RemitoLinea.Count > 0 Then
            For Each rl In Me.Remito.lst_RemitoLinea
                blacklist += rl.producto_stk_id & ","
            Next
            If blacklist <> "" Then
                blacklist = blacklist.Remove(blacklist.Length - 1, 1)
            End If
        End If

        Me.Productos_Buscados = producto_stk.FillListByParameters(False, blacklist, "", cod, "", "", ClsVariablesSesion.Instancia.Sucursal.id)
    End Sub

    ''' <summary>
    ''' Clears the current destination first, so a failed lookup leaves the remito without one. With
    ''' several matches only the first becomes EntidadDestino; the list is then emptied.
    ''' </summary>
    Public Function FindPersonaByNro_Documento(nro_documento As UInt32) As Boolean
        Me.Remito.EntidadDestino = Nothing
        Entidades.Clear()
        Me.Entidades = entidad.FillListByFilter(Me.getConn, "", "", nro_documento, "", "TODOS", False, "")
        If Me.Entidades.Count > 0 Then
            Me.Remito.EntidadDestino = Me.Entidades.Item(0)
            Me.Entidades.Clear()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the cod_bar of the first line whose product is not in stock, or "" when every line
    ''' passes or the remito has no lines.
    ''' </summary>
    Public Function ControlarProductos_stk() As String
        For Each rl In Me.Remito.lst_RemitoLinea
            If Not rl.Producto_Stk.isStock Then
                Return rl.Producto_Stk.cod_bar
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' False as soon as any line lacks a destination deposit; an empty line list gives True.
    ''' </summary>
    Public Function ControlarProdDeposito() As Boolean
        If Me.Remito.lst_RemitoLinea.Where(Function(rl) rl.deposito_destino_id = 0).Count > 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Each line's product is cloned, so changes to the returned list do not touch the remito's
    ''' lines.
    ''' </summary>
    Public Function ArmarListaProd() As List(Of producto_stk)
        Dim Lprod = New List(Of producto_stk)
        For Each rl In Me.Remito.lst_RemitoLinea
            Lprod.Add(rl.Producto_Stk.Clone)
        Next
        Return Lprod
    End Function

    ''' <summary>
    ''' Books a "RECIBIDO" ingress into the destination deposit for each line flagged v_reingresar
    ''' that has a stock item, then stamps and updates the remito only when v_entregadoTotal holds.
    ''' There is no error handling here; exceptions reach the caller with the transaction still
    ''' open.
    ''' </summary>
    Public Sub PersistirReingresarProductos()
        For Each rl In Me.Remito.lst_RemitoLinea.Where(Function(l) l.v_reingresar).ToList
            If rl.producto_stk_id > 0 Then
                Me.Movimiento.estado = "RECIBIDO"
                Me.Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("RECIBIDO", "INGRESO")
                Me.Movimiento.producto_stk_id = rl.producto_stk_id
                Me.Movimiento.deposito_id = rl.deposito_destino_id
                Me.Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                Me.Movimiento.EstadoFila = "N"
                Me.Movimiento.remito_id = rl.Remito.id
                Me.Movimiento.Insert(Me.getConn, Me.gettrn)
                ' Clears the product's movement list after the insert, so it no longer holds the
                ' list from before this movement.
                rl.Producto_Stk.lst_Movimiento = Nothing
            End If
        Next
        If Me.Remito.v_entregadoTotal Then
            Me.Remito.entregado = FechaHora
            Me.Remito.Update(Me.getConn, Me.gettrn)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless Factura.id is above 0. If the invoice has stock items, one line per item
    ''' is added; otherwise lines are made from the invoice lines for the quantity not yet covered
    ''' by remitos.
    ''' </summary>
    Public Sub CargarProductosDeFactura()
        If Me.Factura.id > 0 Then
            Me.Productos_Buscados = producto_stk.FillListByFactura(Me.Factura.id)
            If Productos_Buscados.Count > 0 Then
                For Each pc In Productos_Buscados
                    ' Resetting to Nothing makes the getter hand out a new line, and a clone is
                    ' added, so each added line is a separate object.
                    Me.Remito_linea = Nothing
                    With Me.Remito_linea
                        .EstadoFila = "N"
                        .remito_id = Me.Remito.id
                        .producto_stk_id = pc.id
                        .descripcion = pc.DescMarc
                        ' Origin deposit is the deposit of the item's last movement; an item with
                        ' an empty lst_Movimiento makes Last throw.
                        .deposito_origen_id = pc.lst_Movimiento.Last.deposito_id
                        Me.Remito.lst_RemitoLinea.Add(Me.Remito_linea.Clone)
                    End With
                Next
            Else
                Dim lid_restantes As List(Of remito_linea)
                lid_restantes = remito_linea.FillListByFacturaLineaIds(Me.Factura.lst_FacturaLinea.Select(Function(x) x.id).ToList, Me.getConn)
                ' Remaining quantity is the invoice line's cantidad minus the remito lines already
                ' referencing it, e.g. cantidad 5 with 2 existing remito lines gives 3; lines at 0
                ' or below are skipped.
                For Each linea In Me.Factura.lst_FacturaLinea.Select(Function(fl) New BindingClass(Of factura_linea, Decimal)(fl, fl.cantidad - lid_restantes.FindAll(Function(x) x.factura_linea_id = fl.id).Count)).Where(Function(b) b.cant > 0).ToList
                    ' One remito line per unit; CInt rounds a fractional remainder to the nearest
                    ' whole number, with halves going to the even number (2.5 gives 2).
                    For i = 1 To CInt(linea.cant)
                        Me.Remito_linea = Nothing
                        With Me.Remito_linea
                            .EstadoFila = "N"
                            ' These lines link to the remito object and the invoice line rather
                            ' than to a stock item, so PresistirRemito books no movement for them.
                            .Remito = Me.Remito
                            .descripcion = linea.fl.descripcion
                            .Factura_Linea = linea.fl
                            .factura_linea_id = linea.fl.id
                            Me.Remito.lst_RemitoLinea.Add(Me.Remito_linea.Clone)
                        End With
                    Next
                Next
            End If

        End If
    End Sub
End Class
