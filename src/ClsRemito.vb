' Holds the working state for creating, receiving and cancelling a delivery note and its lines for
' the session's branch, and writes them through the inherited getConn and gettrn. Search methods
' fill the lists (lst_Remito, Productos_Buscados, Entidades) from static FillList calls filtered
' by ClsVariablesSesion. The persist methods insert or update the note and its lines, then insert
' one stock movement per line with a stock product, reusing the single Movimiento object. On
' success they set Remito to Nothing, so the next read of Remito starts a fresh empty note. Commit
' is left to the caller; on failure PresistirRemito and PersistirAnulacion roll back here.
Imports modEntidad
Imports modEntities

Public Class ClsRemito
    Inherits modEntities.ClsMain

    Private blacklist As String
    Private i As Integer

    ''' <summary>
    ''' Each public property over these fields creates an empty instance on first read and again
    ''' after being set to Nothing, so callers never get Nothing back; the persist methods rely on
    ''' this to reset the note.
    ''' </summary>
    Private _Remito As Remito
    Private _Usuario As usuario
    Private _Remito_linea As Remito_linea
    Private _Movimiento As Movimiento

    Private _MesaEntradaLinea As mesa_entrada_linea
    Private _Factura As Factura
    Private _Entidad As Entidad

    Private Property _Producto_Stk As Producto_Stk
    Private Property _Material As material
    Private Property _Rubro As rubro

    ''' <summary>
    ''' A single Movimiento instance is reused for every movement row; fields are overwritten before
    ''' each Insert, so a field a branch does not set keeps the value from the previous line.
    ''' </summary>
    Public Property Movimiento As Movimiento
        Get
            If _Movimiento Is Nothing Then _Movimiento = New Movimiento
            Return _Movimiento
        End Get
        Set(value As Movimiento)
            _Movimiento = value
        End Set
    End Property

    Public Property Remito As Remito
        Get
            If _Remito Is Nothing Then _Remito = New Remito()
            Return _Remito
        End Get
        Set(value As Remito)
            _Remito = value
        End Set
    End Property

    Public Property Remito_linea As Remito_linea
        Get
            If (_Remito_linea Is Nothing) Then
                _Remito_linea = New Remito_linea
            End If
            Return _Remito_linea
        End Get
        Set(value As Remito_linea)
            _Remito_linea = value
        End Set
    End Property

    Public Property Usuario As usuario
        Get
            If _Usuario Is Nothing Then _Usuario = New usuario
            Return _Usuario
        End Get
        Set(value As usuario)
            _Usuario = value
        End Set
    End Property

    Public Property Material As material
        Get
            If _Material Is Nothing Then _Material = New material()
            Return _Material
        End Get
        Set(value As material)
            _Material = value
        End Set
    End Property

    Public Property Producto_Stk As Producto_Stk
        Get
            If _Producto_Stk Is Nothing Then _Producto_Stk = New Producto_Stk()
            Return _Producto_Stk
        End Get
        Set(value As Producto_Stk)
            _Producto_Stk = value
        End Set
    End Property

    Public Property Rubro As rubro
        Get
            If _Rubro Is Nothing Then _Rubro = New rubro()
            Return _Rubro
        End Get
        Set(value As rubro)
            _Rubro = value
        End Set
    End Property

    Public Property MesaEntradaLinea As mesa_entrada_linea
        Get
            If (_MesaEntradaLinea Is Nothing) Then
                _MesaEntradaLinea = New mesa_entrada_linea
            End If
            Return _MesaEntradaLinea
        End Get
        Set(value As mesa_entrada_linea)
            _MesaEntradaLinea = value
        End Set
    End Property

    Public Property Factura As Factura
        Get
            If (_Factura Is Nothing) Then
                _Factura = New Factura
            End If
            Return _Factura
        End Get
        Set(value As Factura)
            _Factura = value
        End Set
    End Property

    Public Property Entidad As Entidad
        Get
            If (_Entidad Is Nothing) Then
                _Entidad = New Entidad()
            End If
            Return _Entidad
        End Get
        Set(value As Entidad)
            _Entidad = value
        End Set
    End Property

    Private Property _lst_Remito As List(Of remito)
    Private Property _Remitos_pendientes_sucural As List(Of remito)
    Private Property _Remitos_confirmados_sucural As List(Of remito)
    Private Property _Prod_Buffer As List(Of producto)
    Private Property _Productos_Buscados As List(Of Producto_Stk)
    Private Property _Entidades As List(Of entidad)
    Private Property _lst_Orden As List(Of orden)
    Private Property _blkLstRemito As List(Of Remito)

    Public Property Entidades As List(Of Entidad)
        Get
            If _Entidades Is Nothing Then _Entidades = New List(Of Entidad)
            Return _Entidades
        End Get
        Set(value As List(Of Entidad))
            _Entidades = value
        End Set
    End Property

    Public Property lst_Remito As List(Of remito)
        Get
            If _lst_Remito Is Nothing Then _lst_Remito = New List(Of remito)
            Return Me._lst_Remito
        End Get
        Set(value As List(Of remito))
            Me._lst_Remito = value
        End Set
    End Property


    Public Property Productos_Buscados As List(Of Producto_Stk)
        Get
            If _Productos_Buscados Is Nothing Then _Productos_Buscados = New List(Of Producto_Stk)
            Return _Productos_Buscados
        End Get
        Set(value As List(Of Producto_Stk))
            _Productos_Buscados = value
        End Set
    End Property


    ''' <summary>
    ''' Re-queried on every read with "si" and the session branch as origin, so a value assigned
    ''' through the setter is replaced on the next read.
    ''' </summary>
    Public Property Remitos_pendientes_sucural As List(Of remito)
        Get
            If _Remitos_pendientes_sucural Is Nothing Then _Remitos_pendientes_sucural = New List(Of remito)
            _Remitos_pendientes_sucural = remito.FillListByParameters(False, ClsVariablesSesion.Instancia.Sucursal.id, 0, -1, "si")
            Return Me._Remitos_pendientes_sucural
        End Get
        Set(value As List(Of remito))
            Me._Remitos_pendientes_sucural = value
        End Set
    End Property

    Public Property Remitos_confirmados_sucural As List(Of remito)
        Get
            If _Remitos_confirmados_sucural Is Nothing Then _Remitos_confirmados_sucural = New List(Of remito)
            ' Same query as the pending list but with "no" in the last argument.
            _Remitos_confirmados_sucural = remito.FillListByParameters(False, ClsVariablesSesion.Instancia.Sucursal.id, 0, -1, "no")
            Return Me._Remitos_confirmados_sucural
        End Get
        Set(value As List(Of remito))
            Me._Remitos_confirmados_sucural = value
        End Set
    End Property

    Public Property lst_Orden As List(Of orden)
        Get
            If _lst_Orden Is Nothing Then _lst_Orden = New List(Of orden)
            Return Me._lst_Orden
        End Get
        Set(value As List(Of orden))
            Me._lst_Orden = value
        End Set
    End Property

    ''' <summary>
    ''' Notes whose ids BuscarRemitos removes from its result; while the list is empty nothing is
    ''' removed.
    ''' </summary>
    Public Property blkLstRemito As List(Of Remito)
        Get
            If _blkLstRemito Is Nothing Then _blkLstRemito = New List(Of Remito)
            Return _blkLstRemito
        End Get
        Set(value As List(Of Remito))
            _blkLstRemito = value
        End Set
    End Property
    ''' <summary>
    ''' tipo picks which slot gets the session branch id: "ambos" uses it as origin and destination,
    ''' "emitidos" as origin, "recibidos" as destination. The last two read entidad.id, so entidad
    ''' must be passed for them. Any other tipo leaves lst_Remito as it was, and the filters below
    ''' still run on it.
    ''' </summary>
    Public Sub BuscarRemitos(pendientes As String, tipo As String, Optional entidad As Entidad = Nothing)
        ''los pendientes y recibidos son los que ingresan, o sea son destino_id
        Select Case tipo
            Case "ambos"
                Me.lst_Remito = remito.
                    FillListByParameters(True, ClsVariablesSesion.Instancia.Sucursal.id, ClsVariablesSesion.Instancia.Sucursal.id, 0, pendientes)

            Case "emitidos"
                Me.lst_Remito = remito.
                    FillListByParameters(False, ClsVariablesSesion.Instancia.Sucursal.id, 0, 0, pendientes, , , , , True, entidad.id)

            Case "recibidos"
                Me.lst_Remito = remito.
                    FillListByParameters(False, 0, ClsVariablesSesion.Instancia.Sucursal.id, 0, pendientes, , , , , , , entidad.id)
        End Select
        ' Notes with nothing left to invoice are not offered.
        Me.lst_Remito.RemoveAll(Function(x) Not x.lst_RemitoLinea.Exists(Function(l) l.v_pendiente))
        ' Drops blocked notes by id, e.g. results 1, 2, 3 with 2 in blkLstRemito leave 1 and 3.
        If Me.blkLstRemito.Count <> 0 Then
            Me.lst_Remito.RemoveAll(
                Function(x) Me.blkLstRemito.Exists(
                    Function(y) y.id = x.id))
        End If
    End Sub

    ''' <summary>
    ''' Branches on EstadoFila: "N" inserts the note, lines and egress movements; "U" records
    ''' reception with ingress movements; any other state returns True without writing. With
    ''' persistir True an error rolls back, shows the message and returns Nothing, which reads as
    ''' False. With persistir False the message is rethrown, so the caller handles the transaction.
    ''' </summary>
    Public Function PresistirRemito(Optional persistir As Boolean = True) As Boolean

        If Remito.EstadoFila = "N" Then
            Try
                With Me.Remito
                    ' The new id is stored before the loop so each line's remito_id points at the
                    ' inserted note.
                    .id = .Insert(getConn, gettrn)
                    For Each rl In .lst_RemitoLinea
                        rl.remito_id = .id
                        ' Lines are forced to "N" so each one is inserted, whatever state it had.
                        rl.EstadoFila = "N"c
                        rl.Insert(getConn, gettrn)
                        ''Generamos el egreso de depo
                        If rl.producto_stk_id > 0 Then
                            Movimiento.estado = "TRASLADO"                          ''INGRESO | EGRESO | TOMA_DE_STOCK | ENTREGA
                            Movimiento.producto_stk_id = rl.producto_stk_id
                            ' A branch destination takes priority over an entity destination. The
                            ' egress comes from the deposit the line's product is in now. If
                            ' neither destination id is positive, deposito_id and
                            ' movimiento_estado_id keep the previous line's values.
                            If .sucursal_destino_id > 0 Then
                                Movimiento.deposito_id = rl.Producto_Stk.v_deposito_id
                                Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("TRASLADO SUCURSAL", "EGRESO")
                            ElseIf .entidad_destino_id > 0 Then
                                ' With no deposit for the destination entity the throw aborts the
                                ' whole note through the Catch below. Otherwise the first deposit
                                ' of the list is used.
                                If .EntidadDestino.vLstDepositoEntidadProv(True, True).Count = 0 Then
                                    Throw New Exception("No se pudo crear un depósito para el proveedor")
                                Else
                                    Movimiento.deposito_id = .EntidadDestino.vLstDepositoEntidadProv(True).First.deposito_id
                                End If

                                Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("TRASLADO EXTERNO", "EGRESO")
                            End If
                            Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                            Movimiento.EstadoFila = "N"c
                            ' Uses the id from the line's Remito reference, not the remito_id set
                            ' above.
                            Movimiento.remito_id = rl.Remito.id
                            Movimiento.Insert(getConn, gettrn)

                        End If
                    Next
                End With
                ' Resets the note so the next Remito read yields a new empty one.
                Me.Remito = Nothing
                Return True
            Catch ex As Exception
                If persistir Then
                    gettrn.Rollback()
                    MessageBox.Show(ex.Message)
                Else
                    Throw New Exception(ex.Message)
                End If
                Return Nothing
            End Try

            'UPDATE REMITOS
        ElseIf Remito.EstadoFila = "U" Then
            Try
                With Me.Remito
                    ' Reception stamps the whole note with FechaHora, then each line is updated
                    ' and, if it has a stock product, a RECIBIDO ingress is written into the
                    ' line's destination deposit. ControlarProdDeposito reports whether every line
                    ' has one.
                    .entregado = FechaHora
                    .Update(getConn, gettrn)

                    For Each rl In .lst_RemitoLinea
                        ''guardar cambios de ingresado y cant_entregada
                        rl.Update(getConn, gettrn)
                        If (rl.producto_stk_id > 0) Then

                            Movimiento.estado = "RECIBIDO"
                            Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("RECIBIDO", "INGRESO")
                            Movimiento.producto_stk_id = rl.producto_stk_id
                            Movimiento.deposito_id = rl.deposito_destino_id
                            Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                            Movimiento.EstadoFila = "N"c
                            Movimiento.remito_id = rl.Remito.id

                            Movimiento.Insert(getConn, gettrn)
                        End If
                    Next
                End With
                Me.Remito = Nothing
                Return True
            Catch ex As Exception
                If persistir Then
                    gettrn.Rollback()
                    MessageBox.Show(ex.Message)
                Else
                    Throw New Exception(ex.Message)
                End If
                Return Nothing
            End Try
        Else
            ' States other than "N" and "U" need no write and count as success.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Updates the note, then returns stock to the origin deposit for each line with a positive
    ''' deposito_origen_id. The check is on the deposit, not on producto_stk_id. Any error rolls
    ''' back, shows the message and returns False.
    ''' </summary>
    Public Function PersistirAnulacion() As Boolean
        Try
            With Me.Remito
                .Update(getConn, gettrn)
                For Each rl In .lst_RemitoLinea
                    If rl.deposito_origen_id > 0 Then
                        Movimiento.producto_stk_id = rl.producto_stk_id
                        Movimiento.estado = "INGRESO"
                        Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("RE-ANULADO", "INGRESO")   ' INGRESO
                        Movimiento.deposito_id = rl.deposito_origen_id                                                                      ' DEPOSITO ORIGEN
                        Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                        Movimiento.EstadoFila = "N"c
                        Movimiento.remito_id = rl.Remito.id

                        Movimiento.Insert(getConn, gettrn)
                    End If
                Next
            End With
            Me.Remito = Nothing
            Return True
        Catch ex As Exception
            gettrn.Rollback()
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Pone la Lista de Productos_Buscados lista para buscar
    ''' </summary>
    Sub FindProductos_Stk(Optional cod As String = "")
        ' Cleared first so ids from an earlier call do not carry over.
        blacklist = ""
        If Remito.lst_RemitoLinea.Count > 0 Then
            For Each rl In Remito.lst_RemitoLinea
                blacklist += CStr(rl.producto_stk_id) & ","
            Next
            ' Strips the trailing comma, e.g. "4,9," becomes "4,9". A note with no lines passes an
            ' empty string.
            If blacklist <> "" Then blacklist = blacklist.Remove(blacklist.Length - 1, 1)
        End If
        ' The optional cod narrows the query, and the session branch id is passed as the last
        ' argument.
        Productos_Buscados = Producto_stk.FillListByParameters(False, blacklist, "", cod,
                         "", "", ClsVariablesSesion.Instancia.Sucursal.id)  ''traemos todos los productos

    End Sub

    ''' <summary>
    ''' Clears the destination first so a failed search leaves no stale entity. The first match
    ''' becomes the destination, and Entidades is emptied again afterwards, so the list is empty on
    ''' either outcome.
    ''' </summary>
    Function FindPersonaByNro_Documento(nro_documento As UInteger) As Boolean
        Remito.EntidadDestino = Nothing
        Entidades.Clear()
        '=========Buscamos una Persona==========
        Entidades = entidad.FillListByFilter(getConn, , , nro_documento, , "TODOS", )
        If Entidades.Count > 0 Then
            Remito.EntidadDestino = Entidades.Item(0)
            Entidades.Clear()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Verifica que los productos_stk tengan seteado el stock.
    ''' </summary>
    Function ControlarProductos_stk() As String
        ' Stops at the first line whose product is not a stock item and returns its cod_bar.
        ' Otherwise an empty string is returned.
        For Each rl In Remito.lst_RemitoLinea
            If Not rl.Producto_Stk.isStock Then Return rl.Producto_Stk.cod_bar
        Next
        Return ""
    End Function

    Function ControlarProdDeposito() As Boolean
        ' False as soon as one line has deposito_destino_id 0. A note without lines passes.
        If (Remito.lst_RemitoLinea.Where(Function(rl) rl.deposito_destino_id = 0).Count > 0) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' One clone per line, in line order; a product on two lines appears twice.
    ''' </summary>
    Function ArmarListaProd() As List(Of Producto_Stk)
        Dim lst As New List(Of Producto_Stk)
        For Each rl In Remito.lst_RemitoLinea
            lst.Add(rl.Producto_Stk.Clone)
        Next
        Return lst
    End Function

    Sub PersistirReingresarProductos()
        ' Only lines marked v_reingresar that have a stock product get a RECIBIDO ingress into
        ' their destination deposit. ToList fixes the set of lines before the loop starts.
        For Each l In Remito.lst_RemitoLinea.Where(Function(x) x.v_reingresar = True).ToList
            If l.producto_stk_id > 0 Then
                Movimiento.estado = "RECIBIDO"
                Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("RECIBIDO", "INGRESO")
                Movimiento.producto_stk_id = l.producto_stk_id
                Movimiento.deposito_id = l.deposito_destino_id
                Movimiento.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                Movimiento.EstadoFila = "N"c
                Movimiento.remito_id = l.Remito.id
                Movimiento.Insert(getConn, gettrn)
                l.Producto_Stk.lst_Movimiento = Nothing
            End If
        Next
        ' The note is stamped and updated only when v_entregadoTotal holds; otherwise only the
        ' movements are written. No Try here, so errors reach the caller with the transaction
        ' still open.
        If Remito.v_entregadoTotal Then
            Remito.entregado = FechaHora
            Remito.Update(getConn, gettrn)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while Factura.id is 0. If the invoice has stock products, one line per product
    ''' is added. Otherwise one line is added per unit still undelivered on each invoice line.
    ''' </summary>
    Public Sub CargarProductosDeFactura()
        If Factura.id > 0 Then
            Productos_Buscados = Producto_Stk.FillListByFactura(Factura.id)
            If Productos_Buscados.Count > 0 Then
                For Each prod In Productos_Buscados
                    ' Setting Nothing makes the getter build a new line, and a clone of it is
                    ' added to the note.
                    Remito_linea = Nothing
                    With Remito_linea
                        .EstadoFila = "N"c
                        ' For a note not yet inserted Remito.id is 0; PresistirRemito overwrites
                        ' remito_id after the insert.
                        .remito_id = Remito.id
                        .producto_stk_id = prod.id
                        .descripcion = prod.DescMarc
                        ' The origin deposit is the one from the product's last movement, so a
                        ' product with no movements makes Last throw.
                        .deposito_origen_id = prod.lst_Movimiento.Last.deposito_id
                        Me.Remito.lst_RemitoLinea.Add(.Clone)
                    End With
                Next
            Else
                Dim flIds = Factura.lst_FacturaLinea.Select(Function(x) x.id).ToList
                Dim rls = remito_linea.FillListByFacturaLineaIds(flIds, getConn)
                ' Units still to send are cantidad minus the note lines already linked to that
                ' invoice line, e.g. 5 invoiced with 2 linked gives 3 new lines. Results of 0 or
                ' less are skipped.
                For Each item In Factura.lst_FacturaLinea.Select(Function(fl) New With {fl, .cant = fl.cantidad - rls.FindAll(Function(x) x.factura_linea_id = fl.id).Count}).Where(Function(a) a.cant > 0).ToList
                    For i = 1 To item.cant
                        Remito_linea = Nothing
                        With Remito_linea
                            .EstadoFila = "N"c
                            ' This path links the line through the Remito reference and
                            ' factura_linea_id, not remito_id or producto_stk_id.
                            .Remito = Remito
                            .descripcion = item.fl.descripcion
                            .Factura_Linea = item.fl
                            .factura_linea_id = item.fl.id
                            Me.Remito.lst_RemitoLinea.Add(.Clone)
                        End With
                    Next
                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' The look DlgRemito gives its grids: read only, one whole row selected at a time.
    ''' </summary>
    Public Sub SetDgvStyle(dgv As DataGridView)
        With dgv
            ' Turning off user row adding hides the blank new-row, so the grid shows only bound
            ' rows.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
        End With
    End Sub

End Class
