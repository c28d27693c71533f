' Builds purchase invoices (facturas de compra) and credit and debit notes in memory, saves them,
' and posts their accounting entries. Lines are added to Factura.lst_FacturaLinea from one of
' several sources: remitos, stock products, cheques, work orders or mesa de entrada lines. Each
' line carries per-currency price rows and IVA/suntuario rates. The Persistir methods write the
' invoice and its child rows through getConn and gettrn, then call
' ClsCompraContable.CompraContableAzul once per distinct currency collected into lst_Moneda. The
' other methods keep a private DataTable bound to a DataGridView: one fixed column set, one amount
' column per currency, and a totals row kept last. This means FacturaLineasSource must run before
' AgragarFilaTotales or either ActualizarSource overload.
Imports System.Drawing
Imports System.Windows.Forms
Imports modEntities
Imports modPermisos
Imports Entidad = modEntities

Public Class ClsFacturas
    Inherits modEntities.ClsMain


    ''' <summary>
    ''' Every entity and list property below follows the same lazy pattern. The getter creates an
    ''' empty instance when the field is Nothing, so a read never returns Nothing. Assigning Nothing
    ''' (as in "FacturaLinea = Nothing") therefore means "start a fresh object on the next read",
    ''' and the builder methods rely on this.
    ''' </summary>
    Private _moneda As Entidad.moneda
    Public Property Moneda As Entidad.moneda
        Get
            If _moneda Is Nothing Then _moneda = New Entidad.moneda
            Return _moneda
        End Get
        Set(value As Entidad.moneda)
            _moneda = value
        End Set
    End Property
    Private _FacturaLinea As Entidad.factura_linea
    Public Property FacturaLinea As Entidad.factura_linea
        Get
            If _FacturaLinea Is Nothing Then _FacturaLinea = New Entidad.factura_linea
            Return _FacturaLinea
        End Get
        Set(value As Entidad.factura_linea)
            _FacturaLinea = value
        End Set
    End Property
    Private _FacturaLineaOrden As Entidad.factura_linea_orden
    Public Property FacturaLineaOrden As Entidad.factura_linea_orden
        Get
            If _FacturaLineaOrden Is Nothing Then _FacturaLineaOrden = New Entidad.factura_linea_orden
            Return _FacturaLineaOrden
        End Get
        Set(value As Entidad.factura_linea_orden)
            _FacturaLineaOrden = value
        End Set
    End Property
    Private _costo_material As Entidad.costo_material
    Public Property CostoMaterial As Entidad.costo_material
        Get
            If _costo_material Is Nothing Then _costo_material = New Entidad.costo_material
            Return _costo_material
        End Get
        Set(value As Entidad.costo_material)
            _costo_material = value
        End Set
    End Property
    Private _FacturaLineaPrecio As Entidad.factura_linea_precio
    Public Property FacturaLineaPrecio As Entidad.factura_linea_precio
        Get
            If _FacturaLineaPrecio Is Nothing Then _FacturaLineaPrecio = New Entidad.factura_linea_precio
            Return _FacturaLineaPrecio
        End Get
        Set(value As Entidad.factura_linea_precio)
            _FacturaLineaPrecio = value
        End Set
    End Property
    Private _Comunicacion As Entidad.comunicacion
    Public Property Comunicacion As Entidad.comunicacion
        Get
            If _Comunicacion Is Nothing Then _Comunicacion = New Entidad.comunicacion
            Return _Comunicacion
        End Get
        Set(value As Entidad.comunicacion)
            _Comunicacion = value
        End Set
    End Property
    Private _Proveedor As Entidad.proveedor
    Public Property Proveedor As Entidad.proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New Entidad.proveedor
            Return _Proveedor
        End Get
        Set(value As Entidad.proveedor)
            _Proveedor = value
        End Set
    End Property
    Private _Factura As Entidad.factura
    Public Property Factura As Entidad.factura
        Get
            If _Factura Is Nothing Then _Factura = New Entidad.factura
            Return _Factura
        End Get
        Set(value As Entidad.factura)
            _Factura = value
        End Set
    End Property
    ''' <summary>
    ''' FacturaAux is used by CargarImpuestosLinea, which only loads taxes when it is unsaved or has
    ''' a line with IVA. PersistirFacturaMarcacionContable also reads its process entries to build
    ''' reversals.
    ''' </summary>
    Private WithEvents _FacturaAux As Entidad.factura
    Public Property FacturaAux As Entidad.factura
        Get
            If _FacturaAux Is Nothing Then _FacturaAux = New Entidad.factura
            Return _FacturaAux
        End Get
        Set(value As Entidad.factura)
            _FacturaAux = value
        End Set
    End Property
    Private _NotaCredDeb As Entidad.factura
    Public Property NotaCredDeb As Entidad.factura
        Get
            If _NotaCredDeb Is Nothing Then _NotaCredDeb = New Entidad.factura
            Return _NotaCredDeb
        End Get
        Set(value As Entidad.factura)
            _NotaCredDeb = value
        End Set
    End Property
    Private _NotaCredito As Entidad.factura
    Public Property NotaCredito As Entidad.factura
        Get
            If _NotaCredito Is Nothing Then _NotaCredito = New Entidad.factura
            Return _NotaCredito
        End Get
        Set(value As Entidad.factura)
            _NotaCredito = value
        End Set
    End Property
    Private _NotaDebito As Entidad.factura
    Public Property NotaDebito As Entidad.factura
        Get
            If _NotaDebito Is Nothing Then _NotaDebito = New Entidad.factura
            Return _NotaDebito
        End Get
        Set(value As Entidad.factura)
            _NotaDebito = value
        End Set
    End Property
    Private _ProductoStk As Entidad.producto_stk
    Public Property ProductoStk As Entidad.producto_stk
        Get
            If _ProductoStk Is Nothing Then _ProductoStk = New Entidad.producto_stk
            Return _ProductoStk
        End Get
        Set(value As Entidad.producto_stk)
            _ProductoStk = value
        End Set
    End Property
    Private _Producto As Entidad.producto
    Public Property Producto As Entidad.producto
        Get
            If _Producto Is Nothing Then _Producto = New Entidad.producto
            Return _Producto
        End Get
        Set(value As Entidad.producto)
            _Producto = value
        End Set
    End Property
    Private _MesaEntradaLinea As Entidad.mesa_entrada_linea
    <Obsolete("Se debe utiliar lstMesaEntradaLinea")>
    Public Property MesaEntradaLinea As Entidad.mesa_entrada_linea
        Get
            If _MesaEntradaLinea Is Nothing Then _MesaEntradaLinea = New Entidad.mesa_entrada_linea
            Return _MesaEntradaLinea
        End Get
        Set(value As Entidad.mesa_entrada_linea)
            _MesaEntradaLinea = value
        End Set
    End Property
    Private _FacturaExtra As Entidad.factura_extra
    Public Property FacturaExtra As Entidad.factura_extra
        Get
            If _FacturaExtra Is Nothing Then _FacturaExtra = New Entidad.factura_extra
            Return _FacturaExtra
        End Get
        Set(value As Entidad.factura_extra)
            _FacturaExtra = value
        End Set
    End Property
    Private _FacturaImpuesto As Entidad.factura_impuesto
    Public Property FacturaImpuesto As Entidad.factura_impuesto
        Get
            If _FacturaImpuesto Is Nothing Then _FacturaImpuesto = New Entidad.factura_impuesto
            Return _FacturaImpuesto
        End Get
        Set(value As Entidad.factura_impuesto)
            _FacturaImpuesto = value
        End Set
    End Property
    Private _Remito As Entidad.remito
    Public Property Remito As Entidad.remito
        Get
            If _Remito Is Nothing Then _Remito = New Entidad.remito
            Return _Remito
        End Get
        Set(value As Entidad.remito)
            _Remito = value
        End Set
    End Property
    Private _CredDebTipo As Entidad.cred_deb_tipo
    Public Property CredDebTipo As Entidad.cred_deb_tipo
        Get
            If _CredDebTipo Is Nothing Then _CredDebTipo = New Entidad.cred_deb_tipo
            Return _CredDebTipo
        End Get
        Set(value As Entidad.cred_deb_tipo)
            _CredDebTipo = value
        End Set
    End Property
    Private _Orden As Entidad.orden
    Public Property Orden As Entidad.orden
        Get
            If _Orden Is Nothing Then _Orden = New Entidad.orden
            Return _Orden
        End Get
        Set(value As Entidad.orden)
            _Orden = value
        End Set
    End Property
    ''' <summary>
    ''' Text stored in the audit log rows written by PersistirFacturaCompra (when updating) and by
    ''' PersistirFacturaMarcacionContable.
    ''' </summary>
    Public Property descripcionLog As String
    Private _OrdenCompra As Entidad.ordencompra
    Public Property OrdenCompra As Entidad.ordencompra
        Get
            If _OrdenCompra Is Nothing Then _OrdenCompra = New Entidad.ordencompra
            Return _OrdenCompra
        End Get
        Set(value As Entidad.ordencompra)
            _OrdenCompra = value
        End Set
    End Property
    Private _OrdenPago As Entidad.orden_pago
    Public Property OrdenPago As Entidad.orden_pago
        Get
            If _OrdenPago Is Nothing Then _OrdenPago = New Entidad.orden_pago
            Return _OrdenPago
        End Get
        Set(value As Entidad.orden_pago)
            _OrdenPago = value
        End Set
    End Property


    ''' <summary>
    ''' Zeroes the ids of the invoice and its lines, so the Insert calls in PersistirNotaCredDeb
    ''' create new rows instead of touching the originals. Price rows are not reset here.
    ''' </summary>
    Public Sub NotaFromFactura()
        Factura.id = 0
        For Each FacLin In Factura.lst_FacturaLinea
            FacLin.id = 0
        Next
    End Sub

#Disable Warning IDE1006 ' Estilos de nombres
    Private _lst_Producto_stk As List(Of Entidad.producto_stk)
    Public Property lst_Producto_stk As List(Of Entidad.producto_stk)
        Get
            If _lst_Producto_stk Is Nothing Then _lst_Producto_stk = New List(Of Entidad.producto_stk)
            Return _lst_Producto_stk
        End Get
        Set(value As List(Of Entidad.producto_stk))
            _lst_Producto_stk = value
        End Set
    End Property
    Private _lst_PromocionesSeleccionada As List(Of Entidad.promocion_linea)
    Public Property lst_PromocionesSeleccionada As List(Of Entidad.promocion_linea)
        Get
            If _lst_PromocionesSeleccionada Is Nothing Then _lst_PromocionesSeleccionada = New List(Of Entidad.promocion_linea)
            Return _lst_PromocionesSeleccionada
        End Get
        Set(value As List(Of Entidad.promocion_linea))
            _lst_PromocionesSeleccionada = value
        End Set
    End Property
#Enable Warning IDE1006 ' Estilos de nombres

    Private _lst_Moneda As List(Of Entidad.moneda)
    Public Property lst_Moneda As List(Of Entidad.moneda)
        Get
            If _lst_Moneda Is Nothing Then _lst_Moneda = New List(Of Entidad.moneda)
            Return _lst_Moneda
        End Get
        Set(value As List(Of Entidad.moneda))
            _lst_Moneda = value
        End Set
    End Property
#Disable Warning IDE1006 ' Estilos de nombres
    Private _lst_FacturaLineaPrecio As List(Of Entidad.factura_linea_precio)
    Public Property lst_FacturaLineaPrecio As List(Of Entidad.factura_linea_precio)
        Get
            If _lst_FacturaLineaPrecio Is Nothing Then _lst_FacturaLineaPrecio = New List(Of Entidad.factura_linea_precio)
            Return _lst_FacturaLineaPrecio
        End Get
        Set(value As List(Of Entidad.factura_linea_precio))
            _lst_FacturaLineaPrecio = value
        End Set
    End Property
    Private _lstFacturaLinea As List(Of Entidad.factura_linea)
    Public Property lstFacturaLinea As List(Of Entidad.factura_linea)
        Get
            If _lstFacturaLinea Is Nothing Then _lstFacturaLinea = New List(Of Entidad.factura_linea)
            Return _lstFacturaLinea
        End Get
        Set(value As List(Of Entidad.factura_linea))
            _lstFacturaLinea = value
        End Set
    End Property
    Private _lstRemitos As List(Of Entidad.remito)
    Public Property lstRemitos As List(Of Entidad.remito)
        Get
            If _lstRemitos Is Nothing Then _lstRemitos = New List(Of Entidad.remito)
            Return _lstRemitos
        End Get
        Set(value As List(Of Entidad.remito))
            _lstRemitos = value
        End Set
    End Property
    Private _lstMesaEntradaLinea As List(Of Entidad.mesa_entrada_linea)
    Public Property lstMesaEntradaLinea As List(Of Entidad.mesa_entrada_linea)
        Get
            If _lstMesaEntradaLinea Is Nothing Then _lstMesaEntradaLinea = New List(Of Entidad.mesa_entrada_linea)
            Return _lstMesaEntradaLinea
        End Get
        Set(value As List(Of Entidad.mesa_entrada_linea))
            _lstMesaEntradaLinea = value
        End Set
    End Property
#Enable Warning IDE1006 ' Estilos de nombres
    ''' <summary>
    ''' Backing table for the lines grid. Fixed columns are created once, on the first
    ''' FacturaLineasSource call. Each "v_importe_&lt;currency&gt;" column is added the first time
    ''' that currency is seen. Rows are cleared between loads but columns persist for the object's
    ''' lifetime.
    ''' </summary>
    Private table As New DataTable

    ''' <summary>
    ''' Turns each pending remito line, or every line when traerTodas is set, into a new invoice
    ''' line. Prices come from exactly one source: stock product costs, prorated mesa de entrada
    ''' amounts, or a prorated source invoice line. The remito line's own currency amounts replace
    ''' that source whenever present. An empty or fully invoiced remito leaves HayLineas False, and
    ''' the user is notified only if avisarSinLineas is set.
    ''' </summary>
    Public Sub AgregarLineas(remito As Entidad.remito, Optional Proveedor As Entidad.proveedor = Nothing, Optional traerTodas As Boolean = False, Optional avisarSinLineas As Boolean = True)
        Dim HayLineas = False
        Dim ProvId = 0
        ' ProvId stays 0 without a supplier. The cost and tax lookups then only match components
        ' with proveedor_id 0.
        If Proveedor IsNot Nothing Then ProvId = Proveedor.id
        If remito.lst_RemitoLinea.Count > 0 Then
            For Each RemLin In remito.lst_RemitoLinea
                If RemLin.v_pendiente OrElse traerTodas Then
                    HayLineas = True
                    ' Resetting the property makes the With block below fill a brand-new line
                    ' object rather than the one added on the previous iteration.
                    FacturaLinea = Nothing
                    With FacturaLinea
                        .EstadoFila = "N"c
                        .Factura = Factura
                        .cod_bar = RemLin.cod_bar
                        .vCodProvAdic = RemLin.vCodProvAdic
                        ' A product code overrides the remito line's own codes. producto_id wins
                        ' over producto_stk_id. vCodProvAdic here uses the class's Proveedor
                        ' property, not the optional parameter, because Me. is explicit.
                        If RemLin.producto_id > 0 Then
                            .cod_bar = RemLin.Producto.cod_bar
                            .vCodProvAdic = RemLin.Producto.vCodBarProv(Me.Proveedor)
                        ElseIf RemLin.producto_stk_id > 0 Then
                            .cod_bar = RemLin.Producto_Stk.Producto.cod_bar
                            .vCodProvAdic = RemLin.Producto_Stk.Producto.vCodBarProv(Me.Proveedor)
                        End If
                        .descripcion = RemLin.descripcion
                        .Producto_stk = RemLin.Producto_Stk
                        .producto_stk_id = .Producto_stk.id
                        .producto_id = RemLin.producto_id
                        .Producto = RemLin.Producto
                        .cantidad = IIf(RemLin.cantidad = 0, 1, RemLin.cantidad)
                        ' The quantity used for every proration below is the remito line's
                        ' quantity still pending entry.
                        .cantidad = RemLin.v_CantPendienteIngr
                        .v_Remito = remito
                        ' Pricing branch order: stock product first, then plain product, then an
                        ' earlier invoice line referenced by the remito line.
                        If RemLin.producto_stk_id > 0 Then
                            ' Here Proveedor is the parameter, which shadows the class property
                            ' inside this method.
                            If ProvId > 0 Then .cod_bar = RemLin.Producto_Stk.Producto.vCodBarProv(Proveedor)
                            CargarPreciosLinea(FacturaLinea, RemLin.Producto_Stk.Producto, ProvId)
                        ElseIf RemLin.producto_id > 0 Then
                            If ProvId > 0 Then .vCodProvAdic = RemLin.Producto.vCodBarProv(Proveedor)
                            If RemLin.vMesaEntradaLineaId > 0 Then
                                If RemLin.vMesaEntradaLinea.producto_id > 0 Then
                                    For Each me_Moneda In RemLin.vMesaEntradaLinea.lst_MesaEntradaMoneda
                                        Dim FacLinPre As New Entidad.factura_linea_precio
                                        ' Mesa de entrada amounts are for the registered quantity,
                                        ' so they are turned into a unit amount and scaled.
                                        ' Example: importe 300 for cantidad_registrada 3 and a
                                        ' line quantity of 2 gives 100 × 2 = 200.
                                        FacLinPre.importe = (me_Moneda.importe / RemLin.vMesaEntradaLinea.cantidad_registrada) * .cantidad
                                        FacLinPre.moneda_id = me_Moneda.moneda_id
                                        .lst_Factura_Linea_Precio.Add(FacLinPre)
                                    Next
                                    Dim prod = .Producto
                                    ' IVA is applied only to conciliado type A invoices. Passing 0
                                    ' and 0 as the original rates makes
                                    ' AdecuarImportesSegunImpuestos treat the prorated amounts as
                                    ' net and gross them up.
                                    If Factura.conciliado AndAlso Factura.tipo = "A" Then
                                        CargarImpuestosLinea(FacturaLinea, prod, ProvId)
                                        Me.AdecuarImportesSegunImpuestos(FacturaLinea, 0, 0)
                                    End If
                                Else
                                    CargarPreciosLinea(FacturaLinea, RemLin.Producto, ProvId)
                                End If
                            End If
                        ElseIf RemLin.factura_linea_id > 0 Then
                            .cod_bar = RemLin.Factura_Linea.cod_bar
                            Dim FacLin = RemLin.Factura_Linea
                            Dim FacLinPre As New Entidad.factura_linea_precio
                            FacLinPre.moneda_id = FacLin.moneda_id
                            ' The first price row takes the source line's unit price in its own
                            ' currency, times the remito quantity, using 1 when that quantity is
                            ' 0. Example: precio 50 and cantidad 4 give 200.
                            FacLinPre.importe = FacLin.precio * IIf(RemLin.cantidad > 0, RemLin.cantidad, 1)
                            FacLinPre.conciliado = FacLin.Factura.conciliado
                            FacLinPre.Factura_linea = FacturaLinea
                            FacturaLinea.iva = FacLin.iva
                            FacturaLinea.suntuario = FacLin.suntuario
                            FacturaLinea.lst_Factura_Linea_Precio.Add(FacLinPre)
                            ' Each price row of the source line is cloned and prorated by remito
                            ' quantity over source quantity. Example: 600 for 6 units with a
                            ' remito quantity of 2 gives 200.
                            For Each FacLinPrec In FacLin.lst_Factura_Linea_Precio
                                FacLinPre = New Entidad.factura_linea_precio
                                FacLinPre = FacLinPrec.Clone
                                FacLinPre.importe = (FacLinPrec.importe / FacLin.cantidad) * RemLin.cantidad
                                FacLinPre.Factura_linea = FacturaLinea
                                FacturaLinea.lst_Factura_Linea_Precio.Add(FacLinPre)
                            Next
                        End If
                        ' When the remito line carries its own per-currency amounts, they win. The
                        ' line price is zeroed, every price row built above is discarded, and one
                        ' row per currency is rebuilt. Example: 1000 for remito quantity 4 and a
                        ' line quantity of 2 gives 500.
                        If RemLin.vLstMonedasImportes.Count > 0 Then
                            .precio = 0
                            .lst_Factura_Linea_Precio.Clear()
                            For Each L_mon In RemLin.vLstMonedasImportes
                                Dim FacLinPre As New Entidad.factura_linea_precio
                                FacLinPre.moneda_id = L_mon.id
                                FacLinPre.importe = RemLin.vImporte(L_mon.id) / RemLin.cantidad * .cantidad
                                .lst_Factura_Linea_Precio.Add(FacLinPre)
                            Next
                            Dim prod = .Producto
                            ' Stock-only lines take their tax components from the stock item's
                            ' product.
                            If .producto_id = 0 And .producto_stk_id > 0 Then prod = .Producto_stk.Producto

                            ' The rates in force before the reload are captured first. This lets
                            ' AdecuarImportesSegunImpuestos rescale the amounts from the old rates
                            ' to the newly loaded ones.
                            If Factura.tipo = "A" Then
                                Dim fac_iva = FacturaLinea.iva
                                Dim fac_suntuario = FacturaLinea.suntuario
                                CargarImpuestosLinea(FacturaLinea, prod, ProvId)
                                AdecuarImportesSegunImpuestos(FacturaLinea, fac_iva, fac_suntuario)
                            End If
                        End If
                    End With

                    ' For a credit note the amounts are flipped after every pricing path has run,
                    ' so each source ends up negative.
                    If Factura.tipo_factura.Trim.ToUpper = "NC COMPRA" Then
                        For Each facLinP In FacturaLinea.lst_Factura_Linea_Precio
                            facLinP.importe = facLinP.importe * -1
                        Next
                        FacturaLinea.precio = FacturaLinea.precio * -1 'Nota de credito siempre en negativo
                    End If

                    ' In-memory back-link from the remito line to the invoice line just created.
                    RemLin.Factura_Linea = FacturaLinea
                    Factura.lst_FacturaLinea.Add(FacturaLinea)
                End If
            Next
        End If
        If Not HayLineas Then
            If avisarSinLineas Then MessageBox.Show("El remito no tiene líneas para agregar.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the invoice lines from every remito in lstRemitos, one line per product group.
    ''' Quantities come from what is pending re-entry. Prices come from the product's gross cost,
    ''' negated for NC COMPRA. IVA is set only for RESPONSABLE INSCRIPTO entities. Each line is
    ''' linked to its group's first remito line.
    ''' </summary>
    Public Sub CargarRemitoEnFactura(Optional ByVal Agrupado As Boolean = False)
        ' Discards any existing lines so the invoice reflects only the remitos loaded in
        ' lstRemitos.
        Factura.lst_FacturaLinea = Nothing
        For Each Remi In Me.lstRemitos
            ' Groups stock lines by producto_stk_id and plain lines by producto_id. The esStk key
            ' keeps equal numeric ids from the two kinds apart. For a product group the pending
            ' quantity is the first line's value. Stock groups sum theirs. Example: two stock
            ' lines of item 7 pending 1 each give quantity 2, while two product lines pending 5
            ' each give 5.
            Dim lstPrdStkAgrup = (From p In Remi.lst_RemitoLinea
                                  Group p By producto_id = If(p.producto_stk_id > 0, p.producto_stk_id, p.producto_id), esStk = p.producto_stk_id > 0 Into linea = Group
                                  Select cantidad = linea.Sum(Function(x) x.cantidad),
                                         v_cantReingresar = If(linea.First.producto_id > 0, linea.First.v_CantPendienteIngr, linea.Sum(Function(x) x.v_CantPendienteIngr)),
                                         linea.First.descripcion, linea.First.Producto, linea.First.Producto_Stk, linea.First.producto_stk_id, linea.First.id,
                                         rl = linea.First, producto_id, lstRemitoLinea = linea.ToList).ToList
            For Each Detrem In lstPrdStkAgrup
                Dim _FacturaLinea As New Entidad.factura_linea
                With _FacturaLinea
                    .EstadoFila = "N"c
                    ' The first currency in the enumerated list is used for the line's own price.
                    .moneda_id = modEntities.clsEnumerados.Instancia.lst_Moneda.First.id
                    ' Each line references its own clone of the invoice, not the shared Factura
                    ' object.
                    .Factura = Me.Factura.Clone
                    .descripcion = Detrem.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = Detrem.v_cantReingresar
                    Dim prod_stk = Detrem.Producto
                    ' A line without a plain product falls back to the stock item's product for
                    ' cost, IVA and codes.
                    If prod_stk.id = 0 Then prod_stk = Detrem.Producto_Stk.Producto
                    If Factura.tipo_factura = "NC COMPRA" Then
                        .precio = prod_stk.ObtenerCostoBruto(prod_stk.lstProductoCalculo) * -1
                    Else
                        .precio = prod_stk.ObtenerCostoBruto(prod_stk.lstProductoCalculo)
                    End If

                    If Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then .iva = prod_stk.ObtenerIVA(prod_stk.lstProductoCalculo)

                    .producto_stk_id = Detrem.producto_stk_id
                    .Producto_stk = Detrem.Producto_Stk
                    .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = prod_stk.cod_bar
                    .producto_id = prod_stk.id
                    .Producto = prod_stk
                    .nro_remito = Remi.num_remito
                    ' The link row starts in state "N". PersistirFacturaCompra then inserts it
                    ' with the line's quantity and sets the remito line's factura_linea_id.
                    Dim fahori As New Entidad.factura_linea_remito_linea
                    fahori.Remito_linea = Detrem.rl
                    fahori.remito_linea_id = Detrem.id
                    fahori.EstadoFila = "N"c
                    .lst_factura_Linea_Remito_Linea.Add(fahori)
                End With
                ' Groups with nothing left to re-enter produce no line.
                If _FacturaLinea.cantidad > 0 Then Me.Factura.lst_FacturaLinea.Add(_FacturaLinea)

            Next
        Next

        For Each Remi In Me.lstRemitos
            Dim lstPrdStkAgrup = (From l In Remi.lst_RemitoLinea
                                  Group l By producto_id = If(l.producto_id > 0, l.producto_id, l.Producto_Stk.producto_id) Into Group
                                  Select Group.First).ToList
            For Each Detrem In lstPrdStkAgrup
                Dim _FacturaLinea As New Entidad.factura_linea
                With _FacturaLinea
                    .EstadoFila = "N"c
                    .moneda_id = modEntities.clsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Me.Factura.Clone
                    .descripcion = Detrem.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = Detrem.v_CantidadPendienteFacturaLinea
                    Dim prod_stk = Detrem.Producto
                    If prod_stk.id = 0 Then prod_stk = Detrem.Producto_Stk.Producto

                    .precio = prod_stk.ObtenerCostoBruto(prod_stk.lstProductoCalculo)
                    If Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then .iva = prod_stk.ObtenerIVA(prod_stk.lstProductoCalculo)
                    .producto_stk_id = Detrem.producto_stk_id
                    .Producto_stk = Detrem.Producto_Stk
                    .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = prod_stk.cod_bar
                    .producto_id = prod_stk.id
                    .Producto = prod_stk
                    .nro_remito = Remi.num_remito
                    Dim fahori As New Entidad.factura_linea_remito_linea
                    fahori.Remito_linea = Detrem
                    fahori.remito_linea_id = Detrem.id
                    fahori.EstadoFila = "N"c
                    .lst_factura_Linea_Remito_Linea.Add(fahori)
                End With
                Me.Factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = _FacturaLinea.producto_id)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds one price row per COSTO BRUTO component of the product for the session company and the
    ''' given supplier (0 matches components without a supplier). Each row's amount is unit cost ×
    ''' line quantity, for example 40 × 3 = 120. Call only after the line's quantity is set.
    ''' </summary>
    Private Sub CargarPreciosLinea(ByVal fl As Entidad.factura_linea, prod As Entidad.producto, Optional ByVal idProv As Integer = 0)
#Disable Warning BC42016 ' Conversión de tipo 'Integer' a tipo 'Decimal'.
        With fl
            For Each PrdClc In prod.lstProductoCalculo.FindAll(Function(x) x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id And x.Tipo_producto_calculo.tipo = "COSTO BRUTO" And x.proveedor_id = idProv)
                Dim FacLinPre As New Entidad.factura_linea_precio
                FacLinPre.importe = PrdClc.importe * .cantidad
                FacLinPre.moneda_id = PrdClc.moneda_id
                .lst_Factura_Linea_Precio.Add(FacLinPre)
            Next
            ' Type A invoices then get their IVA/suntuario loaded, and the amounts just built are
            ' grossed up from zero rates, as if they were net.
            If Factura.tipo = "A" Then
                CargarImpuestosLinea(fl, prod, idProv)
                Me.AdecuarImportesSegunImpuestos(FacturaLinea, 0, 0)
            End If
        End With
#Enable Warning BC42016 ' Conversión de tipo 'Integer' a tipo 'Decimal'.
    End Sub
    ''' <summary>
    ''' Sets iva and suntuario on the line from the product's PORCENTAJE components. Each tax tries
    ''' the supplier-specific component, then the one with proveedor_id 0. IVA finally falls back to
    ''' the IVA COMPRA POR DEFECTO parameter, applied only when numeric. Suntuario falls back to 0.
    ''' Nothing changes unless FacturaAux is unsaved or already has a line with IVA.
    ''' </summary>
    Public Sub CargarImpuestosLinea(ByVal fl As Entidad.factura_linea, prod As Entidad.producto, Optional ByVal idProv As Integer = 0)
        If FacturaAux.id = 0 OrElse FacturaAux.lst_FacturaLinea.Exists(Function(x) x.iva > 0) Then
            With fl
                Dim PrdCalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "IVA" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = idProv)
                If PrdCalc IsNot Nothing Then
                    .iva = PrdCalc.importe
                Else
                    PrdCalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "IVA" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = 0)
                    If PrdCalc IsNot Nothing Then
                        .iva = PrdCalc.importe
                    Else
                        Dim exp = modEntities.parametro.GetValor("IVA COMPRA POR DEFECTO", "21", "Porcentaje de iva a tomar por defecto en facturas de COMPRA cuando no está definido en sus componentes de costos.")
                        If IsNumeric(exp) Then .iva = CDec(exp)
                    End If
                End If
                PrdCalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "SUNTUARIO" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = idProv)
                If PrdCalc IsNot Nothing Then
                    .suntuario = PrdCalc.importe
                Else
                    PrdCalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "SUNTUARIO" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = 0)
                    If PrdCalc IsNot Nothing Then
                        .suntuario = PrdCalc.importe
                    Else
                        .suntuario = 0
                    End If
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Rescales a gross amount from the old rates to the line's current ones through the net value,
    ''' for the line price and each price row. Example: 121 at ivaOrig 21 and suntuOrig 0 is 100
    ''' net, and with iva 10.5 it becomes 110.5. If both rates are unchanged, amounts are left as
    ''' they are.
    ''' </summary>
    Public Sub AdecuarImportesSegunImpuestos(fl As entidad.factura_linea, ivaOrig As Decimal, suntuOrig As Decimal)
        With fl
            If .iva <> ivaOrig Or .suntuario <> suntuOrig Then
                Dim ImporteSN = (.precio * 100) / (100 + ivaOrig + suntuOrig)
                .precio = (ImporteSN * (100 + .iva + .suntuario)) / 100
                For Each FLP In .lst_Factura_Linea_Precio
                    ImporteSN = (FLP.importe * 100) / (100 + ivaOrig + suntuOrig)
                    FLP.importe = (ImporteSN * (100 + .iva + .suntuario)) / 100
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' One line per stock item. Quantity defaults to 1 when the item's is 0. IVA/suntuario are
    ''' copied only for type A. Each cost material becomes a price row in the material's currency
    ''' whose amount is the material entry's cantidad value.
    ''' </summary>
    Public Sub AgregarLineas(lstProdStk As List(Of Entidad.producto_stk))
        For Each prodStk In lstProdStk
            FacturaLinea = Nothing
            With FacturaLinea
                .EstadoFila = "N"c
                .Factura = Factura
                .descripcion = prodStk.descripcion
                .cod_bar = prodStk.cod_bar_proveedor
                If Factura.tipo = "A" Then
                    .iva = prodStk.iva
                    .suntuario = prodStk.suntuario
                End If
                .Producto_stk = prodStk
                .producto_stk_id = prodStk.id
                .cantidad = IIf(prodStk.cantidad = 0, 1, prodStk.cantidad)
                For Each material In prodStk.lst_CostoMaterial
                    Dim FacLinPre As New Entidad.factura_linea_precio
                    FacLinPre.moneda_id = material.Material.moneda_id
                    FacLinPre.importe = material.cantidad
                    FacLinPre.conciliado = Factura.conciliado
                    FacLinPre.Factura_linea = FacturaLinea
                    .lst_Factura_Linea_Precio.Add(FacLinPre)
                Next
            End With
            Factura.lst_FacturaLinea.Add(FacturaLinea)
        Next
    End Sub
    ''' <summary>
    ''' One line per cheque, quantity 1, with a single price row in currency 1 for the cheque
    ''' amount. Setting Cheque_Movimiento.Cheque is what makes PersistirNotaCredDeb record an "EN
    ''' PROVEEDOR - RECHAZADO" movement and stamp the cheque as rejected.
    ''' </summary>
    Public Sub AgregarLineas(lstCheque As List(Of Entidad.cheque))
        For Each Chq In lstCheque
            FacturaLinea = Nothing
            With FacturaLinea
                .EstadoFila = "N"c
                .Factura = Factura
                .moneda_id = modEntities.moneda.MonedaDefecto.id
                .descripcion = CredDebTipo.descripcion & " Nro " & Chq.nro_cheque & " " & Chq.v_Banco
                .cod_bar = Chq.nro_cheque
                .cantidad = 1
                .Cheque_Movimiento.Cheque = Chq
                Dim FacLinPre As New Entidad.factura_linea_precio
                FacLinPre.moneda_id = 1
                FacLinPre.importe = Chq.importe
                FacLinPre.conciliado = Factura.conciliado
                FacLinPre.Factura_linea = FacturaLinea
                .lst_Factura_Linea_Precio.Add(FacLinPre)
            End With
            Factura.lst_FacturaLinea.Add(FacturaLinea)
        Next
    End Sub

    ''' <summary>
    ''' For each work order the user confirms in the jobs/materials dialog, adds one line of
    ''' quantity 1. The line holds one price row per currency that accumulates the selected jobs'
    ''' costs and materials' cantidad values. Each selected job or material also gets a
    ''' factura_linea_orden link. The dialog is disposed whether or not it was accepted.
    ''' </summary>
    Public Sub AgregarLineas(lstOrden As List(Of Entidad.orden))
        For Each Ord In lstOrden
            Dim frm As Form = ClsPermisos.loadForm(New modServicios.dlgTrabajosMateriales(Ord, Proveedor), True)
            If frm.ShowDialog = DialogResult.OK Then
                FacturaLinea = Nothing
                With FacturaLinea
                    .EstadoFila = "N"c
                    .Factura = Factura
                    .descripcion = Ord.v_Productos
                    .orden_id = Ord.id
                    .Orden = Ord
                    .cantidad = 1
                    .cod_bar = Ord.nro_orden
                    If Factura.conciliado And Factura.tipo = "A" Then
                        ' Conciliado type A lines take the first entry of the enumerated IVA list.
                        .iva = Entidad.clsEnumerados.Instancia.lst_iva(False).First
                    End If
                    For Each ordTrab In CType(frm, modServicios.dlgTrabajosMateriales).lst_OrdenTrabajo

                        ' Price rows are merged by currency. Example: two jobs of 100 and 50 in
                        ' the same currency yield one row of 150, not two rows.
                        Dim FacLinPre = .lst_Factura_Linea_Precio.Find(Function(x) x.moneda_id = ordTrab.Trabajo_precio.moneda_id)
                        If FacLinPre Is Nothing Then
                            FacLinPre = New Entidad.factura_linea_precio
                            .lst_Factura_Linea_Precio.Add(FacLinPre)
                        End If
                        FacLinPre.moneda_id = ordTrab.Trabajo_precio.moneda_id
                        FacLinPre.importe += ordTrab.vCosto
                        FacLinPre.conciliado = Factura.conciliado
                        FacLinPre.Factura_linea = FacturaLinea

                        FacturaLineaOrden = Nothing
                        With FacturaLineaOrden
                            .EstadoFila = "N"c
                            .Factura_linea = FacturaLinea
                            .orden_trabajo_id = ordTrab.id
                        End With
                        FacturaLinea.lst_Factura_Linea_Orden.Add(FacturaLineaOrden)
                    Next
                    For Each ordMaterial In CType(frm, modServicios.dlgTrabajosMateriales).lst_OrdenMaterial

                        Dim FacLinPre = .lst_Factura_Linea_Precio.Find(Function(x) x.moneda_id = ordMaterial.Material.moneda_id)
                        If FacLinPre Is Nothing Then
                            FacLinPre = New Entidad.factura_linea_precio
                            .lst_Factura_Linea_Precio.Add(FacLinPre)
                        End If
                        FacLinPre.moneda_id = ordMaterial.Material.moneda_id
                        FacLinPre.importe += ordMaterial.cantidad
                        FacLinPre.conciliado = Factura.conciliado
                        FacLinPre.Factura_linea = FacturaLinea

                        FacturaLineaOrden = Nothing
                        With FacturaLineaOrden
                            .EstadoFila = "N"c
                            .Factura_linea = FacturaLinea
                            .orden_material_id = ordMaterial.id
                        End With
                        FacturaLinea.lst_Factura_Linea_Orden.Add(FacturaLineaOrden)

                    Next
                End With
                Factura.lst_FacturaLinea.Add(FacturaLinea)
            End If
            frm.Dispose()

        Next
    End Sub

    ''' <summary>
    ''' Replaces lstFacturaLinea with the grouped expense lines of the invoice's entity. The 1000
    ''' argument is passed through as is.
    ''' </summary>
    Public Sub CargarGastosAgrupados()
        lstFacturaLinea = Entidad.factura_linea.FillListGastoAgrupado(Factura.entidad_id, 1000, getConn)
    End Sub

    ''' <summary>
    ''' Saves a credit/debit note as all-new rows: process, invoice, lines, price rows, remito
    ''' links, cheque movements, extras and taxes. It then marks the remitos delivered, finalizes
    ''' any purchase order, and posts accounting once per distinct currency. It must run inside the
    ''' transaction returned by gettrn.
    ''' </summary>
    Public Sub PersistirNotaCredDeb(Optional ByVal azul As Boolean = False, Optional ExcluirIva As Boolean = False, Optional cuentaProvId As Integer = 0)

        Dim LstMon As New List(Of Entidad.moneda)
        Dim objMon As New Entidad.moneda
        ' The currency list always starts with currency id 1, so that currency is posted even when
        ' no row uses it.
        objMon = modEntities.clsEnumerados.Instancia.lst_Moneda.Where(Function(m) m.id = 1).First
        LstMon.Add(objMon)
        With Factura
            .Proceso = New modEntities.proceso("FACTURA COMPRA", .nro_factura, .fecha, "")
            .proceso_id = .Proceso.Insert(getConn, gettrn)
            .sucursal_id = modEntities.ClsVariablesSesion.Instancia.Sucursal.id
            .usuario_id = modEntities.clsVariablesSesion.Instancia.Usuario.id
            .Insert(getConn, gettrn)
            For Each FacLin In .lst_FacturaLinea
                LstMon.Add(FacLin.Moneda)
                FacLin.factura_id = .id
                FacLin.Insert(getConn, gettrn)

                For Each [rem] In lstRemitos
                    ' Candidate remito lines are those of the same product, directly or through
                    ' their stock item. Stock lines must not be invoiced yet. A stock line whose
                    ' last movement is an INGRESO only qualifies if that movement came from a
                    ' different remito. At most the line quantity is taken, converted with
                    ' Convert.ToInt32, which rounds halves to even (2.5 gives 2).
                    Dim Rempro = modEntities.remito_linea.FillListByRemito([rem].id, getConn).FindAll(Function(rl) If(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id) = FacLin.producto_id AndAlso (If(rl.producto_stk_id > 0, rl.factura_linea_id = 0, True)) AndAlso (If(rl.producto_stk_id > 0, If(rl.Producto_Stk.vUltimoMovimiento.v_EstadoEfecto = "INGRESO", rl.Producto_Stk.vUltimoMovimiento.remito_id <> rl.remito_id, True), True))).Take(Convert.ToInt32(FacLin.cantidad)).ToList
                    For Each RemProCom In Rempro
                        RemProCom.factura_linea_id = FacLin.id
                        RemProCom.Update(getConn, gettrn)

                        'Relaciono la factura con el remito
                        Dim facLinRemLin = New modEntities.factura_linea_remito_linea
                        With facLinRemLin
                            .factura_linea_id = FacLin.id
                            .remito_linea_id = RemProCom.id
                            ' Stock products link each matched remito line with quantity 1. Other
                            ' lines link with the whole invoice line quantity.
                            If FacLin.producto_stk_id > 0 AndAlso FacLin.Producto_stk.Producto.es_producto_stk Then
                                .cantidad = 1
                            Else
                                .cantidad = FacLin.cantidad
                            End If
                            .Insert(getConn, gettrn)
                        End With
                    Next

                Next

                For Each FacLinPre In FacLin.lst_Factura_Linea_Precio
                    FacLinPre.factura_linea_id = FacLin.id
                    FacLinPre.Insert(getConn, gettrn)
                    LstMon.Add(FacLinPre.Moneda)
                Next
                ' Only lines built from a saved cheque (id > 0) create a movement. The cheque's
                ' rechazado date is set to the movement's timestamp.
                If FacLin.Cheque_Movimiento.Cheque.id > 0 Then
                    With FacLin.Cheque_Movimiento
                        .cheque_id = .Cheque.id
                        .sucursal_id = clsVariablesSesion.Instancia.Sucursal.id
                        .movimiento_estado_id = modEntities.movimiento_estado.getIdEstado("EN PROVEEDOR - RECHAZADO", "NEUTRO")
                        .fechahora = ClsMain.FechaHora
                        .factura_linea_id = FacLin.id
                        .Insert(getConn, gettrn)
                        .Cheque.rechazado = .fechahora
                        .Cheque.Update(getConn, gettrn)
                    End With
                End If
            Next

            For Each FacEx In .lst_FacturaExtra
                If FacEx.EstadoFila <> "D" Then
                    ' Credit notes store extras and taxes negative. Only positive amounts are
                    ' flipped, so a value already entered negative is not turned positive.
                    If Factura.tipo_factura = "NC COMPRA" And FacEx.importe > 0 Then
                        FacEx.importe = FacEx.importe * -1
                    End If
                    FacEx.factura_id = .id
                    FacEx.Insert(getConn, gettrn)
                    LstMon.Add(FacEx.Moneda)
                End If
            Next
            For Each FacImp In .lst_FacturaImpuesto
                If FacImp.EstadoFila <> "D" Then
                    If Factura.tipo_factura = "NC COMPRA" And FacImp.importe > 0 Then
                        FacImp.importe = FacImp.importe * -1
                    End If
                    FacImp.factura_id = .id
                    FacImp.Insert(getConn, gettrn)
                End If
            Next

            Dim FechaActual = ClsMain.FechaHora

            If lstRemitos.Count > 0 Then
                For Each [Rem] In lstRemitos
                    [Rem].entregado = ClsMain.FechaHora
                    [Rem].Update(getConn, gettrn)
                Next
            End If
            If OrdenCompra.id > 0 Then
                OrdenCompra.estado = "FINALIZADO"
                OrdenCompra.factura_id = Factura.id
                OrdenCompra.Update(getConn, gettrn)
            End If
            ' Deduplicates currencies by id, keeping the first of each. Example: ids 1, 1, 3, 1
            ' give 1 and 3, so CompraContableAzul runs twice.
            lst_Moneda = (From mo In LstMon
                          Group By mo.id Into mon = Group Select mon.First).ToList

            For Each Mo In lst_Moneda

                ClsCompraContable.CompraContableAzul(Factura, Mo, lst_Moneda, modEntities.clsVariablesSesion.Instancia, azul, Nothing, Nothing, ExcluirIva, False, cuentaProvId)
            Next

        End With

    End Sub

    ''' <summary>
    ''' Inserts or updates a purchase invoice with all its child rows, honouring each row's
    ''' EstadoFila ("D" deletes). It optionally creates a payment order and a supplier payment for
    ''' the full invoice total, then rebuilds the accounting per currency. An existing invoice first
    ''' loses its journal entries, and a linked payment order loses its entries, lines and payments,
    ''' so they can be regenerated.
    ''' </summary>
    Public Sub PersistirFacturaCompra(Optional ByVal azul As Boolean = False, Optional FormaPagoProveedor As Entidad.forma_pago = Nothing, Optional ExcluirIva As Boolean = False, Optional cuentaProvId As Integer = 0)

        Dim LstMon As New List(Of Entidad.moneda)
        Dim objMon As New Entidad.moneda
        ' Starting from Nothing means a new order object is created later, unless an existing
        ' linked order is assigned below.
        OrdenPago = Nothing
        objMon.FillBymoneda(1, getConn)
        LstMon.Add(objMon)
        Dim lfp As New List(Of Entidad.forma_pago)
        With Factura
            If .id > 0 Then 'Si existe , la elimino y creo de nuevo en la contabilidad
                EliminarLibroDiario(.proceso_id)
                .EstadoFila = "U"c
                ' Editing an invoice already paid through an order reuses that order. Its old
                ' lines and payments are removed here and recreated further down.
                If .lst_OrdenPagoLinea.Count > 0 Then
                    OrdenPago = .lst_OrdenPagoLinea.First.Orden_pago
                    EliminarLibroDiario(OrdenPago.proceso_id)
                    For Each orpl In OrdenPago.lst_OrdenPagoLinea
                        orpl.Delete(getConn, gettrn)
                    Next
                    OrdenPago.lst_OrdenPagoLinea = Nothing
                    For Each orpl In OrdenPago.lst_PagoProv
                        orpl.Delete(getConn, gettrn)
                    Next
                    OrdenPago.lst_PagoProv = Nothing
                End If
            End If
            If .proceso_id = 0 Then
                .Proceso = New modEntities.proceso("FACTURA COMPRA", .nro_factura, .fecha, "")
            End If
            ' InsertUpdate must run before proceso_id is copied, because a new process only has an
            ' id after it is saved.
            .Proceso.InsertUpdate(getConn, gettrn)
            .proceso_id = .Proceso.id
            .sucursal_id = modEntities.ClsVariablesSesion.Instancia.Sucursal.id
            .usuario_id = modEntities.clsVariablesSesion.Instancia.Usuario.id
            .InsertUpdate(getConn, gettrn)
            ' factura_id points to the invoice this one was derived from (see
            ' DuplicarFacturaColor). The original is updated to point back at this invoice, so the
            ' two reference each other.
            If .factura_id > 0 Then
                .Factura.factura_id = .id
                .Factura.Update(getConn, gettrn)
            End If

            ' Only updates are logged. A new invoice keeps the state it came with.
            If .EstadoFila = "U" Then
                Dim oLog = New modEntities.log("MODIFICACION FACTURA", "factura", .id, Me.descripcionLog)
                oLog.Insert(getConn, gettrn)
            End If

            For Each FacLin In .lst_FacturaLinea
                FacLin.factura_id = Factura.id

                ' Deleted lines remove their price rows and order links before the line itself.
                If FacLin.EstadoFila = "D" Then
                    For Each FacLinPre In FacLin.lst_Factura_Linea_Precio
                        FacLinPre.Delete(getConn, gettrn)
                    Next
                    For Each FacLinOrd In FacLin.lst_Factura_Linea_Orden
                        FacLinOrd.Delete(getConn, gettrn)
                    Next
                    FacLin.Delete(getConn, gettrn)
                Else
                    FacLin.InsertUpdate(getConn, gettrn)
                    For Each FacLinPre In FacLin.lst_Factura_Linea_Precio
                        FacLinPre.factura_linea_id = FacLin.id
                        If FacLinPre.EstadoFila = "D" Then
                            FacLinPre.Delete(getConn, gettrn)
                        Else
                            FacLinPre.InsertUpdate(getConn, gettrn)
                        End If
                        LstMon.Add(FacLinPre.Moneda)
                    Next
                    For Each FacLinOrd In FacLin.lst_Factura_Linea_Orden
                        FacLinOrd.factura_linea_id = FacLin.id
                        If FacLinOrd.EstadoFila = "D" Then
                            FacLinOrd.Delete(getConn, gettrn)
                        Else
                            ' Unsaved order links get an id one above the largest in the list.
                            ' Example: ids 0, 3 and 5 give 6 to the first new link and 7 to the
                            ' next.
                            If FacLinOrd.id = 0 Then FacLinOrd.id = (From l In FacLin.lst_Factura_Linea_Orden Select l.id).Max + 1
                            FacLinOrd.InsertUpdate(getConn, gettrn)
                        End If
                    Next
                    ' A new remito link covers the line's quantity, and the remito line points back at it.
                    For Each FacLinRem In FacLin.lst_factura_Linea_Remito_Linea.FindAll(Function(x) x.EstadoFila = "N")
                        FacLinRem.factura_linea_id = FacLin.id
                        FacLinRem.cantidad = FacLin.cantidad
                        FacLinRem.Insert(getConn, gettrn)
                        FacLinRem.Remito_linea.factura_linea_id = FacLin.id
                        FacLinRem.Remito_linea.Update(getConn, gettrn)
                    Next
                    LstMon.Add(FacLin.Moneda)

                End If
            Next

            For Each FacEx In .lst_FacturaExtra
                FacEx.factura_id = Factura.id
                If FacEx.EstadoFila = "D" Then
                    FacEx.Delete(getConn, gettrn)
                Else
                    FacEx.InsertUpdate(getConn, gettrn)
                    LstMon.Add(FacEx.Moneda)
                End If

            Next

            For Each FacPagDet In .lst_PagoDetalle
                FacPagDet.factura_id = Factura.id
                If FacPagDet.EstadoFila = "D" Then
                    FacPagDet.Delete(getConn, gettrn)
                Else
                    FacPagDet.InsertUpdate(getConn, gettrn)
                End If
            Next
            For Each FacImp In .lst_FacturaImpuesto
                FacImp.factura_id = Factura.id
                If FacImp.EstadoFila = "D" Then
                    FacImp.Delete(getConn, gettrn)
                Else
                    FacImp.InsertUpdate(getConn, gettrn)
                End If

            Next

            ' A payment order is created or refreshed only when a supplier payment method is
            ' supplied.
            If FormaPagoProveedor IsNot Nothing Then
                Dim txt As String
                Dim ordPagLin As Entidad.orden_pago_linea

                With OrdenPago
                    .proveedor_id = Me.Proveedor.id
                    .fechahora = ClsMain.FechaHoy
                    If .id = 0 Then
                        ' New orders are numbered from the last order number of the invoice's
                        ' point of sale.
                        .nro_orden = modEntities.orden_pago.ReturnLastNro(Factura.pto_vta_id)
                        ' With the USA COMUNICACIONES parameter on, a copy of the invoice's
                        ' communication line is saved as a new row (id 0) with the ORDEN DE PAGO
                        ' motive. The copy is stamped one second after the original.
                        If CBool(modEntities.parametro.GetValor("USA COMUNICACIONES", "0", "comunicaciones en los procesos.")) Then
                            'Comunicacion
                            Dim cma As Entidad.comunicacion_linea = Factura.Comunicacion_linea.Clone
                            cma.id = 0
                            'Comunicacion linea
                            cma.observaciones = "Alta de Orden de Pago Nro:  de Pago Nro: " & .nro_orden & vbCrLf & "FACTURA " & Factura.tipo & " " & Factura.nro_factura
                            cma.motivo_id = modEntities.motivo.getMotivoId("ORDEN DE PAGO", 0, "")
                            cma.fechahora = cma.fechahora.AddSeconds(1)
                            .comunicacion_linea_id = cma.InsertUpdate(getConn, gettrn)
                        End If
                    End If
                    .confirmado = ClsMain.FechaHora
                    txt = If(Factura.observacion, "")
                    ' Observations are truncated to 250 characters before going into the process
                    ' and the order.
                    If txt.Length > 250 Then txt = txt.Substring(0, 250)
                    If .proceso_id = 0 Then
                        .Proceso = New modEntities.proceso("PAGO PROVEEDOR", .nro_orden, .fechahora, txt)
                    End If
                    .Proceso.observacion = txt
                    .observaciones = txt
                    ' The payment process is chained to the invoice's process through proceso_id.
                    .Proceso.proceso_id = Factura.proceso_id
                    .proceso_id = OrdenPago.Proceso.InsertUpdate(getConn, gettrn)
                    .empresa_id = clsVariablesSesion.Instancia.Empresa.id
                    .InsertUpdate(getConn, gettrn)

                    ordPagLin = New Entidad.orden_pago_linea
                    ordPagLin.orden_pago_id = OrdenPago.id
                    ordPagLin.descripcion = "FACTURA " & Factura.tipo & " " & Factura.nro_factura
                    ' The order line covers the invoice total as computed by v_TotalFactura.
                    ordPagLin.importe = Factura.v_TotalFactura
                    ordPagLin.factura_id = Factura.id
                    ordPagLin.Insert(getConn, gettrn)
                    OrdenPago.lst_OrdenPagoLinea.Add(ordPagLin)


                End With
                Dim PagoProv = New Entidad.pago_prov
                PagoProv.fecha = ClsMain.FechaHoy
                PagoProv.forma_pago_id = FormaPagoProveedor.id
                ' The payment amount is converted from the invoice total by the payment method's
                ' currency.
                PagoProv.importe = FormaPagoProveedor.Moneda.CotizarDePeso(Factura.v_TotalFactura)
                PagoProv.orden_pago_id = OrdenPago.id
                PagoProv.proceso_id = OrdenPago.proceso_id

                PagoProv.Insert(getConn, gettrn)
                Factura.lst_OrdenPagoLinea = OrdenPago.lst_OrdenPagoLinea

                lfp.Add(FormaPagoProveedor)
                ' Collapses payment methods by id, leaving one entry per method for the accounting
                ' call.
                lfp = (From f In lfp
                       Group By f.id Into formas = Group Select formas.First).ToList

                LstMon.Add(FormaPagoProveedor.Moneda)

            End If
            If OrdenCompra.id > 0 Then
                OrdenCompra.estado = "FINALIZADO"
                OrdenCompra.factura_id = Factura.id
                OrdenCompra.Update(getConn, gettrn)
            End If


            ' The line, extra and tax lists are dropped after saving, before the accounting step
            ' runs.
            .lst_FacturaLinea = Nothing
            .lst_FacturaExtra = Nothing
            .lst_FacturaImpuesto = Nothing
        End With
        lst_Moneda = (From mo In LstMon
                      Group By mo.id Into mon = Group Select mon.First).ToList
        For Each Mo In lst_Moneda

            ClsCompraContable.CompraContableAzul(Factura, Mo, lst_Moneda, modEntities.clsVariablesSesion.Instancia, azul, OrdenPago, lfp, ExcluirIva, False, cuentaProvId)
        Next

    End Sub

    ''' <summary>
    ''' Copies what the invoice says about costs back into the supplier's cost components for each
    ''' product line. This covers COSTO BRUTO per currency and, for conciliado invoices, IVA and
    ''' SUNTUARIO. When the stored components differ from the in-memory ones, history is saved, the
    ''' rows being rewritten are deleted, and every unsaved component is inserted.
    ''' </summary>
    Public Sub ActualizarCatalogoProv(Fac As Entidad.factura, Prov As modEntities.proveedor)
        For Each FacLin In Fac.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            With FacLin
                If .producto_id > 0 Then
                    ActualizarProductoCalculo(.Producto, Prov, "COSTO BRUTO", "IMPORTE", .moneda_id, .vPrecioBruto)
                    For Each prifLinPre In .lst_Factura_Linea_Precio
                        Dim p = .Producto
                        ' Each price row stores a unit net cost. Example: a net amount of 300 for
                        ' quantity 3 sets 100.
                        ActualizarProductoCalculo(p, Prov, "COSTO BRUTO", "IMPORTE", prifLinPre.moneda_id, prifLinPre.vImporteSinIva / .cantidad)
                        .Producto = p
                    Next

                    If Fac.conciliado Then
                        If .iva > 0 Then ActualizarProductoCalculo(.Producto, Prov, "IVA", "PORCENTAJE", 1, .iva)
                        If .suntuario > 0 Then ActualizarProductoCalculo(.Producto, Prov, "SUNTUARIO", "PORCENTAJE", 1, .suntuario)
                    End If
                End If

                Dim deleted = False
                Dim lst_PC = Entidad.producto_calculo.FillListByProducto(.producto_id, getConn)
                lst_PC = lst_PC.FindAll(Function(x) x.empresa_id = Entidad.clsVariablesSesion.Instancia.Empresa.id)
                ' A change exists when a stored component for this supplier and company has no
                ' in-memory match on type, currency and amount, or the other way round. Without a
                ' change nothing is written and no history is saved.
                If lst_PC.Exists(Function(x) x.proveedor_id = Prov.id AndAlso
                                             x.empresa_id = Entidad.clsVariablesSesion.Instancia.Empresa.id AndAlso
                                             Not .Producto.lstProductoCalculo.Exists(Function(y) y.proveedor_id = Prov.id AndAlso y.empresa_id = x.empresa_id AndAlso y.tipo_producto_calculo_id = x.tipo_producto_calculo_id AndAlso y.moneda_id = x.moneda_id AndAlso y.importe = x.importe)) OrElse
                            .Producto.lstProductoCalculo.Exists(Function(x) x.proveedor_id = Prov.id AndAlso
                                                                             x.empresa_id = Entidad.clsVariablesSesion.Instancia.Empresa.id AndAlso
                                                                        Not lst_PC.Exists(Function(y) y.proveedor_id = Prov.id AndAlso
                                                                                          y.empresa_id = x.empresa_id AndAlso
                                                                                          y.tipo_producto_calculo_id = x.tipo_producto_calculo_id AndAlso
                                                                                          y.moneda_id = x.moneda_id AndAlso
                                                                                          y.importe = x.importe)) Then
                    deleted = True
                    ' History is kept for every company component of the product. Only this
                    ' supplier's COSTO BRUTO by IMPORTE rows that are being rewritten are deleted,
                    ' plus IVA and SUNTUARIO when the invoice is conciliado.
                    For Each PC In lst_PC
                        PC.GuardarHistorial(Nothing)
                        If PC.proveedor_id = Prov.id And ((PC.Tipo_producto_calculo.tipo.ToUpper = "COSTO BRUTO" And PC.Tipo_producto_calculo.formacalculo.ToUpper = "IMPORTE") Or (Fac.conciliado AndAlso {"IVA", "SUNTUARIO"}.Contains(PC.Tipo_producto_calculo.tipo.ToUpper))) AndAlso
                            .Producto.lstProductoCalculo.Exists(Function(x) x.id = 0 AndAlso x.proveedor_id = PC.proveedor_id AndAlso x.empresa_id = PC.empresa_id AndAlso x.tipo_producto_calculo_id = PC.tipo_producto_calculo_id AndAlso x.moneda_id = PC.moneda_id) Then
                            PC.Delete(getConn, gettrn)
                        End If
                    Next
                End If

                ' Inserts both brand-new components and existing ones that
                ' ActualizarProductoCalculo reset to id 0, replacing the rows deleted above.
                If deleted Then
                    For Each prc In .Producto.lstProductoCalculo.FindAll(Function(x) x.id = 0)
                        prc.Insert(getConn, gettrn)
                    Next
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Finds the product's component for supplier, type, calculation form, currency and session
    ''' company, then sets its amount. A missing one is created from the enumerated component types,
    ''' with an exception when the type is not configured. A found one has its id reset to 0 so
    ''' ActualizarCatalogoProv reinserts it.
    ''' </summary>
    Private Sub ActualizarProductoCalculo(ByRef p As Entidad.producto, prov As Entidad.proveedor, tipoPC As String, formaCalculo As String, moneda_id As Integer, valor As Decimal)
        Dim PC = p.lstProductoCalculo.Find(Function(x) x.proveedor_id = prov.id AndAlso x.Tipo_producto_calculo.tipo.ToUpper = tipoPC AndAlso x.Tipo_producto_calculo.formacalculo.ToUpper = formaCalculo AndAlso x.moneda_id = moneda_id AndAlso x.empresa_id = Entidad.clsVariablesSesion.Instancia.Empresa.id)
        If PC Is Nothing Then
            PC = New Entidad.producto_calculo
            PC.proveedor_id = prov.id
            PC.producto_id = p.id
            PC.empresa_id = Entidad.clsVariablesSesion.Instancia.Empresa.id
            PC.Tipo_producto_calculo = Entidad.clsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo.ToUpper = tipoPC AndAlso x.formacalculo.ToUpper = formaCalculo)
            PC.tipo_producto_calculo_id = PC.Tipo_producto_calculo.id
            PC.usuario_id = clsVariablesSesion.Instancia.Usuario.id
            If PC.tipo_producto_calculo_id = 0 Then Throw New Exception("No está configurado el tipo de componentes de costo: " & tipoPC & ". Consulte con el Administrador del Sistema.")
            PC.moneda_id = moneda_id
            p.lstProductoCalculo.Add(PC)
        Else
            PC.id = 0
        End If
        PC.importe = valor
    End Sub

    ''' <summary>
    ''' Rebuilds the accounting of a stored invoice from scratch. It collects currency 1, the
    ''' payment methods' currencies and every line and price row currency. It deletes all journal
    ''' entries of the invoice's process, then posts again per currency. The azul flag is derived
    ''' from the invoice not being EsReal.
    ''' </summary>
    Public Sub ReAsientoCompraContable(ByVal Fc As Entidad.factura)

        Factura = Fc
        Dim LstMon As New List(Of Entidad.moneda)
        Dim objMon As New Entidad.moneda
        Dim OrdenPago As New Entidad.orden_pago
        objMon.FillBymoneda(1, getConn)
        LstMon.Add(objMon)
        For Each pag In Factura.lst_Pago
            LstMon.Add(pag.Forma_pago.Moneda)
        Next
        For Each FacLin In Factura.lst_FacturaLinea
            For Each FacLinPre In FacLin.lst_Factura_Linea_Precio
                LstMon.Add(FacLinPre.Moneda)
            Next
            LstMon.Add(FacLin.Moneda)
        Next
        Dim azul = Not Factura.EsReal
        lst_Moneda = (From mo In LstMon
                      Group By mo.id Into mon = Group Select mon.First).ToList

        For Each proc In Factura.Proceso.lst_libro_diario
            proc.Delete(getConn, gettrn)
        Next

        For Each Mo In lst_Moneda
            ClsCompraContable.CompraContableAzul(Factura, Mo, lst_Moneda, modEntities.clsVariablesSesion.Instancia, azul, Nothing, Nothing, False, False, 0)
        Next


    End Sub
    ''' <summary>
    ''' Replaces the invoice's stored lines with the in-memory ones and rewrites its accounting
    ''' without deleting the old entries. All lines and price rows in the database are deleted, and
    ''' the non-deleted in-memory ones are inserted as new. Journal entries are then passed as one
    ''' list: the previous version's entries, reversed copies of the affected ones, and the new
    ''' entries.
    ''' </summary>
    Public Sub PersistirFacturaMarcacionContable(Optional ExcluirIva As Boolean = False)

        Dim LstMon As New List(Of Entidad.moneda)
        Dim objMon As New Entidad.moneda
        OrdenPago = Nothing
        Dim llld As List(Of Entidad.libro_diario)
        objMon.FillBymoneda(1, getConn)
        LstMon.Add(objMon)
        Dim azul = False
        With Factura
            azul = .EsFicticia
            .EstadoFila = "U"c
            Dim oLog = New modEntities.log("MODIFICACION CONTABLE FACTURA", "factura", descripcionLog)
            oLog.setAdicional("id", .id)
            oLog.Insert(getConn, gettrn)
            For Each FL In Entidad.factura_linea.FillListByFactura(.id, getConn)
                For Each fp In FL.lst_Factura_Linea_Precio
                    fp.Delete(getConn, gettrn)
                Next
                FL.Delete(getConn, gettrn)
            Next
            For Each FacLin In .lst_FacturaLinea
                If FacLin.EstadoFila <> "D" Then
                    ' Ids are zeroed because the stored rows were just deleted, so every surviving
                    ' line is inserted afresh.
                    FacLin.id = 0
                    FacLin.factura_id = .id
                    FacLin.Insert(getConn, gettrn)

                    For Each FacLinPre In FacLin.lst_Factura_Linea_Precio
                        If FacLinPre.EstadoFila <> "D" Then
                            FacLinPre.Factura_linea_id = FacLin.id
                            FacLinPre.Insert(getConn, gettrn)
                            LstMon.Add(FacLinPre.Moneda)
                        End If
                    Next
                    LstMon.Add(FacLin.Moneda)
                End If
            Next

            For Each FacPagDet In .lst_PagoDetalle
                FacPagDet.factura_id = .id
                If FacPagDet.EstadoFila = "D" Then
                    FacPagDet.Delete(getConn, gettrn)
                Else
                    FacPagDet.InsertUpdate(getConn, gettrn)
                End If
            Next
            For Each FacImp In .lst_FacturaImpuesto
                FacImp.factura_id = .id
                If FacImp.EstadoFila = "D" Then
                    FacImp.Delete(getConn, gettrn)
                Else
                    FacImp.InsertUpdate(getConn, gettrn)
                End If
            Next

            .lst_FacturaLinea = Nothing
            .lst_FacturaImpuesto = Nothing
        End With

        lst_Moneda = (From mo In LstMon
                      Group By mo.id Into mon = Group Select mon.First).ToList
        llld = New List(Of Entidad.libro_diario)
        llld.AddRange(Me.FacturaAux.Proceso.lst_libro_diario)
        ' An entry of the previous version is reversed when its account is a line's service
        ' account or its product's rubro account. The copy gets id 0 and negated amounts. Example:
        ' debe 500 becomes -500.
        For Each ld1 In Me.FacturaAux.Proceso.lst_libro_diario
            If FacturaAux.lst_FacturaLinea.Exists(Function(x) x.Servicio.cuenta_id = ld1.cuenta_id OrElse (x.producto_id > 0 AndAlso x.Producto.Rubro.cuenta_id = ld1.cuenta_id)) Then
                Dim ld = ld1.Clone
                ld.debe *= -1
                ld.haber *= -1
                ld.id = 0
                llld.Add(ld)
            End If
        Next

        For Each Mo In lst_Moneda
            ' The final True argument makes CompraContableAzul return its entries instead of
            ' posting them. Everything is then posted together by AsientoContableTodo.
            llld.AddRange(ClsCompraContable.CompraContableAzul(Factura, Mo, lst_Moneda, modEntities.clsVariablesSesion.Instancia, azul, Nothing, Nothing, ExcluirIva, True, 0))
        Next

        libro_diario.AsientoContableTodo(llld, True, True, getConn, gettrn)
    End Sub

    ''' <summary>
    ''' Deletes every journal entry of a process. Any IVA book line attached to an entry is deleted
    ''' first.
    ''' </summary>
    Private Sub EliminarLibroDiario(proceso_id As Integer)

        Dim llld = Entidad.libro_diario.FillListByProceso(proceso_id, getConn)
        For Each ld In llld
            If ld.Libro_Iva_Linea.libro_iva_id > 0 Then ld.Libro_Iva_Linea.Delete(getConn, gettrn)
            ld.Delete(getConn, gettrn)
        Next
    End Sub

    ''' <summary>
    ''' Lists the supplier's purchase invoices. With a non-empty filter it keeps only numbers
    ''' containing the text, compared case-sensitively by String.Contains.
    ''' </summary>
    Public Function FillByFcCompra(Comprobante As String) As List(Of Entidad.factura)
        Return If(Comprobante.Length = 0, Entidad.factura.FillListByTipoEntidad(getConn, Proveedor.entidad_id, "COMPRA", True), Entidad.factura.FillListByTipoEntidad(getConn, Proveedor.entidad_id, "COMPRA", True).Where(Function(f) f.nro_factura.Contains(Comprobante)).ToList)
    End Function

    ''' <summary>
    ''' Returns False when another invoice of the same entity (a different id) has the same number,
    ''' tipo, tipo_factura and conciliado flag. Example: the same number with a different conciliado
    ''' value is still valid.
    ''' </summary>
    Public Function NroFacturaValido() As Boolean
        Dim facCompTmp = Entidad.factura.FillListByParameters(getConn, Factura.nro_factura, Date.MinValue, Date.MinValue, Factura.entidad_id, True, "", 0, "AMBOS", True, 0, 0, Nothing, 0, 0, False, 0, 0, Nothing, 0, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        If facCompTmp.Any Then
            For Each facTmp In facCompTmp.FindAll(Function(x) x.id <> Factura.id)
                With facTmp
                    If .nro_factura = Factura.nro_factura And .tipo = Factura.tipo And .tipo_factura = Factura.tipo_factura And .conciliado = Factura.conciliado Then Return False
                End With
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' For lines lacking a price or currency, moves the first matching price row into the line as a
    ''' unit price rounded to 4 decimals and removes that row. When rounding leaves a remainder of
    ''' at least a cent, the line loses one unit and a one-unit line absorbs it. Example: 100 over
    ''' quantity 300 gives 0.3333, a remainder of 0.01, a line of 299 and a new line priced 0.3433.
    ''' </summary>
    Public Sub AdecuarPreciosDeLineas()
        Dim lst_nuevasLineas As New List(Of Entidad.factura_linea)
        For Each Fl In Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            If Fl.precio = 0 Or Fl.moneda_id = 0 Then 'Problemas con el precio y la moneda, en ese caso heredan el de la fac liea precio
                Dim FLP = Fl.lst_Factura_Linea_Precio.Find(Function(x) x.conciliado = Factura.conciliado And x.EstadoFila <> "D")
                If FLP IsNot Nothing Then
                    Dim precio = Math.Round(FLP.importe / Fl.cantidad, 4, MidpointRounding.AwayFromZero)
                    Dim diferencia = Math.Round(FLP.importe - (precio * Fl.cantidad), 4, MidpointRounding.AwayFromZero)
                    If Math.Round(diferencia, 2, MidpointRounding.AwayFromZero) <> 0 Then
                        'Se va a agregar una linea nueva con lo que falta.
                        Fl.cantidad -= 1
                    End If
                    Fl.moneda_id = FLP.moneda_id
                    Fl.Moneda = FLP.Moneda
                    Fl.precio = precio
                    If Math.Round(diferencia, 2, MidpointRounding.AwayFromZero) <> 0 Then
                        ' The clone is taken after the unit price is set, so the new line starts
                        ' from it. Clones are added after the loop, so they are not reprocessed.
                        Dim nvaLinea = Fl.Clone
                        nvaLinea.id = 0
                        nvaLinea.cantidad = 1
                        nvaLinea.precio += diferencia
                        lst_nuevasLineas.Add(nvaLinea)
                    End If
                    Fl.lst_Factura_Linea_Precio.Remove(FLP)
                End If
            End If
        Next
        Factura.lst_FacturaLinea.AddRange(lst_nuevasLineas)
    End Sub


    ''' <summary>
    ''' Turns the loaded invoice, in memory, into an unsaved copy with the opposite conciliado flag.
    ''' It refuses (message, False) when the invoice is conciliado and not ficticia, when it is
    ''' itself derived, or when a non-annulled derived invoice of the same tipo_factura exists. The
    ''' copy keeps lines and price rows with ids zeroed and taxes cleared, and stores the original's
    ''' id in factura_id.
    ''' </summary>
    Function DuplicarFacturaColor() As Boolean
        Dim fac As Entidad.factura = Factura
        Dim ficticia = fac.EsFicticia

        If fac.conciliado And Not ficticia Then
            MessageBox.Show("No se puede crear otra factura a partir de la seleccionada.", "Atención")
        ElseIf fac.factura_id <> 0 Then
            MessageBox.Show("La factura ya fue creada a partir de otra factura.", "Atención")
        ElseIf fac.lst_Factura.Exists(Function(x) Not x.anulado AndAlso x.tipo_factura = fac.tipo_factura) Then
            Dim s = ""
            ' The message lists every derived invoice, including annulled ones.
            For Each f In fac.lst_Factura
                s &= IIf(s.Length > 0, ", ", "") & f.v_PrefijoTipoNro
            Next
            MessageBox.Show("Ya se crearon facturas a partir de la seleccionada: " & s.Trim & ".", "Atención")
        Else
            fac.conciliado = Not fac.conciliado
            ficticia = Not ficticia
            fac.lst_FacturaExtra.Clear()
            fac.lst_FacturaImpuesto.Clear()
            For Each FacLin In fac.lst_FacturaLinea
                For Each FacLinPre In FacLin.lst_Factura_Linea_Precio
                    FacLinPre.factura_linea_id = 0
                    FacLinPre.id = 0
                    FacLinPre.conciliado = fac.conciliado
                    FacLinPre.Factura_linea = FacLin
                Next
                For Each FacLinOrd In FacLin.lst_Factura_Linea_Orden
                    FacLinOrd.factura_linea_id = 0
                    FacLinOrd.id = 0
                Next
                FacLin.id = 0
                FacLin.Factura = Factura
                FacLin.iva = 0
                FacLin.suntuario = 0
            Next
            fac.EstadoFila = "N"c
            fac.factura_id = fac.id
            fac.proceso_id = 0
            fac.Proceso = Nothing
            fac.id = 0
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Delegates to a fresh ClsPagosProveedores instance.
    ''' </summary>
    Public Function FormasdePagoProv() As List(Of Entidad.forma_pago)
        Dim ClsPagosProveedores As New ClsPagosProveedores
        Return ClsPagosProveedores.FormasdePagoProv
    End Function

    ''' <summary>
    ''' Adds one line per mesa de entrada entry with a registered quantity above zero; other entries
    ''' are skipped. Type A invoices get the first credit IVA rate. Product data is used when
    ''' present, otherwise the mercaderia text. Each of the entry's currency amounts is copied
    ''' unprorated into a price row.
    ''' </summary>
    Public Sub FacturaFromMesaEntrada()
        For Each MesaEntLin In lstMesaEntradaLinea
            FacturaLinea = Nothing
            With FacturaLinea
                .EstadoFila = "N"c
                .Factura = Factura
                If Factura.tipo = "A" Then
                    .iva = Entidad.clsEnumerados.Instancia.lst_iva_credito(False).First
                End If
                If MesaEntLin.producto_id > 0 Then
                    .descripcion = MesaEntLin.Producto.descripcion
                    .producto_id = MesaEntLin.producto_id
                    .cod_bar = MesaEntLin.Producto.cod_bar
                    .vCodProvAdic = MesaEntLin.Producto.vCodBarProv(MesaEntLin.Proveedor)
                Else
                    .descripcion = MesaEntLin.mercaderia
                End If
                If MesaEntLin.cantidad_registrada > 0 Then
                    .cantidad = MesaEntLin.cantidad_registrada
                    For Each me_Moneda In MesaEntLin.lst_MesaEntradaMoneda
                        FacturaLineaPrecio = Nothing                   'nuevas lineas precio a agregar
                        FacturaLineaPrecio.importe = me_Moneda.importe
                        FacturaLineaPrecio.moneda_id = me_Moneda.moneda_id
                        FacturaLineaPrecio.conciliado = Factura.conciliado
                        FacturaLineaPrecio.EstadoFila = "N"c
                        FacturaLineaPrecio.Factura_linea = FacturaLinea
                        ' A clone is added, so each row is a separate object while
                        ' FacturaLineaPrecio keeps holding the last one built.
                        .lst_Factura_Linea_Precio.Add(FacturaLineaPrecio.Clone)
                    Next
                    Factura.lst_FacturaLinea.Add(FacturaLinea)
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Loads the mesa de entrada lines tied to the invoice through its tracking records.
    ''' </summary>
    Public Sub getMesaEntradaRelacionada(facId As Integer)
        lstMesaEntradaLinea = Entidad.mesa_entrada_seguimiento.FillListByFactura(facId, modEntities.ClsVariablesSesion.Instancia.getConn).Select(Function(ms) ms.Mesa_entrada_linea).ToList
    End Sub

    ''' <summary>
    ''' Fills the shared table with one row per non-deleted line and returns it for binding. All
    ''' currency columns are hidden first, and ColumnasMonedas makes visible only those this invoice
    ''' uses. This call also folds each line's precio into a price row and zeroes it (see
    ''' ColumnasMonedas).
    ''' </summary>
    Public Function FacturaLineasSource(ByRef grilla As DataGridView, Optional ocultarColImporte As Boolean = True) As DataTable
        If table.Columns.Count = 0 Then CrearColumnasFijas()
        If table.Rows IsNot Nothing Then
            If table.Rows.Count > 0 Then table.Rows.Clear()
        End If

        If ocultarColImporte Then OcultarColumnasImporte(grilla)

        For Each factLin In Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            Dim r As DataRow = table.NewRow
            r("id") = factLin.id
            r("factura_linea") = factLin
            r("cantidad") = factLin.cantidad
            r("cod_bar") = factLin.cod_bar
            r("vCodProvAdic") = factLin.vCodProvAdic
            r("descripcion") = factLin.descripcion
            r("iva") = factLin.iva
            r("suntuario") = factLin.suntuario
            r("suntuarioP") = factLin.suntuario
            r("v_RemitosNros") = factLin.v_RemitosNros
            ' A vencimiento equal to the sentinel date compared here is shown as an empty string.
            r("vencimiento") = IIf(factLin.vencimiento = CType("1900-01-01 00:00:00", Date), "", factLin.vencimiento.ToShortDateString)
            r("vServicio") = factLin.vServicio
            r("vGastoTipo") = factLin.Gasto_tipo.descripcion
            r("vEntidad") = factLin.vEntidad
            r("vSucursal") = factLin.Sucursal.nombre
            r("vNroFactura") = factLin.v_FacturaNro
            r("factura_id") = factLin.factura_id
            Me.ColumnasMonedas(grilla, r, factLin)
            table.Rows.Add(r)
        Next
        Return table
    End Function
    ''' <summary>
    ''' Creates the columns every row has. Per-currency amount columns are added later by
    ''' ColumnasMonedas and ActualizarSource.
    ''' </summary>
    Private Sub CrearColumnasFijas()
        With table
            .Columns.Add("id", GetType(Integer))
            .Columns.Add("factura_linea", GetType(Entidad.factura_linea))
            .Columns.Add("cantidad", GetType(Integer))
            .Columns.Add("cod_bar", GetType(String))
            .Columns.Add("vCodProvAdic", GetType(String))
            .Columns.Add("descripcion", GetType(String))
            .Columns.Add("iva", GetType(Decimal))
            .Columns.Add("suntuarioP", GetType(Decimal))
            .Columns.Add("suntuario", GetType(Boolean))
            .Columns.Add("v_RemitosNros", GetType(String))
            .Columns.Add("vencimiento", GetType(String))
            .Columns.Add("vServicio", GetType(String))
            .Columns.Add("vGastoTipo", GetType(String))
            .Columns.Add("vEntidad", GetType(String))
            .Columns.Add("vSucursal", GetType(String))
            .Columns.Add("vNroFactura", GetType(String))
            .Columns.Add("factura_id", GetType(Integer))
        End With
    End Sub
    ''' <summary>
    ''' Appends the totals row to the table with an empty line object, so code reading factura_linea
    ''' finds an object. It styles the grid's last row and fills in the sums. The grid must already
    ''' show the table so that its last row is this one.
    ''' </summary>
    Public Sub AgragarFilaTotales(ByRef grilla As DataGridView)
        Dim r = table.NewRow
        r("id") = 0
        r("descripcion") = "---- TOTALES ----"
        r("factura_linea") = New Entidad.factura_linea
        table.Rows.Add(r)
        With grilla.Rows(grilla.RowCount - 1).DefaultCellStyle
            .Font = New Font("Verdana", 8, FontStyle.Bold)
            .BackColor = Color.DarkSlateGray
            .ForeColor = Color.White
        End With
        ActualizarTotalesGrilla(grilla)
    End Sub
    Public Sub OcultarColumnasImporte(ByRef grilla As DataGridView)
        For Each col As DataGridViewColumn In grilla.Columns
            If col.Name.Contains("colImporte_") Then col.Visible = False
        Next
    End Sub
    ''' <summary>
    ''' Fills one row's per-currency amounts. A non-zero line price is first turned into a price row
    ''' at index 0: precio × cantidad minus the bonificacion converted by the line's currency.
    ''' Precio is then zeroed, so a second call does not add it again. Unseen currencies get a table
    ''' column, a lst_Moneda entry and a grid column.
    ''' </summary>
    Public Sub ColumnasMonedas(ByRef grilla As DataGridView, ByRef r As DataRow, fl As Entidad.factura_linea)
        Dim nombre As String
        If fl.precio <> 0 Then
            Dim flp = New Entidad.factura_linea_precio
            With flp
                .importe = (fl.precio * fl.cantidad) - fl.Moneda.Cotizar(fl.bonificacion)
                .Moneda = fl.Moneda
                .moneda_id = fl.moneda_id
                .conciliado = Factura.conciliado
                .Factura_linea = fl
            End With
            fl.lst_Factura_Linea_Precio.Insert(0, flp)
            fl.precio = 0
        End If
        For Each flp In fl.lst_Factura_Linea_Precio.FindAll(Function(x) x.EstadoFila <> "D")
            flp.Factura_linea = fl
            ' Column names are the currency name in lower case without spaces, with "_PRU" for
            ' non-conciliado rows. Example: "Dolar Billete" non-conciliado gives
            ' v_importe_dolarbillete_PRU with header "(Dolar Billete)".
            nombre = flp.Moneda.nombre.ToLower.Replace(" ", "") & IIf(flp.conciliado, "", "_PRU")
            If table.Columns.IndexOf("v_importe_" & nombre) < 0 Then
                Me.lst_Moneda.Add(flp.Moneda)
                table.Columns.Add("v_importe_" & nombre, GetType(Decimal))
            End If
            Dim colImp As New DataGridViewColumn

            With colImp
                .DataPropertyName = "v_importe_" & nombre
                .HeaderText = IIf(flp.conciliado, flp.Moneda.nombre, "(" & flp.Moneda.nombre & ")")
                .Name = "colImporte_" & nombre
                .Tag = flp.Moneda
                .CellTemplate = grilla.Columns(0).CellTemplate
                .DefaultCellStyle.Format = "{N2}"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle = grilla.DefaultCellStyle.Clone()
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' New grid columns go just before colFacLinRemito when that column exists,
                ' otherwise at the end. An existing one is only made visible again.
                If grilla.Columns(colImp.Name) Is Nothing Then
                    Dim colLast = grilla.Columns("colFacLinRemito")
                    If colLast IsNot Nothing Then
                        grilla.Columns.Insert(colLast.Index, colImp)
                    Else
                        grilla.Columns.Add(colImp)
                    End If
                Else
                    grilla.Columns(colImp.Name).Visible = True
                End If
            End With

            ' The grid shows the net amount, rounded to 2 decimals.
            r("v_importe_" & nombre) = Math.Round(flp.vImporteSinIva, 2)
        Next
    End Sub
    ''' <summary>
    ''' Recomputes the totals row, which must be the last row of both table and grid. Each amount
    ''' column sums the numeric cells of every other grid row, rounded to 2 decimals. The quantity
    ''' column sums the non-deleted invoice lines instead of the grid.
    ''' </summary>
    Private Sub ActualizarTotalesGrilla(ByRef grilla As DataGridView)
        Dim r = table.Rows(grilla.RowCount - 1)
        If r IsNot Nothing Then
            For Each col As DataColumn In table.Columns
                If col.ColumnName.ToLower.Contains("v_importe_") Then
                    ' Maps a table column to its grid column by dropping the "v_" prefix. Example:
                    ' v_importe_dolarbillete gives colimporte_dolarbillete.
                    Dim nom_col = "col" & col.ColumnName.Substring(2)
                    r.Item(col) = 0
                    For Each row As DataGridViewRow In grilla.Rows
                        If row.Index < grilla.Rows.Count - 1 And IsNumeric(row.Cells(nom_col).Value) Then r.Item(col) += row.Cells(nom_col).Value
                    Next
                    r.Item(col) = Math.Round(r.Item(col), 2)
                ElseIf col.ColumnName.ToLower.Contains("cantidad") Then
                    r.Item(col) = Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(x) x.cantidad)
                End If
            Next
            With grilla.Rows(grilla.RowCount - 1).DefaultCellStyle
                .Font = New Font("Verdana", 8, FontStyle.Bold)
                .BackColor = Color.Maroon
                .ForeColor = Color.White
            End With
        End If
    End Sub
    ''' <summary>
    ''' Reflects one price row in the grid, adding its currency column to table and grid (at the
    ''' end) if missing. With i = -1 it inserts a new row for the price row's line just above the
    ''' totals row. Otherwise row i is refreshed with all of that line's non-deleted price rows,
    ''' zero amounts showing as blank. Totals are recomputed either way.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, factLinPrecio As Entidad.factura_linea_precio, Optional i As Integer = -1) As DataTable
        Dim nombre = factLinPrecio.Moneda.nombre.ToLower.Replace(" ", "") & IIf(factLinPrecio.conciliado, "", "_PRU")
        If table.Columns.IndexOf("v_importe_" & nombre) < 0 Then
            Me.lst_Moneda.Add(factLinPrecio.Moneda)
            table.Columns.Add("v_importe_" & nombre, GetType(Decimal))
            Dim colImp As New DataGridViewColumn
            With colImp
                .DataPropertyName = "v_importe_" & nombre
                .Name = "colImporte_" & nombre
                .Tag = factLinPrecio.Moneda
                .HeaderText = IIf(factLinPrecio.conciliado, factLinPrecio.Moneda.nombre, "(" & factLinPrecio.Moneda.nombre & ")")
                .CellTemplate = grilla.Columns(1).CellTemplate
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle = grilla.DefaultCellStyle.Clone()
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                grilla.Columns.Add(colImp)
            End With
        End If

        'Mostrar la columna del importe que ya existe en la factura linea
        For Each col As DataGridViewColumn In grilla.Columns
            If col.Name = "colImporte_" & nombre Then
                col.Visible = True
                Exit For
            End If
        Next

        ' All amount columns are reformatted as currency with 2 decimals on every call.
        For Each col As DataGridViewColumn In grilla.Columns
            If col.Name.Contains("colImporte_") Then
                col.DefaultCellStyle.Format = "C2"
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End If
        Next
        If i > -1 Then  'Significa que modifico la factura
            Dim DataRow = table.Rows(i)
            If DataRow IsNot Nothing Then
                For Each col As DataColumn In table.Columns
                    If col.ColumnName.ToLower.Contains("v_importe_") Then
                        ' Clearing every amount cell first removes currencies the line no longer
                        ' uses.
                        DataRow.Item(col) = DBNull.Value
                    End If
                Next
                For Each factLin_pre In factLinPrecio.Factura_linea.lst_Factura_Linea_Precio.FindAll(Function(x) x.EstadoFila <> "D")
                    Dim name = factLin_pre.Moneda.nombre.ToLower.Replace(" ", "") & IIf(factLin_pre.conciliado, "", "_PRU")
                    DataRow.Item("v_importe_" & name) = IIf(factLin_pre.vImporteSinIva <> 0, Math.Round(factLin_pre.vImporteSinIva, 2), DBNull.Value)
                Next
            End If
        Else
            Dim factLin = factLinPrecio.Factura_linea
            Dim DataRow As DataRow
            DataRow = table.NewRow
            DataRow("cantidad") = factLin.cantidad
            DataRow("cod_bar") = factLin.cod_bar
            DataRow("vCodProvAdic") = factLin.vCodProvAdic
            DataRow("descripcion") = factLin.descripcion
            DataRow("iva") = factLin.iva
            DataRow("suntuario") = factLin.suntuario
            DataRow("vencimiento") = IIf(factLin.vencimiento = CType("1900-01-01 00:00:00", Date), "", factLin.vencimiento.ToShortDateString)
            DataRow("vServicio") = factLin.vServicio
            DataRow("vGastoTipo") = factLin.Gasto_tipo.descripcion
            DataRow("vEntidad") = factLin.vEntidad
            DataRow("vSucursal") = factLin.Sucursal.nombre
            DataRow("factura_linea") = factLinPrecio.Factura_linea
            DataRow("v_importe_" & nombre) = Math.Round(factLinPrecio.vImporteSinIva, 2)
            table.Rows.InsertAt(DataRow, grilla.RowCount - 1)
        End If
        ActualizarTotalesGrilla(grilla)
        Return table
    End Function
    ''' <summary>
    ''' Refreshes the row whose factura_linea cell is the same object as fl (reference comparison).
    ''' If no row holds it, only the totals are recomputed.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, fl As Entidad.factura_linea) As DataTable
        Dim r As IEnumerable(Of DataRow)
        If fl IsNot Nothing Then
            r = From f As DataRow In table.Rows Where f.Item("factura_linea") Is fl
            If r.Count > 0 Then
                Dim Drow As DataRow = r.First
                With fl
                    ' The IVA check must run before Drow("iva") is overwritten below. Net amounts
                    ' depend on the rate, so a changed IVA redraws every amount of the row.
                    If .iva <> Drow("iva") Then 'si modifiqeuel iva, cambian los importes
                        For Each fl_pre In .lst_Factura_Linea_Precio.FindAll(Function(x) x.EstadoFila <> "D").ToList
                            Me.ActualizarSource(grilla, fl_pre, table.Rows.IndexOf(Drow))
                        Next
                    End If
                    Drow("cantidad") = .cantidad
                    Drow("cod_bar") = .cod_bar
                    Drow("descripcion") = .descripcion
                    Drow("iva") = .iva
                    Drow("suntuario") = .suntuario
                    Drow("vencimiento") = IIf(.vencimiento = CType("1900-01-01 00:00:00", Date), "", .vencimiento.ToShortDateString)
                    Drow("vServicio") = .vServicio
                    Drow("vGastoTipo") = .Gasto_tipo.descripcion
                    Drow("vEntidad") = .vEntidad
                    Drow("vSucursal") = .Sucursal.nombre
                    Drow("factura_linea") = fl
                End With
            End If
        End If
        ActualizarTotalesGrilla(grilla)
        Return table
    End Function


    ''' <summary>
    ''' Offers the currencies of the enumerated materials, ordered by their base/currency order. It
    ''' removes those already used by other price rows of FacturaLinea but keeps the currency of
    ''' FacturaLineaPrecio, the row being edited, so a line cannot get two rows in one currency.
    ''' </summary>
    Public Function getMonedasPrecios() As List(Of Entidad.moneda)
        Dim lstMondas = New List(Of Entidad.moneda)
        lstMondas.AddRange((From m In modEntities.clsEnumerados.Instancia.lstMaterial
                            Order By m.Moneda.v_Base_o_Moneda.orden
                            Select m.Moneda))
        For Each flp In FacturaLinea.lst_Factura_Linea_Precio
            If flp.moneda_id <> FacturaLineaPrecio.moneda_id AndAlso
               FacturaLinea.lst_Factura_Linea_Precio.Exists(Function(x) x.moneda_id = flp.moneda_id) Then
                lstMondas.RemoveAll(Function(x) x.id = flp.moneda_id)
            End If
        Next
        Return lstMondas

    End Function


    ''' <summary>
    ''' Reloads the line and logs the change. It moves the period of the journal entry on the line's
    ''' expense account with the old vencimiento, then the line itself. If no such entry exists it
    ''' throws, after the log row has been inserted.
    ''' </summary>
    Public Sub ActualizarPeriodoFacLin(Fl As Entidad.factura_linea, PeriodoNuevo As Date)
        With Fl
            .FillByfactura_linea(Fl.id, getConn)
            Dim Log = New modEntities.log("MODIFICACION FACTURA COMPRA", "factura_linea", Fl.id, String.Format("Factura {0} Modificación periodo: {1} = {2}", Fl.Factura.v_PrefijoTipoNro, Fl.vencimiento, PeriodoNuevo))
            Log.Insert(getConn, gettrn)
            Dim libdiario = Fl.Factura.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = Fl.Gasto_tipo.cuenta_id And x.vencimiento = Fl.vencimiento)
            If libdiario IsNot Nothing Then
                libdiario.vencimiento = PeriodoNuevo
                libdiario.Update(getConn, gettrn)

                Fl.vencimiento = PeriodoNuevo
                Fl.Update(getConn, gettrn)
            Else
                Throw New Exception("No se encontro la registracion contable para la cuenta " & Fl.Gasto_tipo.Cuenta_Descripcion & " por un importe de " & Fl.precio)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Moves the journal entry of a line to the new expense type's account, then updates the line.
    ''' The entry is found by the current account and by debe minus haber equal to the line's net
    ''' amount. Example: quantity 2, price 60.5 and IVA 21 give 121 / 1.21 = 100.00. It throws when
    ''' no entry matches.
    ''' </summary>
    Public Sub ActualizarGastoTipoFacLin(Fl As Entidad.factura_linea, NewGastoTipo As Entidad.gasto_tipo)
        With Fl
            .FillByfactura_linea(Fl.id, getConn)
            Dim Log = New modEntities.log("MODIFICACION FACTURA COMPRA", "factura_linea", Fl.id, "Factura " & Fl.Factura.v_PrefijoTipoNro & " Modificación de línea: " & IIf(Fl.gasto_tipo_id > 0, .Gasto_tipo.descripcion, Fl.descripcion) & " por " & NewGastoTipo.descripcion & ".")
            Log.Insert(getConn, gettrn)
            Dim libdiario = Fl.Factura.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = Fl.Gasto_tipo.cuenta_id And Math.Round(x.debe - x.haber, 2) = Math.Round(Fl.cantidad * Fl.precio / (1 + Fl.iva / 100), 2))
            If libdiario IsNot Nothing Then
                libdiario.cuenta_id = NewGastoTipo.cuenta_id
                libdiario.Update(getConn, gettrn)

                Fl.Gasto_tipo = NewGastoTipo
                Fl.gasto_tipo_id = NewGastoTipo.id
                Fl.Update(getConn, gettrn)
            Else
                Throw New Exception("No se encontro la registracion contable para la cuenta " & Fl.Gasto_tipo.Cuenta_Descripcion & " por un importe de " & Fl.precio)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same matching as ActualizarGastoTipoFacLin, but the journal entry is located by the line's
    ''' current entidad_id. Both the entry and the line are moved to the cost centre's entity.
    ''' </summary>
    Public Sub ActualizarCentroCostoFacLin(Fl As Entidad.factura_linea, NewCentroCosto As Entidad.centro_costo)
        With Fl
            .FillByfactura_linea(Fl.id, getConn)
            Dim Log = New modEntities.log("MODIFICACION FACTURA COMPRA", "factura_linea", Fl.id, "Factura " & Fl.Factura.v_PrefijoTipoNro & " Modificación de línea: " & Fl.descripcion & " Centro de Costo: " & IIf(Fl.entidad_id > 0, Fl.Entidad.nombre, "-") & " por " & NewCentroCosto.descripcion & ".")
            Log.Insert(getConn, gettrn)
            Dim libdiario = Fl.Factura.Proceso.lst_libro_diario.Find(Function(x) x.entidad_id = Fl.entidad_id And Math.Round(x.debe - x.haber, 2) = Math.Round(Fl.cantidad * Fl.precio / (1 + Fl.iva / 100), 2))
            If libdiario IsNot Nothing Then
                libdiario.entidad_id = NewCentroCosto.entidad_id
                libdiario.Update(getConn, gettrn)

                Fl.Entidad = NewCentroCosto.Entidad
                Fl.entidad_id = NewCentroCosto.entidad_id
                Fl.Update(getConn, gettrn)

            Else
                Throw New Exception("No se encontro la registracion contable para la cuenta " & Fl.Gasto_tipo.Cuenta_Descripcion & " por un importe de " & Fl.precio)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Changes the invoice date and moves the vencimiento of journal entries dated on the old
    ''' invoice date. Entries on accounts under the parent account given by MADRE CTACTE PROVEEDORES
    ''' are left alone. The invoice is updated last because the filter compares against its old
    ''' date.
    ''' </summary>
    Public Sub ModificarFechaFcCompra(FechaNueva As Date)
        Dim CtaCMadreId = CInt(Entidad.parametro.GetValor("MADRE CTACTE PROVEEDORES", 21100000, "Cuenta Madre de las cuentas corrientes de los proveedores"))
        Dim lstCtasProvIds = (From cta In Entidad.clsEnumerados.Instancia.Cuentas
                              Where cta.madre_id = CtaCMadreId
                              Select cta.id).ToList
        For Each ld In Factura.Proceso.lst_libro_diario.Where(Function(x) x.vencimiento = Me.Factura.fecha And Not lstCtasProvIds.Contains(x.cuenta_id)).ToList
            ld.vencimiento = FechaNueva
            ld.Update(getConn, gettrn)
        Next

        Dim LogAuditoria As New Entidad.log("MODIFICACION FACTURA COMPRA", "factura", Factura.id, "Factura " & Factura.v_PrefijoTipoNro & " Fecha " & Factura.fecha.ToShortDateString & " por " & FechaNueva.ToShortDateString & ".")
        LogAuditoria.Insert(getConn, gettrn)

        Factura.fecha = FechaNueva
        Factura.Update(getConn, gettrn)
    End Sub

    ''' <summary>
    ''' Renumbers the invoice. The stored copy supplies the old number to find its journal entries
    ''' and its process, which then receive the new one. VB's Like treats characters such as *, ?, #
    ''' and [ in the old number as pattern characters.
    ''' </summary>
    Public Sub ModificarNroFcCompra(nroNuevo As String)
        With Factura
            Dim FcCompBDD As New Entidad.factura
            FcCompBDD.FillByfactura(Factura.id, modEntities.ClsVariablesSesion.Instancia.getConn)
            For Each ld In Factura.Proceso.lst_libro_diario.Where(Function(x) x.comprobante Like FcCompBDD.nro_factura).ToList
                ld.comprobante = nroNuevo
                ld.Update(getConn, gettrn)
            Next
            FcCompBDD.Proceso.comprobante = nroNuevo
            FcCompBDD.Proceso.Update(getConn, gettrn)

            Factura.nro_factura = nroNuevo

            Dim LogAuditoria As New Entidad.log("MODIFICACION FACTURA COMPRA", "factura", .id, "Factura " & FcCompBDD.v_PrefijoTipoNro & " por " & .nro_factura & ".")
            LogAuditoria.Insert(getConn, gettrn)
            Factura.Update(getConn, gettrn)
        End With
    End Sub

    ''' <summary>
    ''' Moves a tax row and its journal entry to another tax. The entry is the one on the old tax's
    ''' account whose debe or haber equals the row amount. The log row is written only when the
    ''' entry is found, since the exception skips the insert.
    ''' </summary>
    Public Sub ModificarImpuestoFcCompra(FcImp As Entidad.factura_impuesto, NuevoImpuesto As Entidad.impuesto)
        With FcImp
            Dim ld = .Factura.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = .Impuesto.cuenta_id And (x.debe = .importe Or x.haber = .importe))
            Dim LogAuditoria As New Entidad.log("MODIFICACION FACTURA COMPRA", "factura_impuesto", .id, "Factura " & .Factura.v_PrefijoTipoNro & " Modificación de impuesto: " & .v_ImpuestoImporte & " por " & NuevoImpuesto.nombre & ".")
            If ld IsNot Nothing Then
                ld.cuenta_id = NuevoImpuesto.cuenta_id
                ld.Update(getConn, gettrn)

                .Impuesto = NuevoImpuesto
                .impuesto_id = NuevoImpuesto.id
                .Update(getConn, gettrn)
            Else
                Throw New Exception("No se encontro la registracion contable para la cuenta " & .Impuesto.Cuenta.descripcion & " por un importe de " & .importe)
            End If
            LogAuditoria.Insert(getConn, gettrn)
        End With
    End Sub


    ''' <summary>
    ''' Moves a line and its journal entry to another branch. The entry's account comes from the
    ''' expense type, else the service, else an empty account object, and the entry is matched by
    ''' the line's subtotal on either side. It throws when no entry matches.
    ''' </summary>
    Public Sub ModificarSucursalFcCompra(fl As Entidad.factura_linea, nuevaSuc As Entidad.sucursal)
        With fl
            Dim cta As Entidad.cuenta
            If .gasto_tipo_id > 0 Then
                cta = .Gasto_tipo.Cuenta
            ElseIf .servicio_id > 0 Then
                cta = .Servicio.Cuenta
            Else
                cta = New Entidad.cuenta
            End If
            Dim ld = .Factura.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = cta.id And (x.debe = .v_Subtotal Or x.haber = .v_Subtotal))
            If ld IsNot Nothing Then
                ld.sucursal_id = nuevaSuc.id
                ld.Update(getConn, gettrn)

                .Sucursal = nuevaSuc
                .sucursal_id = nuevaSuc.id
                .Update(getConn, gettrn)
            Else
                Throw New Exception("No se encontro la registracion contable para la cuenta " & .descripcion & " por un importe de " & .v_Subtotal)
            End If
            Dim LogAuditoria As New Entidad.log("MODIFICACION FACTURA COMPRA", "factura_linea", .id, "Factura " & .Factura.v_PrefijoTipoNro & " Modificación de Sucursal: " & ld.Sucursal.nombre & " por " & nuevaSuc.nombre & ".")
            LogAuditoria.Insert(getConn, gettrn)
        End With
    End Sub

End Class
