' Lists supplier delivery notes in either direction, and turns the currently held Remito into line
' view models, prints it, or flags it to skip the pending-invoice check. CargarLstRemitos fills
' lstRemitos using the Proveedor's entidad_id, then attaches lines and relations. getRemitoLineas
' and ImprimirRemito both work on the Remito property, so it must be set first, either directly or
' as a side effect of ArmarListaRemito. Cfg decides which view-model shape getRemitoLineas
' returns.
Imports System.Windows.Forms
Imports modEntities

Public Class ClsRemitosProveedor
    Inherits ClsMain
    Private _Proveedor As proveedor
    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _Remito As remito
    Public Property Remito As remito
        Get
            If _Remito Is Nothing Then _Remito = New remito
            Return _Remito
        End Get
        Set(ByVal value As remito)
            _Remito = value
        End Set
    End Property

    Private _lstRemitos As List(Of remito)
    Public Property lstRemitos As List(Of remito)
        Get
            If _lstRemitos Is Nothing Then _lstRemitos = New List(Of remito)
            Return _lstRemitos
        End Get
        Set(ByVal value As List(Of remito))
            _lstRemitos = value
        End Set
    End Property

    ''' <summary>
    ''' May stay Nothing, in which case getRemitoLineas skips the PRODUCTO_CANTIDAD projection.
    ''' </summary>
    Public Property Cfg As Cfg_RemitosProveedor
    ''' <summary>
    ''' Any tipo other than INGRESO or EGRESO leaves lstRemitos as it was.
    ''' </summary>
    Public Sub CargarLstRemitos(desde As Date, hasta As Date, tipo As remito.EnumTipoRemito,
                                sucursal_id As Integer, numero As String, agruparRemitoLineas As Boolean, Optional provCatalogo As proveedor = Nothing)
        ' INGRESO puts sucursal_id fifth and entidad_id eighth, while EGRESO puts them sixth and
        ' seventh; the unused slots get -1. Both cases accept every invoice state, billing state
        ' and product type, and both pass numero through.
        If tipo = remito.EnumTipoRemito.INGRESO Then
            ' codigos que sirve para la de compras
            lstRemitos = remito.FillListByParameters(True, desde, hasta, True, sucursal_id, -1, -1, Proveedor.entidad_id, remito.EnumFactura.Todas, remito.EstadoFacturacion.TODOS, remito.tipo_producto.TODOS, numero)
        ElseIf tipo = remito.EnumTipoRemito.EGRESO Then
            ' codigos de venats
            lstRemitos = remito.FillListByParameters(True, desde, hasta, True, -1, sucursal_id, Proveedor.entidad_id, -1, remito.EnumFactura.Todas, remito.EstadoFacturacion.TODOS, remito.tipo_producto.TODOS, numero)
        End If
        ' Count is converted to Boolean, so any non-empty result goes on, and an empty one ends
        ' the method with no further queries.
        If lstRemitos.Count Then
            Dim lst_mov As New List(Of movimiento)
            Dim lst_rl As New List(Of remito_linea)
            If agruparRemitoLineas Then
                ' Remito ids are deduplicated before the batch load. When agruparRemitoLineas is
                ' False, lst_rl is still the empty list when it reaches CargarRelaciones.
                lst_rl = remito_linea.FillListByRemitoIdsAgrupado(lstRemitos.Select(Function(r) r.id).Distinct.ToList)
            Else
                lst_mov = movimiento.FillListByRremitoIds(lstRemitos.Select(Function(r) r.id).Distinct.ToList)
            End If

            ' lstRemitos is replaced by what CargarRelaciones returns; provCatalogo is passed
            ' through as given and may be Nothing.
            lstRemitos = remito.CargarRelaciones(lstRemitos, lst_rl, provCatalogo)
        End If
    End Sub
    ''' <summary>
    ''' Builds a reduced view of the current Remito's lines. Cost and sale price fields are all 0;
    ''' only quantity, barcode, description, invoice numbers and the pending-invoice quantity are
    ''' filled.
    ''' </summary>
    Private Function getRemitoLineasProductoCantidad() As List(Of remitoLineaViewModel)
        Dim lstRLines As New List(Of remitoLineaViewModel)

        lstRLines = (From rl In Remito.lst_RemitoLinea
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
        Return lstRLines
    End Function

    Public Function getRemitoLineas(Optional agrupaProducto As Boolean = True) As List(Of remitoLineaViewModel)

        If Cfg IsNot Nothing AndAlso Cfg.tipoDeProducto = Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD Then
            ' PRODUCTO_CANTIDAD keeps the line's own cod_bar and description and leaves every
            ' money field at 0. A line with producto_id above 0 uses its own product; otherwise it
            ' goes through its Producto_Stk. For example, producto_id 0 with a stock item of
            ' product 17 yields 17.
            Return (From rl In Remito.lst_RemitoLinea
                    Select New remitoLineaViewModel With {
                     .cantidad = rl.cantidad,
                     .producto_id = IIf(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id),
                     .gasto_tipo_id = rl.gasto_tipo_id,
                     .codigo = rl.cod_bar,
                     .descripcion = rl.descripcion,
                     .costoUnitario = 0,
                     .costoTotal = 0,
                     .precioVenta = 0,
                     .nroFactura = rl.v_FacturasNro,
                     .vDescripcionCompleta = rl.vDescripcionCompleta,
                     .v_CodProducto = IIf(rl.producto_id > 0, rl.Producto.v_CodigoBarra, rl.Producto_Stk.Producto.v_CodigoBarra),
                     .v_CodigoBarra = rl.cod_bar,
                     .vCodBarProvCatalogo = rl.vCodBarProvCatalogo,
                     .v_CantidadPendienteFacturaLinea = rl.v_CantidadPendienteFacturaLinea,
                     .v_CantPendienteIngr = rl.get_v_CantPendienteIngr,
                     .vAdicOrden = rl.vAdicOrden
                }).ToList
        Else
            ' This branch is also taken when Cfg is Nothing. Grouping fills the descriptive and
            ' money fields from the product chosen by the same producto_id > 0 rule, and
            ' costoTotal is cantidad times vCostoBruto, so 4 units at 25 give 100.
            If agrupaProducto Then
                Return (From rl In Remito.lst_RemitoLinea
                        Select New remitoLineaViewModel With {
                         .cantidad = rl.cantidad,
                         .producto_id = IIf(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id),
                         .gasto_tipo_id = rl.gasto_tipo_id,
                         .codigo = IIf(rl.producto_id > 0, rl.Producto.cod_bar, rl.Producto_Stk.Producto.cod_bar),
                         .descripcion = IIf(rl.producto_id > 0, rl.Producto.descripcion, rl.Producto_Stk.Producto.descripcion),
                         .nroFactura = rl.v_FacturasNro,
                         .costoUnitario = IIf(rl.producto_id > 0, rl.Producto.vCostoBruto, rl.Producto_Stk.Producto.vCostoBruto),
                         .costoTotal = rl.cantidad * IIf(rl.producto_id > 0, rl.Producto.vCostoBruto, rl.Producto_Stk.Producto.vCostoBruto),
                         .precioVenta = IIf(rl.producto_id > 0, rl.Producto.vPrecioVta, rl.Producto_Stk.Producto.vPrecioVta),
                         .vDescripcionCompleta = rl.vDescripcionCompleta,
                         .v_CodigoBarra = IIf(rl.producto_id > 0, rl.Producto.cod_bar, rl.Producto_Stk.Producto.cod_bar),
                         .v_CodProducto = IIf(rl.producto_id > 0, rl.Producto.v_CodigoBarra, rl.Producto_Stk.Producto.v_CodigoBarra),
                         .v_CantidadPendienteFacturaLinea = rl.v_CantidadPendienteFacturaLinea,
                         .DepositoOrigenNombre = rl.v_DepositoEmpresaSucursalOrigen,
                         .DepositoDestinoNombre = rl.v_DepositoEmpresaSucursalDestino,
                         .v_CantPendienteIngr = rl.get_v_CantPendienteIngr(agrupaProducto)
                    }).ToList
            Else
                ' Ungrouped rows come from the current Remito's id, not from lst_RemitoLinea.
                Return remito.getRemitoLineaMovimientoProductoIngreso(Remito.id)
            End If

        End If
    End Function

    ''' <summary>
    ''' Loads all distinct producto_stk ids referenced by the movements in one query on the session
    ''' connection, then attaches each match by id. A movement with no match gets Nothing.
    ''' </summary>
    Private Sub CargarProductoStockdeMovimiento(lstMovimientos As List(Of movimiento))
        Dim lstPS As New List(Of producto_stk)

        Dim lstIdsPS = (From m In lstMovimientos Select m.producto_stk_id Distinct).ToList
        lstPS = producto_stk.FillListByIds(lstIdsPS, ClsVariablesSesion.Instancia.getConn)

        For Each m As movimiento In lstMovimientos
            m.Producto_stk = lstPS.Find(Function(x) x.id = m.producto_stk_id)
        Next
    End Sub

    Public Sub ImprimirRemito(Optional enviarPorMail As Boolean = False, Optional tipoComp As String = "")

        Dim cRemito As New modStock.ClsRemito
        cRemito.Remito = Remito

        Dim tipoCompatible = cRemito.Remito.tipo
        ' A non-blank tipoComp overrides the remito's own tipo; an empty or whitespace-only value
        ' keeps it.
        If Not String.IsNullOrWhiteSpace(tipoComp) Then
            tipoCompatible = tipoComp
        End If

        cRemito.ImprimirRemito(enviarPorMail, tipoCompatible)
    End Sub

    ''' <summary>
    ''' Each selected row's bound item is cast to remito, so CType throws if the grid is bound to
    ''' another type. The Remito property is overwritten on every pass and ends at the last row
    ''' processed. An empty selection leaves it untouched and returns an empty list.
    ''' </summary>
    Public Function ArmarListaRemito(filasSeleccionadas As DataGridViewSelectedRowCollection) As List(Of remito)
        Dim lstRemito As New List(Of remito)
        For Each fila As DataGridViewRow In filasSeleccionadas
            Remito = Nothing
            Remito = CType(fila.DataBoundItem, remito)
            lstRemito.Add(Remito)
        Next

        Return lstRemito
    End Function

    ''' <summary>
    ''' Returns False only when remito is Nothing, and then no transaction is started. Otherwise it
    ''' returns True after the commit, or rolls back and throws a new exception that carries the
    ''' original message.
    ''' </summary>
    Public Function ExcluirControlFactPendientes(remito As remito, excluir As Boolean)
        Dim sePudo = False
        If remito IsNot Nothing Then
            With remito
                IniciarTrn()
                Try
                    ' The flag is set on the object first, and then Update writes it using the
                    ' session connection and transaction.
                    .excluir_control_factura = excluir
                    .Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                    gettrn.Commit()
                    sePudo = True
                Catch ex As Exception
                    gettrn.Rollback()
                    Throw New Exception("La operación no pudo realizarse." & vbCrLf & ex.Message)
                End Try
            End With
        End If
        Return sePudo
    End Function

End Class
