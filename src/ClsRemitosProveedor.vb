' Serves supplier delivery-note screens: it loads a filtered list of notes, builds view rows for
' the lines of the current Remito, prints it, gathers notes from grid selections and saves a flag
' in a transaction. CargarLstRemitos queries by note type and then links lines through
' remito.CargarRelaciones. getRemitoLineas picks its row shape from Cfg and agrupaProducto. Remito
' is shared state: getRemitoLineas and ImprimirRemito read it, and ArmarListaRemito overwrites it.
Imports modEntities
Imports modStock
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms

Public Class ClsRemitosProveedor
    Inherits ClsMain

    Private _Proveedor As proveedor
    ''' <summary>
    ''' Proveedor, Remito and lstRemitos build an empty instance on first read, so CargarLstRemitos
    ''' can read Proveedor.entidad_id even when no supplier was chosen.
    ''' </summary>
    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _Remito As remito
    Public Property Remito() As remito
        Get
            If _Remito Is Nothing Then
                _Remito = New remito
            End If
            Return _Remito
        End Get
        Set(ByVal value As remito)
            _Remito = value
        End Set
    End Property

    Private _lstRemitos As List(Of remito)
    Public Property lstRemitos() As List(Of remito)
        Get
            If _lstRemitos Is Nothing Then
                _lstRemitos = New List(Of remito)
            End If
            Return _lstRemitos
        End Get
        Set(ByVal value As List(Of remito))
            _lstRemitos = value
        End Set
    End Property

    ''' <summary>
    ''' Fills lstRemitos for the given type, and a tipo other than the two handled leaves the
    ''' previous list in place.
    ''' </summary>
    Public Sub CargarLstRemitos(desde As Date, hasta As Date, tipo As remito.EnumTipoRemito, sucursal_id As Integer, numero As String, agruparRemitoLineas As Boolean, Optional provCatalogo As proveedor = Nothing)
        If tipo = remito.EnumTipoRemito.REMITO_INGRESO Then
            ' Argument position carries the filter. For incoming notes the branch is the fifth
            ' argument and the supplier entity the eighth, while outgoing notes put them sixth and
            ' seventh, and -1 fills the unused slot.
            lstRemitos = remito.FillListByParameters(True, desde, hasta, True, sucursal_id, -1, -1, Proveedor.entidad_id, 0, 0, 0, numero, Nothing, "")
        ElseIf tipo = remito.EnumTipoRemito.REMITO_SALIDA_MERCADERIA Then
            lstRemitos = remito.FillListByParameters(True, desde, hasta, True, -1, sucursal_id, Proveedor.entidad_id, -1, 0, 0, 0, numero, Nothing, "")
        End If

        ' Count is used as a Boolean, so relations load only when at least one note was found.
        If lstRemitos.Count Then
            Dim lstrLineas As New List(Of remito_linea)
            Dim lstMovimientos As New List(Of movimiento)

            If agruparRemitoLineas Then
                lstrLineas = remito_linea.FillListByRemitoIdsAgrupado(lstRemitos.Select(Function(r) r.id).Distinct.ToList)
            Else
                movimiento.FillListByRremitoIds(lstRemitos.Select(Function(r) r.id).Distinct.ToList)
            End If
            lstRemitos = remito.CargarRelaciones(lstRemitos, lstrLineas, provCatalogo)
        End If
    End Sub

    ''' <summary>
    ''' Builds view rows straight from the line fields, with costs and sale price fixed at zero.
    ''' </summary>
    Private Function getRemitoLineasProductoCantidad() As List(Of remitoLineaViewModel)
        Dim lstRLVM As New List(Of remitoLineaViewModel)

        Return (From rl In Remito.lst_RemitoLinea
                Select New remitoLineaViewModel With {
                    .cantidad = rl.cantidad,
                    .codigo = rl.v_CodigoBarra,
                    .descripcion = rl.descripcion,
                    .costoUnitario = 0,
                    .costoTotal = 0,
                    .precioVenta = 0,
                    .nroFactura = rl.v_FacturasNro,
                    .v_CantidadPendienteFacturaLinea = rl.v_CantidadPendienteFacturaLinea
                }).ToList
    End Function

    ''' <summary>
    ''' Chooses the row shape: a PRODUCTO_CANTIDAD config gives barcode-based rows with zero costs,
    ''' and otherwise agrupaProducto picks either computed product rows or rows built from the note
    ''' id. A Cfg of Nothing skips the config branch.
    ''' </summary>
    Public Function getRemitoLineas(Optional agrupaProducto As Boolean = True) As List(Of remitoLineaViewModel)
        Dim funcRet As List(Of remitoLineaViewModel)

        If Not Cfg Is Nothing AndAlso Cfg.tipoDeProducto = Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD Then
            Dim lstRLVM As New List(Of remitoLineaViewModel)

            funcRet = (From rl In Remito.lst_RemitoLinea
                    Select New remitoLineaViewModel With {
                        .cantidad = rl.cantidad,
                        .producto_id = IIf(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id), .gasto_tipo_id = rl.gasto_tipo_id,
                        .codigo = rl.cod_bar,
                        .descripcion = rl.descripcion,
                        .costoUnitario = 0,
                        .costoTotal = 0,
                        .precioVenta = 0,
                        .nroFactura = rl.v_FacturasNro,
                        .vDescripcionCompleta = rl.vDescripcionCompleta,
                        .v_CodProducto = IIf(rl.producto_id > 0, rl.Producto.v_CodigoBarra, rl.Producto_Stk.Producto.v_CodigoBarra),
    .v_CodigoBarra = rl.cod_bar, .vCodBarProvCatalogo = rl.vCodBarProvCatalogo,
                        .v_CantidadPendienteFacturaLinea = rl.v_CantidadPendienteFacturaLinea,
                    .v_CantPendienteIngr = rl.get_v_CantPendienteIngr,
                    .vAdicOrden = CStr(rl.vAdicOrden)}).ToList
        Else
            If agrupaProducto Then
                ' A positive producto_id takes product data from Producto, otherwise from
                ' Producto_Stk.Producto. costoTotal multiplies quantity by the gross cost, e.g. 4
                ' × 25 = 100.
                funcRet = (From rl In Remito.lst_RemitoLinea
                    Select New remitoLineaViewModel With {
                .cantidad = rl.cantidad,
                .producto_id = IIf(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id), .gasto_tipo_id = rl.gasto_tipo_id, .codigo = IIf(rl.producto_id > 0, rl.Producto.cod_bar, rl.Producto_Stk.Producto.cod_bar),
                .descripcion = IIf(rl.producto_id > 0, rl.Producto.descripcion, rl.Producto_Stk.Producto.descripcion),
                .nroFactura = rl.v_FacturasNro,
                .costoUnitario = IIf(rl.producto_id > 0, rl.Producto.get_vCostoBruto(0), rl.Producto_Stk.Producto.get_vCostoBruto(0)),
                .costoTotal = rl.cantidad * IIf(rl.producto_id > 0, rl.Producto.get_vCostoBruto(0), rl.Producto_Stk.Producto.get_vCostoBruto(0)),
            .precioVenta = IIf(rl.producto_id > 0, rl.Producto.vPrecioVta, rl.Producto_Stk.Producto.vPrecioVta),
            .vDescripcionCompleta = rl.vDescripcionCompleta, .v_CodigoBarra = IIf(rl.producto_id > 0, rl.Producto.cod_bar, rl.Producto_Stk.Producto.cod_bar), .v_CodProducto = IIf(rl.producto_id > 0, rl.Producto.v_CodigoBarra, rl.Producto_Stk.Producto.v_CodigoBarra), .v_CantidadPendienteFacturaLinea = rl.v_CantidadPendienteFacturaLinea, .DepositoOrigenNombre = rl.v_DepositoEmpresaSucursalOrigen, .DepositoDestinoNombre = rl.v_DepositoEmpresaSucursalDestino, .v_CantPendienteIngr = rl.get_v_CantPendienteIngr(agrupaProducto)}).ToList
            Else
                ' Without grouping, rows come from a query on the note id rather than from
                ' lst_RemitoLinea.
                funcRet = remito.getRemitoLineaMovimientoProductoIngreso(Remito.id)
            End If
        End If

        Return funcRet
    End Function

    ''' <summary>
    ''' Fetches the stock products for all distinct movement ids in one query and attaches each to
    ''' its movement. An id the query did not return leaves Producto_stk as Nothing.
    ''' </summary>
    Private Sub CargarProductoStockdeMovimiento(lstMovimientos As List(Of movimiento))
        Dim lstProductos_stk As New List(Of producto_stk)

        lstProductos_stk = producto_stk.FillListByIds(lstMovimientos.Select(Function(m) m.producto_stk_id).Distinct.ToList, ClsVariablesSesion.Instancia.getConn)
        For Each mov As movimiento In lstMovimientos
            mov.Producto_stk = lstProductos_stk.Find(Function(x) x.id = mov.producto_stk_id)
        Next
    End Sub

    Public Sub ImprimirRemito(Optional enviarPorMail As Boolean = False, Optional tipoComp As String = "")
        Dim objRemito As New ClsRemito
        objRemito.Remito = Remito
        Dim tipoCompRemito As String = objRemito.Remito.tipo
        ' A non-blank tipoComp overrides the note's own type for printing, while blank or
        ' whitespace keeps Remito.tipo.
        If Not String.IsNullOrWhiteSpace(tipoComp) Then
            tipoCompRemito = tipoComp
        End If
        objRemito.ImprimirRemito(enviarPorMail, tipoCompRemito)
    End Sub

    ''' <summary>
    ''' Collects the remito bound to each selected grid row in the collection's order. A bound item
    ''' that isn't a remito makes CType throw.
    ''' </summary>
    Public Function ArmarListaRemito(filasSeleccionadas As DataGridViewSelectedRowCollection) As List(Of remito)
        Dim lstRemitos As New List(Of remito)

        For Each fsel As DataGridViewRow In filasSeleccionadas
            Remito = Nothing
            ' Remito is reassigned for each row, so afterwards it holds the last selected note.
            ' With no selection it keeps its prior value.
            Remito = CType(fsel.DataBoundItem, remito)
            lstRemitos.Add(Remito)
        Next

        Return lstRemitos
    End Function

    ''' <summary>
    ''' Unlike the other backing fields, _Cfg has no lazy default and stays Nothing until set.
    ''' </summary>
    Private _Cfg As Cfg_RemitosProveedor
#Region "Propiedades"

    Public Property Cfg() As Cfg_RemitosProveedor
        Get
            Return _Cfg
        End Get
        Set(ByVal value As Cfg_RemitosProveedor)
            _Cfg = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Saves excluir_control_factura in its own transaction. It returns False for a Nothing remito
    ''' and True after commit, and on failure it rolls back and rethrows with a prefixed message.
    ''' </summary>
    Public Function ExcluirControlFactPendientes(remito As remito, ByVal excluir As Boolean)
        Dim funcRet As Boolean

        funcRet = False

        If Not remito Is Nothing Then
            With remito
                ' IniciarTrn has to run before Update, which takes the session's current
                ' transaction.
                IniciarTrn()
                Try
                    .excluir_control_factura = excluir
                    .Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)

                    gettrn.Commit()

                    funcRet = True
                Catch ex As Exception
                    gettrn.Rollback()
                    Throw New Exception("La operación no pudo realizarse." & vbCrLf & ex.Message)
                End Try
            End With
        End If

        Return funcRet
    End Function

End Class
