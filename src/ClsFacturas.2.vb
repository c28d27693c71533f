' Builds and maintains a purchase invoice held in the Factura property. The AgregarLineas
' overloads, CargarRemitoEnFactura and FacturaFromMesaEntrada turn remitos, stock items, cheques,
' work orders and mesa entrada lines into factura_linea rows with per-currency
' factura_linea_precio amounts. The Persistir methods write the invoice, its children and any
' payment through getConn and gettrn, then post accounting by calling
' ClsCompraContable.CompraContableAzul once per distinct currency. The Modificar and
' Actualizar...FacLin methods edit a posted invoice by first locating its matching libro_diario
' entry. FacturaLineasSource, AgragarFilaTotales and ActualizarSource share the private table,
' whose last row is the totals row, and run in that order against the bound grid.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports modEntities
Imports modFunciones
Public Class ClsFacturas
    Inherits ClsMain
    Private _Factura As modEntities.factura
    Private _FacturaLinea As factura_linea
    Private _FacturaLineaOrden As factura_linea_orden
    Private _Proveedor As proveedor
    Private _Comunicacion As comunicacion
    Private _costo_material As costo_material
    Private _FacturaLineaPrecio As factura_linea_precio
    Private _ProductoStk As producto_stk
    Private _Producto As producto
    Private _NotaCredDeb As factura
    Private _NotaCredito As factura
    Private _NotaDebito As factura
    Private _MesaEntradaLinea As mesa_entrada_linea
    Private _FacturaExtra As factura_extra
    Private _FacturaImpuesto As factura_impuesto
    Private _Remito As remito
    Private _CredDebTipo As cred_deb_tipo
    Private _Orden As orden
    ''' <summary>
    ''' Free text stored with the log rows written when an existing invoice is updated or its
    ''' accounting marks are rewritten; unlike the object properties it has no lazy default and may
    ''' be Nothing.
    ''' </summary>
    Private _descripcionLog As String
    Private _OrdenCompra As ordencompra
    Private _OrdenPago As orden_pago
    Private _moneda As modEntities.moneda
    Private _lst_Producto_stk As List(Of producto_stk)
    Private _lst_Moneda As List(Of moneda)
    Private _lst_FacturaLineaPrecio As List(Of factura_linea_precio)
    Private _lstFacturaLinea As List(Of factura_linea)
    Private _lstRemitos As List(Of remito)
    Private _lstMesaEntradaLinea As List(Of mesa_entrada_linea)
    Private _lst_PromocionesSeleccionada As List(Of promocion_linea)

#Region "Getter setter"
    ''' <summary>
    ''' Grid source shared by FacturaLineasSource, AgragarFilaTotales, ColumnasMonedas,
    ''' ActualizarSource and ActualizarTotalesGrilla. Its fixed columns are created once, currency
    ''' columns named v_importe_&lt;key&gt; are added as new currencies appear, and after
    ''' AgragarFilaTotales its last row is the totals row.
    ''' </summary>
    Private table As New DataTable
#End Region
#Region "Getter Setters"

    ''' <summary>
    ''' Second invoice used as a reference: CargarImpuestosLinea only loads tax rates when its id is
    ''' 0 or one of its lines carries IVA, and PersistirFacturaMarcacionContable reverses entries
    ''' taken from its Proceso.
    ''' </summary>
    Private Property _FacturaAux As factura
    ''' <summary>
    ''' Like every object property below, the getter builds an empty instance the first time it is
    ''' read, so reads never return Nothing. Assigning Nothing discards the current object and the
    ''' next read yields a fresh one; the line builders rely on this with FacturaLinea = Nothing
    ''' followed by With FacturaLinea to start each new line.
    ''' </summary>
    Public Property Moneda As moneda
        Get
            If IsNothing(_moneda) Then _moneda = New moneda
            Return _moneda
        End Get
        Set(value As moneda)
            _moneda = value
        End Set
    End Property
    Public Property FacturaLinea As factura_linea
        Get
            If IsNothing(_FacturaLinea) Then _FacturaLinea = New factura_linea
            Return _FacturaLinea
        End Get
        Set(value As factura_linea)
            _FacturaLinea = value
        End Set
    End Property

    Public Property FacturaLineaOrden As factura_linea_orden
        Get
            If IsNothing(_FacturaLineaOrden) Then _FacturaLineaOrden = New factura_linea_orden
            Return _FacturaLineaOrden
        End Get
        Set(value As factura_linea_orden)
            _FacturaLineaOrden = value
        End Set
    End Property

    Public Property CostoMaterial As costo_material
        Get
            If IsNothing(_costo_material) Then _costo_material = New costo_material
            Return _costo_material
        End Get
        Set(value As costo_material)
            _costo_material = value
        End Set
    End Property
    Public Property FacturaLineaPrecio As factura_linea_precio
        Get
            If IsNothing(_FacturaLineaPrecio) Then _FacturaLineaPrecio = New factura_linea_precio
            Return _FacturaLineaPrecio
        End Get
        Set(value As factura_linea_precio)
            _FacturaLineaPrecio = value
        End Set
    End Property

    Public Property Comunicacion As comunicacion
        Get
            If IsNothing(_Comunicacion) Then _Comunicacion = New comunicacion
            Return _Comunicacion
        End Get
        Set(value As comunicacion)
            _Comunicacion = value
        End Set
    End Property

    Public Property Proveedor As proveedor
        Get
            If IsNothing(_Proveedor) Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Public Property Factura As factura
        Get
            If IsNothing(_Factura) Then _Factura = New factura
            Return _Factura
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property

    Public Property FacturaAux As factura
        Get
            If IsNothing(_FacturaAux) Then _FacturaAux = New factura
            Return _FacturaAux
        End Get
        Set(value As factura)
            _FacturaAux = value
        End Set
    End Property

    Public Property NotaCredDeb As factura
        Get
            If IsNothing(_NotaCredDeb) Then _NotaCredDeb = New factura
            Return _NotaCredDeb
        End Get
        Set(value As factura)
            _NotaCredDeb = value
        End Set
    End Property

    Public Property NotaCredito As factura
        Get
            If IsNothing(_NotaCredito) Then _NotaCredito = New factura
            Return _NotaCredito
        End Get
        Set(value As factura)
            _NotaCredito = value
        End Set
    End Property
    Public Property NotaDebito As factura
        Get
            If IsNothing(_NotaDebito) Then _NotaDebito = New factura
            Return _NotaDebito
        End Get
        Set(value As factura)
            _NotaDebito = value
        End Set
    End Property
    '------------------------------------------------
    Public Property ProductoStk As producto_stk
        Get
            If IsNothing(_ProductoStk) Then _ProductoStk = New producto_stk
            Return _ProductoStk
        End Get
        Set(value As producto_stk)
            _ProductoStk = value
        End Set
    End Property

    Public Property Producto As producto
        Get
            If IsNothing(_Producto) Then _Producto = New producto
            Return _Producto
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property
    '------------------------------------------------

    <Obsolete("Se debe utiliar lstMesaEntradaLinea")>
    Public Property MesaEntradaLinea As mesa_entrada_linea
        Get
            If IsNothing(_MesaEntradaLinea) Then _MesaEntradaLinea = New mesa_entrada_linea
            Return _MesaEntradaLinea
        End Get
        Set(value As mesa_entrada_linea)
            _MesaEntradaLinea = value
        End Set
    End Property

    Public Property FacturaExtra As factura_extra
        Get
            If IsNothing(_FacturaExtra) Then _FacturaExtra = New factura_extra
            Return _FacturaExtra
        End Get
        Set(value As factura_extra)
            _FacturaExtra = value
        End Set
    End Property

    Public Property FacturaImpuesto As factura_impuesto
        Get
            If IsNothing(_FacturaImpuesto) Then _FacturaImpuesto = New factura_impuesto
            Return _FacturaImpuesto
        End Get
        Set(value As factura_impuesto)
            _FacturaImpuesto = value
        End Set
    End Property
    '------------------------------------------
    Public Property Remito As remito
        Get
            If IsNothing(_Remito) Then _Remito = New remito
            Return _Remito
        End Get
        Set(value As remito)
            _Remito = value
        End Set
    End Property
    '------------------------------------------
    Public Property CredDebTipo As cred_deb_tipo
        Get
            If IsNothing(_CredDebTipo) Then _CredDebTipo = New cred_deb_tipo
            Return _CredDebTipo
        End Get
        Set(value As cred_deb_tipo)
            _CredDebTipo = value
        End Set
    End Property

    '------------------------------------------
    Public Property Orden As orden
        Get
            If IsNothing(_Orden) Then _Orden = New orden
            Return _Orden
        End Get
        Set(value As orden)
            _Orden = value
        End Set
    End Property

    Public Property descripcionLog As String
        Get
            Return _descripcionLog
        End Get
        Set(value As String)
            _descripcionLog = value
        End Set
    End Property

    Public Property OrdenCompra As ordencompra
        Get
            If IsNothing(_OrdenCompra) Then _OrdenCompra = New ordencompra
            Return _OrdenCompra
        End Get
        Set(value As ordencompra)
            _OrdenCompra = value
        End Set
    End Property

    Public Property OrdenPago As orden_pago
        Get
            If IsNothing(_OrdenPago) Then _OrdenPago = New orden_pago
            Return _OrdenPago
        End Get
        Set(value As orden_pago)
            _OrdenPago = value
        End Set
    End Property

#End Region
#Region "Atributos Nuevos"
    ''' <summary>
    ''' The list properties follow the same lazy pattern, so For Each over them on a fresh instance
    ''' iterates an empty list instead of failing. Assigning a new list replaces it wholesale, as
    ''' CargarGastosAgrupados and getMesaEntradaRelacionada do.
    ''' </summary>
    Public Property lst_Producto_stk As List(Of producto_stk)
        Get
            If _lst_Producto_stk Is Nothing Then _lst_Producto_stk = New List(Of producto_stk)
            Return _lst_Producto_stk
        End Get
        Set(value As List(Of producto_stk))
            _lst_Producto_stk = value
        End Set
    End Property

    Public Property lst_PromocionesSeleccionada As List(Of promocion_linea)
        Get
            If _lst_PromocionesSeleccionada Is Nothing Then _lst_PromocionesSeleccionada = New List(Of promocion_linea)
            Return _lst_PromocionesSeleccionada
        End Get
        Set(value As List(Of promocion_linea))
            _lst_PromocionesSeleccionada = value
        End Set
    End Property

    Public Property lst_Moneda As List(Of moneda)
        Get
            If _lst_Moneda Is Nothing Then _lst_Moneda = New List(Of moneda)
            Return _lst_Moneda
        End Get
        Set(value As List(Of moneda))
            _lst_Moneda = value
        End Set
    End Property

    Public Property lst_FacturaLineaPrecio As List(Of factura_linea_precio)
        Get
            If _lst_FacturaLineaPrecio Is Nothing Then _lst_FacturaLineaPrecio = New List(Of factura_linea_precio)
            Return _lst_FacturaLineaPrecio
        End Get
        Set(value As List(Of factura_linea_precio))
            _lst_FacturaLineaPrecio = value
        End Set
    End Property

    Public Property lstFacturaLinea As List(Of modEntities.factura_linea)
        Get
            If _lstFacturaLinea Is Nothing Then _lstFacturaLinea = New List(Of modEntities.factura_linea)
            Return _lstFacturaLinea
        End Get
        Set(value As List(Of modEntities.factura_linea))
            _lstFacturaLinea = value
        End Set
    End Property

    Public Property lstRemitos As List(Of remito)
        Get
            If _lstRemitos Is Nothing Then _lstRemitos = New List(Of remito)
            Return _lstRemitos
        End Get
        Set(value As List(Of remito))
            _lstRemitos = value
        End Set
    End Property

    Public Property lstMesaEntradaLinea As List(Of mesa_entrada_linea)
        Get
            If _lstMesaEntradaLinea Is Nothing Then _lstMesaEntradaLinea = New List(Of mesa_entrada_linea)
            Return _lstMesaEntradaLinea
        End Get
        Set(value As List(Of mesa_entrada_linea))
            _lstMesaEntradaLinea = value
        End Set
    End Property

#End Region
#Region "Procedimientos"
    ''' <summary>
    ''' Turns the loaded invoice into an unsaved copy: with id 0, PersistirFacturaCompra skips its
    ''' existing-invoice branch and inserts. Only the invoice and line ids are zeroed; the price
    ''' rows under each line keep their ids.
    ''' </summary>
    Public Sub NotaFromFactura()
        Factura.id = 0
        For Each fl In Factura.lst_FacturaLinea
            fl.id = 0
        Next
    End Sub
#Region "Agregar Lineas"
    ''' <summary>
    ''' Appends one new invoice line per remito line that is still pending, or per every remito line
    ''' when traerTodas is True, and links each remito line back to its new line. Prices come from
    ''' the stock item's cost catalog, the linked mesa entrada amounts or another invoice line; when
    ''' the remito line carries its own per-currency amounts these replace all of them. Lines of an
    ''' NC COMPRA invoice are negated at the end.
    ''' </summary>
    Public Sub AgregarLineas(ByVal remito As remito, Optional ByVal Proveedor As proveedor = Nothing, Optional ByVal traerTodas As Boolean = False, Optional ByVal avisarSinLineas As Boolean = True)
        Dim hayLineas = False
        ' Stays 0 when no supplier is given; CargarPreciosLinea and CargarImpuestosLinea then
        ' match only catalog rows whose proveedor_id is 0, and the supplier-specific code
        ' overrides below are skipped.
        Dim provId = 0

        If Proveedor IsNot Nothing Then
            provId = Proveedor.id
        End If

        If remito.lst_RemitoLinea.Count > 0 Then

            For Each rl In remito.lst_RemitoLinea
                If rl.v_pendiente Or traerTodas Then
                    hayLineas = True
                    ' Discarding the previous line makes the lazy getter hand out a new
                    ' factura_linea, so the object already added to Factura.lst_FacturaLinea in
                    ' the last pass is not overwritten.
                    FacturaLinea = Nothing
                    With FacturaLinea
                        .EstadoFila = "N"
                        .Factura = Factura
                        .cod_bar = rl.cod_bar
                        .vCodProvAdic = rl.vCodProvAdic

                        ' A product reference wins over a stock reference for the bar codes;
                        ' vCodBarProv receives the Proveedor argument as given, which may be
                        ' Nothing.
                        If rl.producto_id > 0 Then
                            .cod_bar = rl.Producto.cod_bar
                            .vCodProvAdic = rl.Producto.vCodBarProv(Proveedor)

                        ElseIf rl.producto_stk_id > 0 Then
                            .cod_bar = rl.Producto_Stk.Producto.cod_bar
                            .vCodProvAdic = rl.Producto_Stk.Producto.vCodBarProv(Proveedor)

                        End If
                        .descripcion = rl.descripcion
                        .Producto_stk = rl.Producto_Stk
                        .producto_stk_id = .Producto_stk.id
                        .producto_id = rl.producto_id
                        .Producto = rl.Producto
                        .cantidad = IIf(rl.cantidad = 0, 1, rl.cantidad)

                        ' The quantity kept is the remito line's pending-to-enter quantity; the
                        ' mesa entrada and remito-currency prorations below scale to this value.
                        .cantidad = rl.v_CantPendienteIngr

                        .v_Remito = remito 'Se completa la propiedad v_Remito para traer el numero astillado de remitos
                        If rl.producto_stk_id > 0 Then
                            'La unidad de stock se toma desde la fila de remito
                            If provId > 0 Then
                                ' For stock items with a known supplier the main cod_bar becomes
                                ' the supplier's code, whereas in the product branch it is
                                ' vCodProvAdic that changes.
                                .cod_bar = rl.Producto_Stk.Producto.vCodBarProv(Proveedor)
                            End If

                            ' Cost is looked up on the product behind the stock item, using the
                            ' supplier id or 0.
                            CargarPreciosLinea(FacturaLinea, rl.Producto_Stk.Producto, provId)
                        ElseIf rl.producto_id > 0 Then
                            'El item es un producto. Controla moneda y agrega iva.
                            If provId > 0 Then
                                .vCodProvAdic = rl.Producto.vCodBarProv(Proveedor)
                            End If
                            ' Product lines get prices here only when tied to a mesa entrada line;
                            ' without that link nothing is priced in this branch and only the
                            ' remito-currency block further down can supply amounts.
                            If rl.vMesaEntradaLineaId > 0 Then
                                If rl.vMesaEntradaLinea.producto_id > 0 Then
                                    For Each lmWArticulos In rl.vMesaEntradaLinea.lst_MesaEntradaMoneda
                                        If .lst_Factura_Linea_Precio Is Nothing Then
                                            .lst_Factura_Linea_Precio = New List(Of factura_linea_precio)
                                        End If
                                        Dim lpWArticulos = New factura_linea_precio
                                        ' Prorates each currency amount of the mesa entrada line
                                        ' to this invoice line: 1000 registered for 4 units with a
                                        ' line cantidad of 3 gives (1000 / 4) * 3 = 750.
                                        lpWArticulos.importe = (lmWArticulos.importe / rl.vMesaEntradaLinea.cantidad_registrada) * FacturaLinea.cantidad
                                        lpWArticulos.moneda_id = lmWArticulos.moneda_id
                                        .lst_Factura_Linea_Precio.Add(lpWArticulos)
                                    Next
                                    'La unidad de stock se toma desde la fila de remito
                                    Dim prodWArticulos = .Producto
                                    ' Taxes are added here only for conciliated type A invoices.
                                    ' Passing 0 and 0 tells AdecuarImportesSegunImpuestos the
                                    ' amounts are tax-free, so with IVA 21 the 750 above becomes
                                    ' 907.5.
                                    If Factura.conciliado AndAlso Factura.tipo = "A" Then
                                        CargarImpuestosLinea(FacturaLinea, prodWArticulos, provId)
                                        AdecuarImportesSegunImpuestos(FacturaLinea, 0, 0)
                                    End If
                                Else
                                    ' A mesa entrada line without a product falls back to the
                                    ' remito product's cost catalog.
                                    CargarPreciosLinea(FacturaLinea, rl.Producto, provId)
                                End If
                            End If

                        ElseIf rl.factura_linea_id > 0 Then
                            'El item es otra factura de linea. 
                            .cod_bar = rl.Factura_Linea.cod_bar
                            Dim flOrigen = rl.Factura_Linea

                            Dim lpOrigen = New factura_linea_precio
                            lpOrigen.moneda_id = flOrigen.moneda_id
                            ' The first price row copies the origin line's unit price times the
                            ' remito quantity, or times 1 when that quantity is 0 or less, in the
                            ' origin line's currency.
                            lpOrigen.importe = flOrigen.precio * IIf(rl.cantidad > 0, rl.cantidad, 1)
                            lpOrigen.conciliado = flOrigen.Factura.conciliado
                            lpOrigen.Factura_linea = FacturaLinea

                            FacturaLinea.iva = flOrigen.iva
                            FacturaLinea.suntuario = flOrigen.suntuario

                            FacturaLinea.lst_Factura_Linea_Precio.Add(lpOrigen)

                            ' Each origin price row is cloned and prorated by remito quantity over
                            ' origin quantity: 600 over 3 origin units with 2 units on the remito
                            ' gives 400. The IVA and suntuario rates were already copied from the
                            ' origin line above.
                            For Each flp In flOrigen.lst_Factura_Linea_Precio
                                lpOrigen = New factura_linea_precio
                                lpOrigen = flp.clone
                                lpOrigen.importe = (flp.importe / flOrigen.cantidad) * rl.cantidad
                                lpOrigen.Factura_linea = FacturaLinea
                                FacturaLinea.lst_Factura_Linea_Precio.Add(lpOrigen)
                            Next
                            flOrigen = Nothing
                        End If
                        ' When the remito line has its own per-currency amounts they replace every
                        ' price loaded above: precio is zeroed, the list cleared, and each amount
                        ' prorated, so 900 for 3 remito units with a line cantidad of 2 becomes
                        ' 600.
                        If rl.vLstMonedasImportes.Count > 0 Then
                            .precio = 0
                            .lst_Factura_Linea_Precio.Clear()
                            For Each mon In rl.vLstMonedasImportes
                                Dim lp = New factura_linea_precio
                                lp.moneda_id = mon.id
                                lp.importe = (rl.vImporte(mon.id) / rl.cantidad) * .cantidad
                                .lst_Factura_Linea_Precio.Add(lp)
                            Next
                            'La unidad de stock se toma desde la fila de remito
                            Dim prod = .Producto
                            If .producto_id = 0 And .producto_stk_id > 0 Then
                                prod = .Producto_stk.Producto
                            End If

                            ' Unlike the mesa entrada branch, this adjustment applies to every
                            ' type A invoice, conciliated or not.
                            If Factura.tipo = "A" Then
                                ' The current rates are saved before CargarImpuestosLinea
                                ' overwrites them, so the adjustment rescales from old rates to
                                ' new ones: going from IVA 0 to 21 turns 600 into 726, while
                                ' unchanged rates leave amounts as they are.
                                Dim iva, suntuario As Decimal
                                iva = FacturaLinea.iva
                                suntuario = FacturaLinea.suntuario
                                CargarImpuestosLinea(FacturaLinea, prod, provId)
                                AdecuarImportesSegunImpuestos(FacturaLinea, iva, suntuario)
                            End If
                        End If

                    End With
                    ' The type is trimmed and upper-cased before comparing, so padded or
                    ' lower-case NC COMPRA values also negate every price row and the precio of
                    ' the new line.
                    If Factura.tipo_factura.Trim.ToUpper = "NC COMPRA" Then

                        For Each fln In FacturaLinea.lst_Factura_Linea_Precio
                            With fln
                                .importe *= -1
                            End With
                        Next
                        With FacturaLinea
                            .precio *= -1
                        End With
                    End If
                    ' The back-reference records on the remito line which invoice line now covers
                    ' it.
                    rl.Factura_Linea = FacturaLinea
                    Factura.lst_FacturaLinea.Add(FacturaLinea)

                End If
            Next
        End If

        ' Also shown when the remito has no lines at all, since hayLineas only turns True inside
        ' the loop.
        If Not hayLineas AndAlso avisarSinLineas Then
            MessageBox.Show("El remito no tiene líneas para agregar.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the invoice lines with one line per product or stock item found in each remito of
    ''' lstRemitos, priced from the product's gross cost and linked to the first remito line of its
    ''' group. Groups whose pending quantity is 0 or less are not added.
    ''' </summary>
    Public Sub CargarRemitoEnFactura(Optional Agrupado As Boolean = False)
        Factura.lst_FacturaLinea = Nothing
        For Each UnRemito In lstRemitos
            ' Lines are grouped by stock item id when present, otherwise by product id, and esStk
            ' keeps a stock id apart from a product id with the same number. For products only the
            ' first line's pending quantity counts while stock items sum theirs: two product lines
            ' pending 5 each give 5, two stock lines pending 1 each give 2.
            Dim lstLinAgrupadas = (From rl In UnRemito.lst_RemitoLinea
                                   Group rl By producto_id = If(rl.producto_stk_id > 0, rl.producto_stk_id, rl.producto_id), esStk = rl.producto_stk_id > 0 Into linea = Group).Select(Function(b) New With {
                                        .cantidad = b.linea.Sum(Function(x) x.cantidad),
                                        .v_cantReingresar = If(b.linea.First.producto_id > 0, b.linea.First.v_CantPendienteIngr, b.linea.Sum(Function(x) x.v_CantPendienteIngr)),
                                        .descripcion = b.linea.First.descripcion,
                                        .Producto = b.linea.First.Producto,
                                        .Producto_Stk = b.linea.First.Producto_Stk,
                                        .producto_stk_id = b.linea.First.producto_stk_id,
                                        .id = b.linea.First.id,
                                        .rl = b.linea.First,
                                        .producto_id = b.producto_id,
                                        .linea = b.linea.ToList
                                   }).ToList

            For Each lin In lstLinAgrupadas
                Dim flAux = New factura_linea
                With flAux
                    .EstadoFila = "N"
                    ' Every line starts in the first currency of the enumerated currency list.
                    .moneda_id = modEntities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    ' The line gets a clone of the invoice, not the live Factura object that
                    ' AgregarLineas assigns.
                    .Factura = Me.Factura.Clone
                    .descripcion = lin.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = lin.v_cantReingresar


                    Dim p As producto = lin.Producto
                    ' A product with id 0 means the line is a stock item, so pricing and codes
                    ' come from the stock item's product.
                    If p.id = 0 Then
                        p = lin.Producto_Stk.Producto
                    End If

                    'Si es una nota de credito de compra, se pasan los importes en negativo para poder adecuarse al libro diario y asi poder reversarla posteriormente. 
                    If Factura.tipo_factura = "NC COMPRA" Then
                        .precio = p.ObtenerCostoBruto(p.lstProductoCalculo, False, 0, Date.MinValue, 0, 0) * -1
                    Else
                        .precio = p.ObtenerCostoBruto(p.lstProductoCalculo, False, 0, Date.MinValue, 0, 0)
                    End If
                    ' IVA is set only when the invoice entity's iva text is exactly RESPONSABLE
                    ' INSCRIPTO; otherwise the line's iva is left untouched.
                    If Me.Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then
                        .iva = p.ObtenerIVA(p.lstProductoCalculo, True, 0, Date.MinValue, 0, 0)
                    End If

                    .producto_stk_id = lin.producto_stk_id
                    .Producto_stk = lin.Producto_Stk

                    .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = p.cod_bar
                    .producto_id = p.id
                    .Producto = p
                    .nro_remito = UnRemito.num_remito
                    Dim fl_rl = New factura_linea_remito_linea
                    ' Only the first remito line of the group is recorded in the link, even when
                    ' the group merged several lines.
                    fl_rl.Remito_linea = lin.rl
                    fl_rl.remito_linea_id = lin.id
                    fl_rl.EstadoFila = "N"

                    .lst_factura_Linea_Remito_Linea.Add(fl_rl)

                End With
                ' Groups with nothing pending to enter are dropped, so a fully entered remito adds
                ' no lines.
                If flAux.cantidad > 0 Then
                    Me.Factura.lst_FacturaLinea.Add(flAux)

                End If
            Next
        Next

        For Each unRemito In lstRemitos

            Dim lstLinAgrupadas = (From l In unRemito.lst_RemitoLinea
                                   Group l By producto_id = If(l.producto_id > 0, l.producto_id, l.Producto_Stk.producto_id) Into Group).Select(Function(b) b.Group.First).ToList

            For Each rl In lstLinAgrupadas
                With New factura_linea
                    .EstadoFila = "N"
                    .moneda_id = modEntities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Me.Factura.Clone
                    .descripcion = rl.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = rl.v_CantidadPendienteFacturaLinea 'Como en vFacturaLineaaCalenderizar se filtra por lo pendiente de facturar, se toma la información de esa función

                    Dim p As producto = rl.Producto
                    If p.id = 0 Then
                        p = rl.Producto_Stk.Producto
                    End If

                    .precio = p.ObtenerCostoBruto(p.lstProductoCalculo, False, 0, Date.MinValue, 0, 0)
                    If Me.Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then
                        .iva = p.ObtenerIVA(p.lstProductoCalculo, True, 0, Date.MinValue, 0, 0)
                    End If

                    .producto_stk_id = rl.producto_stk_id
                    .Producto_stk = rl.Producto_Stk
                    .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = p.cod_bar
                    .producto_id = p.id
                    .Producto = p
                    .nro_remito = unRemito.num_remito
                    Dim fl_rl = New factura_linea_remito_linea
                    fl_rl.Remito_linea = rl
                    fl_rl.remito_linea_id = rl.id
                    fl_rl.EstadoFila = "N"

                    .lst_factura_Linea_Remito_Linea.Add(fl_rl)

                End With
            Next

        Next
    End Sub

    ''' <summary>
    ''' Adds one price row per COSTO BRUTO catalog entry of the session company for the given
    ''' supplier, each worth the unit cost times the line quantity: 120 for 5 units gives 600.
    ''' idProv 0 picks the entries that have no supplier.
    ''' </summary>
    Private Sub CargarPreciosLinea(ByVal fl As factura_linea, ByVal prod As producto, Optional ByVal idProv As Integer = 0)
        With fl
            For Each pc In prod.lstProductoCalculo.FindAll(Function(x) x.empresa_id = modEntities.ClsVariablesSesion.Instancia.Empresa.id And x.Tipo_producto_calculo.tipo = "COSTO BRUTO" And x.proveedor_id = idProv)
                Dim lp = New factura_linea_precio


                lp.importe = pc.importe * .cantidad
                lp.moneda_id = pc.moneda_id
                .lst_Factura_Linea_Precio.Add(lp)
            Next
            'Controla si el proveedor carga iva
            If Factura.tipo = "A" Then
                ' Tax rates are loaded into fl, but the adjustment call that follows works on the
                ' FacturaLinea property; both callers in this class pass that same object as fl.
                CargarImpuestosLinea(fl, prod, idProv)
                'verifica si el precio ya tiene iva, sino le suma iva o lo saca.
                AdecuarImportesSegunImpuestos(FacturaLinea, 0, 0)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sets fl.iva and fl.suntuario from the product's PORCENTAJE catalog entries, preferring the
    ''' supplier's entry, then the one with proveedor_id 0. Missing IVA falls back to the IVA COMPRA
    ''' POR DEFECTO parameter (default 21) and stays unchanged if that value is not numeric; missing
    ''' suntuario becomes 0. Nothing changes unless FacturaAux.id is 0 or some FacturaAux line has
    ''' IVA above 0.
    ''' </summary>
    Public Sub CargarImpuestosLinea(ByVal fl As factura_linea, ByVal prod As producto, Optional ByVal idProv As Integer = 0)

        If Me.FacturaAux.id = 0 OrElse Me.FacturaAux.lst_FacturaLinea.Exists(Function(x) x.iva > 0) Then
            With fl
                ' Find returns the first match, so with several supplier IVA entries the earliest
                ' in lstProductoCalculo wins; type and calculation form are compared upper-cased.
                Dim prodcalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "IVA" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = idProv)
                If prodcalc IsNot Nothing Then
                    .iva = prodcalc.importe
                Else
                    prodcalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "IVA" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = 0)
                    If prodcalc IsNot Nothing Then
                        .iva = prodcalc.importe
                    Else
                        'si no encuentra ningun impuesto, tomar los parametros o por defecto
                        Dim p = modEntities.parametro.GetValor("IVA COMPRA POR DEFECTO", "21", "Porcentaje de iva a tomar por defecto en facturas de COMPRA cuando no está definido en sus componentes de costos.")
                        If IsNumeric(p) Then
                            .iva = p
                        End If
                    End If
                End If
                prodcalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "SUNTUARIO" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = idProv)
                If prodcalc IsNot Nothing Then
                    .suntuario = prodcalc.importe
                Else
                    prodcalc = prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "SUNTUARIO" And x.Tipo_producto_calculo.formacalculo.ToUpper = "PORCENTAJE" And x.proveedor_id = 0)
                    If prodcalc IsNot Nothing Then
                        .suntuario = prodcalc.importe
                    Else
                        .suntuario = 0
                    End If
                End If

            End With
        End If
    End Sub

    ''' <summary>
    ''' Rescales precio and each price row from the old rates to the line's current ones by removing
    ''' the old tax and applying the new: 121 with old IVA 21 gives 100 net and, at IVA 10.5, 110.5.
    ''' When both rates equal the old values nothing is touched.
    ''' </summary>
    Public Sub AdecuarImportesSegunImpuestos(ByVal fl As factura_linea, ByVal ivaOrig As Decimal, ByVal suntuOrig As Decimal)
        With fl
            If .iva <> ivaOrig Or .suntuario <> suntuOrig Then
                Dim preciosiniva = (.precio * 100) / (100 + ivaOrig + suntuOrig)
                .precio = (preciosiniva * (100 + .iva + .suntuario)) / 100
                For Each lp In .lst_Factura_Linea_Precio
                    preciosiniva = (lp.importe * 100) / (100 + ivaOrig + suntuOrig)
                    lp.importe = (preciosiniva * (100 + .iva + .suntuario)) / 100
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds one line per stock item. IVA and suntuario come from the item only on type A invoices,
    ''' quantity 0 becomes 1, and each costo material adds a price row worth the material's cantidad
    ''' in the material's currency, not multiplied by the line quantity.
    ''' </summary>
    Public Sub AgregarLineas(ByVal lstProdStk As List(Of producto_stk))
        For Each psk In lstProdStk
            FacturaLinea = Nothing
            With FacturaLinea
                .EstadoFila = "N"
                .Factura = Factura
                .descripcion = psk.descripcion
                .cod_bar = psk.cod_bar_proveedor
                If Factura.tipo = "A" Then
                    .iva = psk.iva
                    .suntuario = psk.suntuario
                End If
                .Producto_stk = psk
                .producto_stk_id = psk.id
                .cantidad = IIf(psk.cantidad = 0, 1, psk.cantidad)
                For Each cm In psk.lst_CostoMaterial
                    Dim lp = New factura_linea_precio
                    lp.moneda_id = cm.Material.moneda_id
                    lp.importe = cm.cantidad
                    lp.conciliado = Factura.conciliado
                    lp.Factura_linea = FacturaLinea
                    .lst_Factura_Linea_Precio.Add(lp)
                Next
            End With
            Factura.lst_FacturaLinea.Add(FacturaLinea)
        Next
    End Sub

    ''' <summary>
    ''' Adds one line per cheque with quantity 1 and a single price row equal to the cheque amount.
    ''' Setting Cheque_Movimiento.Cheque is what later makes PersistirNotaCredDeb insert an EN
    ''' PROVEEDOR - RECHAZADO movement and stamp the cheque as rejected.
    ''' </summary>
    Public Sub AgregarLineas(ByVal lstCheque As List(Of cheque))
        For Each ch In lstCheque
            FacturaLinea = Nothing
            With FacturaLinea
                .EstadoFila = "N"
                .Factura = Factura
                ' The line takes the default currency while its price row is fixed to moneda_id 1.
                .moneda_id = modEntities.moneda.MonedaDefecto.id
                .descripcion = CredDebTipo.descripcion & " Nro " & ch.nro_cheque & " " & ch.v_Banco
                .cod_bar = ch.nro_cheque
                .cantidad = 1
                .Cheque_Movimiento.Cheque = ch
                Dim lp = New factura_linea_precio
                lp.moneda_id = 1
                lp.importe = ch.importe
                lp.conciliado = Factura.conciliado
                lp.Factura_linea = FacturaLinea
                .lst_Factura_Linea_Precio.Add(lp)
            End With
            Factura.lst_FacturaLinea.Add(FacturaLinea)
        Next
    End Sub
    ''' <summary>
    ''' For each order a DlgTrabajosMateriales dialog is shown, and a line is added only when it
    ''' closes with OK. Amounts are accumulated into one price row per currency, and every chosen
    ''' work or material also gets a factura_linea_orden link. The dialog is disposed whether or not
    ''' a line was added.
    ''' </summary>
    Public Sub AgregarLineas(ByVal lstOrden As List(Of orden))
        For Each ord As modEntities.orden In lstOrden
            Dim fDetalle As Form = modPermisos.ClsPermisos.loadForm(New modServicios.DlgTrabajosMateriales(ord, Proveedor), True)
            If fDetalle.ShowDialog = DialogResult.OK Then
                FacturaLinea = Nothing
                With FacturaLinea
                    .EstadoFila = "N"
                    .Factura = Factura
                    .descripcion = ord.v_Productos
                    .orden_id = ord.id
                    .Orden = ord
                    .cantidad = 1
                    .cod_bar = ord.nro_orden
                    If Factura.conciliado And Factura.tipo = "A" Then
                        ' On conciliated type A invoices IVA is the first value of the enumerated
                        ' IVA list.
                        .iva = modEntities.ClsEnumerados.Instancia.lst_iva.First
                    End If
                    For Each ot In CType(fDetalle, modServicios.DlgTrabajosMateriales).lst_OrdenTrabajo
                        ' Reuses the row already opened for this currency so amounts add up: works
                        ' of 100 and 50 in one currency plus a material of 30 in another leave
                        ' rows of 150 and 30.
                        Dim listpre = .lst_Factura_Linea_Precio.Find(Function(linpre) linpre.moneda_id = ot.Trabajo_precio.moneda_id)
                        If listpre Is Nothing Then
                            listpre = New factura_linea_precio
                            .lst_Factura_Linea_Precio.Add(listpre)
                        End If
                        listpre.moneda_id = ot.Trabajo_precio.moneda_id
                        listpre.importe += ot.vCosto
                        listpre.conciliado = Factura.conciliado
                        listpre.Factura_linea = FacturaLinea

                        FacturaLineaOrden = Nothing
                        With FacturaLineaOrden
                            .EstadoFila = "N"
                            .Factura_linea = FacturaLinea
                            .orden_trabajo_id = ot.id
                        End With
                        FacturaLinea.lst_Factura_Linea_Orden.Add(FacturaLineaOrden)
                    Next

                    For Each om In CType(fDetalle, modServicios.DlgTrabajosMateriales).lst_OrdenMaterial
                        Dim lispre = .lst_Factura_Linea_Precio.Find(Function(linpre) linpre.moneda_id = om.Material.moneda_id)
                        If lispre Is Nothing Then
                            lispre = New factura_linea_precio
                            .lst_Factura_Linea_Precio.Add(lispre)
                        End If
                        lispre.moneda_id = om.Material.moneda_id
                        lispre.importe += om.cantidad
                        lispre.conciliado = Factura.conciliado
                        lispre.Factura_linea = FacturaLinea

                        FacturaLineaOrden = Nothing
                        With FacturaLineaOrden
                            .EstadoFila = "N"
                            .Factura_linea = FacturaLinea
                            .orden_material_id = om.id
                        End With
                        FacturaLinea.lst_Factura_Linea_Orden.Add(FacturaLineaOrden)
                    Next
                End With
                Factura.lst_FacturaLinea.Add(FacturaLinea)

            End If
            fDetalle.Dispose()
        Next
    End Sub

#End Region
    Public Sub CargarGastosAgrupados()
        ' Replaces lstFacturaLinea with grouped expense lines of the invoice entity;
        ' Factura.lst_FacturaLinea is not touched.
        lstFacturaLinea = factura_linea.FillListGastoAgrupado(Factura.entidad_id, 1000, getConn)
    End Sub
    ''' <summary>
    ''' Writes a credit or debit note as new rows: every record goes through Insert, unlike the
    ''' InsertUpdate used by PersistirFacturaCompra. It ties remito lines to the new invoice lines,
    ''' records rejected cheques, negates positive extras and taxes of NC COMPRA, marks the remitos
    ''' as delivered and finalizes the purchase order, then posts accounting once per distinct
    ''' currency collected.
    ''' </summary>
    Public Sub PersistirNotaCredDeb(Optional ByVal azul As Boolean = False, Optional ByVal ExcluirIva As Boolean = False, Optional ByVal cuentaProvId As Integer = 0)
        Dim lstMon As New List(Of moneda)
        Dim monedaBase As New moneda

        ' First throws if no enumerated currency has id 1; that currency always opens the list
        ' passed to the accounting calls.
        monedaBase = (From m In modEntities.ClsEnumerados.Instancia.lst_Moneda Where m.id = 1).First
        lstMon.Add(monedaBase)
        With Factura
            .Proceso = New proceso("FACTURA COMPRA", .nro_factura, .fecha, "")
            ' The id returned by the Proceso insert becomes the invoice's proceso_id before the
            ' invoice itself is inserted.
            .proceso_id = .Proceso.Insert(getConn, gettrn)
            .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
            .Insert(getConn, gettrn)
            For Each fl In .lst_FacturaLinea
                lstMon.Add(fl.Moneda)
                fl.factura_id = .id
                fl.Insert(getConn, gettrn)

                For Each unRemito In lstRemitos
                    ' Remito lines are reread from the database for each invoice line and each
                    ' remito.
                    Dim lst = remito_linea.FillListByRemito(unRemito.id, getConn)
                    ' Candidates share the invoice line's product, directly or through the stock
                    ' item. Stock lines also need factura_linea_id 0 and a last stock movement
                    ' that is not an INGRESO from this same remito. Take keeps at most
                    ' CInt(fl.cantidad) of them, so 3 units over 5 candidates links the first 3;
                    ' CInt rounds half to even, so 2.5 links 2.
                    Dim lalin As List(Of remito_linea) = lst.FindAll(Function(x) If(x.producto_id > 0, x.producto_id, x.Producto_Stk.producto_id) = fl.producto_id AndAlso
                                                                         If(x.producto_stk_id > 0, x.factura_linea_id = 0, True) AndAlso
                                                                         If(x.producto_stk_id > 0, If(x.Producto_Stk.vUltimoMovimiento.v_EstadoEfecto = "INGRESO", x.Producto_Stk.vUltimoMovimiento.remito_id <> x.remito_id, True), True)).Take(CInt(fl.cantidad)).ToList

                    For Each rl In lalin
                        rl.factura_linea_id = fl.id

                        rl.Update(getConn, gettrn)

                        Dim fl_rl = New factura_linea_remito_linea
                        With fl_rl
                            .factura_linea_id = fl.id
                            .remito_linea_id = rl.id
                            ' A unit stock product counts 1 per linked remito line, while any
                            ' other line records its full quantity on each link.
                            If fl.producto_stk_id > 0 AndAlso fl.Producto_stk.Producto.es_producto_stk Then
                                .cantidad = 1
                            Else
                                .cantidad = fl.cantidad
                            End If
                        End With
                        fl_rl.Insert(getConn, gettrn)

                    Next
                Next

                For Each flp In fl.lst_Factura_Linea_Precio
                    flp.factura_linea_id = fl.id
                    flp.Insert(getConn, gettrn)
                    lstMon.Add(flp.Moneda)
                Next

                ' Only lines built from a saved cheque get a movement; the cheque's rechazado date
                ' is set to the movement timestamp.
                If fl.Cheque_Movimiento.Cheque.id > 0 Then
                    With fl.Cheque_Movimiento
                        .cheque_id = .Cheque.id
                        .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        .movimiento_estado_id = movimiento_estado.getIdEstado("EN PROVEEDOR - RECHAZADO", "NEUTRO")
                        .fechahora = ClsMain.FechaHora
                        .factura_linea_id = fl.id
                        .Insert(getConn, gettrn)
                        .Cheque.rechazado = .fechahora
                        .Cheque.Update(getConn, gettrn)
                    End With
                End If

            Next
            ' Rows marked D are skipped rather than deleted, as nothing of this note is stored
            ' yet. Positive amounts of an NC COMPRA turn negative and negative ones stay, so 50
            ' and -50 both end as -50.
            For Each fe In .lst_FacturaExtra
                If fe.EstadoFila <> "D" Then
                    If .tipo_factura = "NC COMPRA" And fe.importe > 0 Then
                        fe.importe *= -1
                    End If
                    fe.factura_id = .id
                    fe.Insert(getConn, gettrn)
                    lstMon.Add(fe.Moneda)
                End If
            Next
            For Each fi In .lst_FacturaImpuesto
                If fi.EstadoFila <> "D" Then
                    If .tipo_factura = "NC COMPRA" And fi.importe > 0 Then
                        fi.importe *= -1
                    End If
                    fi.factura_id = .id
                    fi.Insert(getConn, gettrn)
                End If
            Next
            Dim fechahora As Date = ClsMain.FechaHora

            If lstRemitos.Count > 0 Then
                For Each unRemito In lstRemitos
                    ' Each remito is stamped as delivered with its own FechaHora reading.
                    unRemito.entregado = ClsMain.FechaHora
                    unRemito.Update(getConn, gettrn)
                Next
            End If

            ' A loaded purchase order is closed and pointed at this invoice; with id 0 it is left
            ' alone.
            If OrdenCompra.id > 0 Then
                OrdenCompra.estado = "FINALIZADO"
                OrdenCompra.factura_id = Factura.id
                OrdenCompra.Update(getConn, gettrn)
            End If

            ' Duplicates by id are dropped keeping the first object, so the id 1 currency added at
            ' the start is the one passed on.
            lst_Moneda = (From mo In lstMon Group mo By id = mo.id Into mm = Group Select mm.First).ToList
            For Each m In lst_Moneda
                ' The full currency list goes to every call, with no payment order or payment
                ' forms.
                ClsCompraContable.CompraContableAzul(Factura, m, lst_Moneda, modEntities.ClsVariablesSesion.Instancia, azul, Nothing, Nothing, ExcluirIva, False, cuentaProvId)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Saves a new or existing purchase invoice. For an existing one it first removes its
    ''' accounting entries and, if a payment order covers it, that order's entries, lines and
    ''' payments so they can be rebuilt. Children are deleted or saved according to EstadoFila D.
    ''' With a payment form, an order with one line and one payment for the invoice total is
    ''' written; finally accounting is posted once per distinct currency.
    ''' </summary>
    Public Sub PersistirFacturaCompra(Optional ByVal azul As Boolean = False, Optional ByVal FormaPagoProveedor As forma_pago = Nothing, Optional ByVal ExcluirIva As Boolean = False, Optional ByVal cuentaProvId As Integer = 0)
        Dim lstMon As New List(Of moneda)
        Dim monedaBase As New moneda
        ' Clears any order left from a previous call; reading OrdenPago later yields a new empty
        ' one unless an existing order is picked up below.
        OrdenPago = Nothing
        ' Unlike PersistirNotaCredDeb, the id 1 currency is read from the database here.
        monedaBase.FillBymoneda(1, getConn)
        lstMon.Add(monedaBase)
        Dim lstFP As New List(Of forma_pago)
        With Factura
            If .id > 0 Then
                ' Old entries go first so the reposting at the end does not duplicate them.
                EliminarLibroDiario(.proceso_id)

                ' Marks the invoice as updated; this is what later triggers the MODIFICACION
                ' FACTURA log.
                .EstadoFila = "U"
                If .lst_OrdenPagoLinea.Count > 0 Then
                    ' Only the order of the first payment line is reused; its lines and payments
                    ' are deleted and the list properties reset so new ones are written.
                    OrdenPago = .lst_OrdenPagoLinea.First.Orden_pago
                    EliminarLibroDiario(OrdenPago.proceso_id)

                    For Each opl In OrdenPago.lst_OrdenPagoLinea
                        opl.Delete(getConn, gettrn)
                    Next
                    OrdenPago.lst_OrdenPagoLinea = Nothing

                    For Each pp In OrdenPago.lst_PagoProv
                        pp.Delete(getConn, gettrn)
                    Next
                    OrdenPago.lst_PagoProv = Nothing
                End If
            End If

            ' An invoice that already has a proceso keeps it; only one without gets a new FACTURA
            ' COMPRA proceso.
            If .proceso_id = 0 Then
                .Proceso = New proceso("FACTURA COMPRA", .nro_factura, .fecha, "")
            End If
            .Proceso.InsertUpdate(getConn, gettrn)
            .proceso_id = .Proceso.id
            .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
            .InsertUpdate(getConn, gettrn)

            ' When this invoice was derived from another, as DuplicarFacturaColor prepares, the
            ' origin invoice is given this invoice's id, so both point at each other.
            If .factura_id > 0 Then
                .Factura.factura_id = .id
                .Factura.Update(getConn, gettrn)
            End If

            If .EstadoFila = "U" Then
                Dim log As New log("MODIFICACION FACTURA", "factura", .id, descripcionLog)
                log.Insert(getConn, gettrn)

            End If
            ' fl.factura_id is assigned even for lines being deleted. A deleted line removes its
            ' price rows and order links before itself.
            For Each fl In .lst_FacturaLinea
                fl.factura_id = Factura.id
                If fl.EstadoFila = "D" Then
                    For Each flp In fl.lst_Factura_Linea_Precio
                        flp.Delete(getConn, gettrn)
                    Next
                    For Each ojs In fl.lst_Factura_Linea_Orden
                        ojs.Delete(getConn, gettrn)
                    Next
                    fl.Delete(getConn, gettrn)
                Else
                    fl.InsertUpdate(getConn, gettrn)
                    For Each flp In fl.lst_Factura_Linea_Precio
                        flp.factura_linea_id = fl.id
                        If flp.EstadoFila = "D" Then
                            flp.Delete(getConn, gettrn)
                        Else
                            flp.InsertUpdate(getConn, gettrn)
                        End If
                        lstMon.Add(flp.Moneda)
                    Next

                    For Each ojs In fl.lst_Factura_Linea_Orden
                        ojs.factura_linea_id = fl.id
                        If ojs.EstadoFila = "D" Then
                            ojs.Delete(getConn, gettrn)
                        Else
                            ' A new order link takes the largest id in the list plus one, its own
                            ' 0 included: with existing ids 4 and 7 it gets 8, and with no saved
                            ' links the first new one gets 1 and the next 2.
                            If ojs.id = 0 Then
                                ojs.id = fl.lst_Factura_Linea_Orden.Max(Function(x) x.id) + 1
                            End If
                            ojs.InsertUpdate(getConn, gettrn)
                        End If
                    Next
                    ' Currencies of saved lines and their price rows join the list for posting;
                    ' deleted lines contribute none.
                    lstMon.Add(fl.Moneda)
                End If
            Next

            For Each fe In .lst_FacturaExtra
                fe.factura_id = .id
                If fe.EstadoFila = "D" Then
                    fe.Delete(getConn, gettrn)
                Else
                    fe.InsertUpdate(getConn, gettrn)
                    lstMon.Add(fe.Moneda)
                End If
            Next
            For Each pd In .lst_PagoDetalle
                pd.factura_id = .id
                If pd.EstadoFila = "D" Then
                    pd.Delete(getConn, gettrn)
                Else
                    pd.InsertUpdate(getConn, gettrn)
                End If
            Next
            For Each fi In .lst_FacturaImpuesto
                fi.factura_id = .id
                If fi.EstadoFila = "D" Then
                    fi.Delete(getConn, gettrn)
                Else

                    fi.InsertUpdate(getConn, gettrn)
                End If
            Next

            ' A payment is written only when a payment form is passed. An order picked up above is
            ' reused with its number; otherwise a new number is taken from the invoice's point of
            ' sale.
            If Not FormaPagoProveedor Is Nothing Then
                With OrdenPago
                    .proveedor_id = Proveedor.id
                    .fechahora = ClsMain.FechaHoy
                    If .id = 0 Then
                        .nro_orden = orden_pago.ReturnLastNro(Me.Factura.pto_vta_id)
                        Dim UserComunica As Boolean = parametro.GetValor("USA COMUNICACIONES", "0", "comunicaciones en los procesos.")
                        ' With communications enabled, the invoice's communication line is cloned,
                        ' given id 0 so it is inserted as new, and stamped one second later than
                        ' the original.
                        If UserComunica Then
                            Dim c = Me.Factura.Comunicacion_linea.Clone
                            c.id = 0
                            c.observaciones = "Alta de Orden de Pago Nro:  de Pago Nro: " & .nro_orden & vbCrLf & "FACTURA " & Me.Factura.tipo & " " & Me.Factura.nro_factura
                            c.motivo_id = modEntities.motivo.getMotivoId("ORDEN DE PAGO", 0, "")
                            c.fechahora = c.fechahora.AddSeconds(1)
                            .comunicacion_linea_id = c.InsertUpdate(getConn, gettrn)
                        End If
                    End If

                    .confirmado = ClsMain.FechaHora
                    If .proceso_id = 0 Then
                        .Proceso = New proceso("PAGO PROVEEDOR", .nro_orden, .fechahora, "")
                    End If
                    ' The payment's proceso is linked under the invoice's proceso.
                    .Proceso.proceso_id = Me.Factura.proceso_id
                    .proceso_id = .Proceso.InsertUpdate(getConn, gettrn)
                    .empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                    .InsertUpdate(getConn, gettrn)
                    Dim opl = New orden_pago_linea
                    With opl
                        .orden_pago_id = OrdenPago.id
                        .descripcion = "FACTURA " & Me.Factura.tipo & " " & Me.Factura.nro_factura
                        ' The single order line pays the whole invoice total.
                        .importe = Me.Factura.v_TotalFactura
                        .factura_id = Factura.id
                        .Insert(getConn, gettrn)
                    End With
                    OrdenPago.lst_OrdenPagoLinea.Add(opl)
                End With

                Dim pp = New pago_prov
                With pp
                    .fecha = ClsMain.FechaHoy
                    .forma_pago_id = FormaPagoProveedor.id
                    ' The payment amount is the invoice total converted with the payment form's
                    ' currency.
                    .importe = FormaPagoProveedor.Moneda.CotizarDePeso(Me.Factura.v_TotalFactura)
                    .orden_pago_id = OrdenPago.id
                    .proceso_id = OrdenPago.proceso_id
                    .Insert(getConn, gettrn)
                End With

                ' The invoice now lists the order's lines, so it reflects the payment just
                ' written.
                Factura.lst_OrdenPagoLinea = OrdenPago.lst_OrdenPagoLinea

                lstFP.Add(FormaPagoProveedor)
                ' Dedupes payment forms by id; here it holds just the one passed.
                lstFP = (From f In lstFP Group f By id = f.id Into ff = Group Select ff.First).ToList
                lstMon.Add(FormaPagoProveedor.Moneda)
            End If

            If OrdenCompra.id > 0 Then
                OrdenCompra.estado = "FINALIZADO"
                OrdenCompra.factura_id = Factura.id
                OrdenCompra.Update(getConn, gettrn)
            End If

            .lst_FacturaLinea = Nothing
            .lst_FacturaExtra = Nothing
            .lst_FacturaImpuesto = Nothing
        End With
        lst_Moneda = (From mo In lstMon Group mo By id = mo.id Into mm = Group Select mm.First).ToList
        For Each m In lst_Moneda
            ' When no payment form was given, OrdenPago is the existing order cleared above or,
            ' failing that, a new empty one, and lstFP is empty.
            ClsCompraContable.CompraContableAzul(Me.Factura, m, lst_Moneda, modEntities.ClsVariablesSesion.Instancia, azul, Me.OrdenPago, lstFP, ExcluirIva, False, cuentaProvId)
        Next
    End Sub
    ''' <summary>
    ''' Syncs the supplier's cost catalog from an invoice. For each non-deleted product line it sets
    ''' the gross cost in the line currency and a unit cost per price row, plus IVA and suntuario
    ''' percentages on conciliated invoices. It then compares the stored catalog rows of the session
    ''' company with the in-memory ones for this supplier and, only when they differ, saves history,
    ''' deletes the rows being rewritten and inserts every in-memory row with id 0.
    ''' </summary>
    Public Sub ActualizarCatalogoProv(ByVal Fac As factura, ByVal Prov As proveedor)
        For Each fll In Fac.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            With fll
                If .producto_id > 0 Then
                    ActualizarProductoCalculo(.Producto, Prov, "COSTO BRUTO", "IMPORTE", .moneda_id, .vPrecioBruto)
                    For Each flp In .lst_Factura_Linea_Precio
                        ' Price rows are stored per unit without IVA: 300 net over 4 units gives
                        ' 75.
                        ActualizarProductoCalculo(.Producto, Prov, "COSTO BRUTO", "IMPORTE", flp.moneda_id, flp.vImporteSinIva / .cantidad)
                    Next
                    If Fac.conciliado Then
                        If fll.iva > 0 Then
                            ' Percentages are stored under moneda_id 1 and only when above 0.
                            ActualizarProductoCalculo(.Producto, Prov, "IVA", "PORCENTAJE", 1, fll.iva)
                        End If
                        If fll.suntuario > 0 Then
                            ActualizarProductoCalculo(.Producto, Prov, "SUNTUARIO", "PORCENTAJE", 1, fll.suntuario)
                        End If
                    End If
                End If
                Dim hayNuevos = False

                Dim lstProdCalOri = producto_calculo.FillListByProducto(.producto_id, getConn) ' Buscar en la BD los que carga el proveedor
                lstProdCalOri = lstProdCalOri.FindAll(Function(x) x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id)
                ' True when a stored supplier row has no in-memory row with the same type,
                ' currency and amount, or the other way round; a stored cost of 70 against an
                ' in-memory 75 is enough.
                If lstProdCalOri.Exists(Function(x) x.proveedor_id = Prov.id AndAlso
                                       x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id AndAlso
                                       Not fll.Producto.lstProductoCalculo.Exists(Function(y) y.proveedor_id = Prov.id AndAlso
                                       y.empresa_id = x.empresa_id AndAlso
                                       y.tipo_producto_calculo_id = x.tipo_producto_calculo_id AndAlso
                                       y.moneda_id = x.moneda_id AndAlso
                                       y.importe = x.importe)) _
                    OrElse
                   fll.Producto.lstProductoCalculo.Exists(Function(x) x.proveedor_id = Prov.id AndAlso
                                                          x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id AndAlso
                                                          Not lstProdCalOri.Exists(Function(y) y.proveedor_id = Prov.id AndAlso
                                                                                      y.empresa_id = x.empresa_id AndAlso
                                                                                      y.tipo_producto_calculo_id = x.tipo_producto_calculo_id AndAlso
                                                                                      y.moneda_id = x.moneda_id AndAlso
                                                                                      y.importe = x.importe)) Then

                    hayNuevos = True
                    ' History is saved for every stored row first. Then the supplier's gross-cost
                    ' amounts that are being rewritten are deleted, and so are its IVA and SUNTUARIO
                    ' rows being rewritten on conciliated invoices, so that the reinsert below does
                    ' not duplicate them.
                    For Each pci In lstProdCalOri
                        pci.GuardarHistorial(Nothing)
                        If pci.proveedor_id = Prov.id And ((pci.Tipo_producto_calculo.tipo.ToUpper = "COSTO BRUTO" And pci.Tipo_producto_calculo.formacalculo.ToUpper = "IMPORTE") Or
                            (Fac.conciliado AndAlso {"IVA", "SUNTUARIO"}.Contains(pci.Tipo_producto_calculo.tipo.ToUpper))) AndAlso
                            fll.Producto.lstProductoCalculo.Exists(Function(x) x.id = 0 AndAlso x.proveedor_id = pci.proveedor_id AndAlso x.empresa_id = pci.empresa_id AndAlso x.tipo_producto_calculo_id = pci.tipo_producto_calculo_id AndAlso x.moneda_id = pci.moneda_id) Then
                            pci.Delete(getConn, gettrn)
                        End If
                    Next

                End If
                If hayNuevos Then
                    ' Rows with id 0 are both newly created entries and existing ones whose id
                    ' ActualizarProductoCalculo reset, so each is inserted as a new row.
                    For Each pcf In fll.Producto.lstProductoCalculo.FindAll(Function(x) x.id = 0)
                        pcf.Insert(getConn, gettrn)
                    Next
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' Finds the product's catalog row for this supplier, type, calculation form, currency and
    ''' session company, creating it when missing, and sets its amount. An existing row gets id 0 so
    ''' ActualizarCatalogoProv reinserts it. tipoPC and formaCalculo are compared with upper-cased
    ''' stored values, so callers pass them upper-case.
    ''' </summary>
    Private Sub ActualizarProductoCalculo(ByRef p As producto, prov As proveedor, tipoPC As String, formaCalculo As String, moneda_id As Integer, valor As Decimal)
        Dim pc As producto_calculo

        'Busca el último valor del proveedor
        pc = p.lstProductoCalculo.Find(Function(x) x.proveedor_id = prov.id AndAlso x.Tipo_producto_calculo.tipo.ToUpper = tipoPC AndAlso
                                   x.Tipo_producto_calculo.formacalculo.ToUpper = formaCalculo AndAlso x.moneda_id = moneda_id AndAlso
                                   x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id)
        If pc Is Nothing Then
            pc = New producto_calculo
            pc.proveedor_id = prov.id
            pc.producto_id = p.id
            pc.empresa_id = ClsVariablesSesion.Instancia.Empresa.id
            pc.Tipo_producto_calculo = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo.ToUpper = tipoPC AndAlso x.formacalculo.ToUpper = formaCalculo)
            pc.tipo_producto_calculo_id = pc.Tipo_producto_calculo.id
            pc.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
            If pc.tipo_producto_calculo_id = 0 Then Throw New Exception("No está configurado el tipo de componentes de costo: " & tipoPC & ". Consulte con el Administrador del Sistema.")
            pc.moneda_id = moneda_id
            p.lstProductoCalculo.Add(pc) 'El precio unitario
        Else
            pc.id = 0
        End If

        pc.importe = valor
    End Sub
    ''' <summary>
    ''' Rebuilds the accounting of a saved invoice: collects the currencies of its payments, lines
    ''' and price rows, deletes the entries of its Proceso and posts again once per distinct
    ''' currency. An invoice that is not EsReal is posted with azul True.
    ''' </summary>
    Public Sub ReAsientoCompraContable(ByVal Fc As factura)
        Factura = Fc
        Dim lstMon As New List(Of moneda)
        Dim monedaBase As New moneda
        Dim ordenPagoAux As New orden_pago

        monedaBase.FillBymoneda(1, getConn)
        lstMon.Add(monedaBase)
        For Each pg In Factura.lst_Pago
            lstMon.Add(pg.Forma_pago.Moneda)
        Next
        For Each fl In Factura.lst_FacturaLinea
            For Each flp In fl.lst_Factura_Linea_Precio
                lstMon.Add(flp.Moneda)
            Next
            lstMon.Add(fl.Moneda)
        Next
        Dim azul = Not Factura.EsReal
        lst_Moneda = (From mo In lstMon Group mo By id = mo.id Into mm = Group Select mm.First).ToList
        For Each l In Factura.Proceso.lst_libro_diario
            l.Delete(getConn, gettrn)
        Next
        For Each m In lst_Moneda
            ClsCompraContable.CompraContableAzul(Me.Factura, m, lst_Moneda, modEntities.ClsVariablesSesion.Instancia, azul, Nothing, Nothing, False, False, 0)
        Next

    End Sub
    ''' <summary>
    ''' Rewrites the lines and accounting marks of a saved invoice. All stored lines and price rows
    ''' are deleted and the non-deleted in-memory ones reinserted as new rows; payment details and
    ''' taxes follow EstadoFila. The new entry set combines the entries of FacturaAux's Proceso,
    ''' negated copies of those on accounts used by FacturaAux lines, and the entries
    ''' CompraContableAzul returns per currency, all written together by AsientoContableTodo.
    ''' </summary>
    Public Sub PersistirFacturaMarcacionContable(Optional ByVal ExcluirIva As Boolean = False)
        Dim lstMon As New List(Of moneda)
        Dim monedaBase As New moneda
        OrdenPago = Nothing
        monedaBase.FillBymoneda(1, getConn)
        lstMon.Add(monedaBase)
        Dim Azul As Boolean = False
        Dim nuevoLD As List(Of libro_diario)

        With Factura
            Azul = .EsFicticia()
            .EstadoFila = "U"
            Dim log As New log("MODIFICACION CONTABLE FACTURA", "factura", descripcionLog)
            log.setAdicional("id", .id)
            log.Insert(getConn, gettrn)

            '------------------------------------------------------------------------------------------------------------------
            For Each fl In factura_linea.FillListByFactura(.id, getConn)
                ' Stored lines are read from the database, so lines already removed from the
                ' in-memory list are deleted too.
                For Each flp In fl.lst_Factura_Linea_Precio
                    flp.Delete(getConn, gettrn)
                Next
                fl.Delete(getConn, gettrn)
            Next

            '------------------------------------------------------------------------------------------------------------------
            For Each fl In .lst_FacturaLinea
                If fl.EstadoFila <> "D" Then
                    ' Resetting the id makes each kept line a new row after the deletion above.
                    fl.id = 0
                    fl.factura_id = .id
                    fl.Insert(getConn, gettrn)
                    For Each flp In fl.lst_Factura_Linea_Precio
                        If flp.EstadoFila <> "D" Then
                            flp.factura_linea_id = fl.id
                            flp.Insert(getConn, gettrn)
                            lstMon.Add(flp.Moneda)
                        End If
                    Next
                    lstMon.Add(fl.Moneda)
                End If
            Next

            '------------------------------------------------------------------------------------------------------------------
            For Each pg In .lst_PagoDetalle
                pg.factura_id = .id
                If pg.EstadoFila = "D" Then
                    pg.Delete(getConn, gettrn)
                Else
                    pg.InsertUpdate(getConn, gettrn)
                End If
            Next
            For Each fi In .lst_FacturaImpuesto
                fi.factura_id = .id
                If fi.EstadoFila = "D" Then
                    fi.Delete(getConn, gettrn)
                Else
                    fi.InsertUpdate(getConn, gettrn)
                End If
            Next

            .lst_FacturaLinea = Nothing
            .lst_FacturaImpuesto = Nothing
        End With

        '------------------------------------------------------------------------------------------------------------------
        lst_Moneda = (From mo In lstMon Group mo By id = mo.id Into mm = Group Select mm.First).ToList
        nuevoLD = New List(Of libro_diario)
        nuevoLD.AddRange(FacturaAux.Proceso.lst_libro_diario) ' Guardo los NC o ND a reversar
        For Each ld In FacturaAux.Proceso.lst_libro_diario
            ' An entry qualifies when its account is a FacturaAux line's service account or the
            ' rubro account of its product; a debe of 500 yields a copy with debe -500 and id 0,
            ' so the copy is inserted as a new entry.
            If FacturaAux.lst_FacturaLinea.Exists(Function(x) x.Servicio.cuenta_id = ld.cuenta_id OrElse (x.producto_id > 0 AndAlso x.Producto.Rubro.cuenta_id = ld.cuenta_id)) Then
                Dim libroMirror = ld.Clone
                libroMirror.debe *= -1
                libroMirror.haber *= -1
                libroMirror.id = 0
                nuevoLD.Add(libroMirror)
            End If

        Next
        '================================================================================================================
        For Each m In lst_Moneda
            ' The entries returned for each currency are gathered into nuevoLD next to the
            ' reversals.
            nuevoLD.AddRange(ClsCompraContable.CompraContableAzul(Me.Factura, m, lst_Moneda, modEntities.ClsVariablesSesion.Instancia, Azul, Nothing, Nothing, ExcluirIva, True, 0))
        Next
        ' All collected entries are written in a single call.
        libro_diario.AsientoContableTodo(nuevoLD, True, True, getConn, gettrn)
    End Sub

    ''' <summary>
    ''' Reads the proceso's entries from the database and, for each, deletes its libro IVA line
    ''' first when it has one, then the entry itself.
    ''' </summary>
    Private Sub EliminarLibroDiario(ByVal proceso_id As Integer)
        Dim lst = libro_diario.FillListByProceso(proceso_id, getConn)
        For Each ld In lst
            If ld.Libro_Iva_Linea.libro_iva_id > 0 Then
                ld.Libro_Iva_Linea.Delete(getConn, gettrn)
            End If
            ld.Delete(getConn, gettrn)
        Next
    End Sub

    ''' <summary>
    ''' An empty Comprobante returns every COMPRA invoice of the supplier's entity; otherwise only
    ''' those whose number contains it, compared case-sensitively.
    ''' </summary>
    Public Function FillByFcCompra(ByVal Comprobante As String) As List(Of factura)
        If Comprobante.Length = 0 Then
            Return modEntities.factura.FillListByTipoEntidad(getConn, Proveedor.entidad_id, "COMPRA", True)
        Else
            Return (From c In modEntities.factura.FillListByTipoEntidad(getConn, Proveedor.entidad_id, "COMPRA", True)
                    Where c.nro_factura.Contains(Comprobante)).ToList
        End If
    End Function
    ''' <summary>
    ''' Returns False when another invoice found for this number and entity, with a different id,
    ''' matches number, tipo, tipo_factura and conciliado all at once. The same number stays valid
    ''' when, for example, one copy is conciliated and the other not.
    ''' </summary>
    Public Function NroFacturaValido() As Boolean
        Dim lstFact = modEntities.factura.FillListByParameters(getConn, Factura.nro_factura, Date.MinValue, Date.MinValue, Factura.entidad_id, True, "", 0, "AMBOS", True, 0, 0, Nothing, 0, 0, False, 0, 0, Nothing, 0, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        If lstFact.Any Then
            For Each fac In lstFact.FindAll(Function(x) x.id <> Factura.id)
                If fac.nro_factura = Factura.nro_factura _
               And fac.tipo = Factura.tipo _
               And fac.tipo_factura = Factura.tipo_factura _
               And fac.conciliado = Factura.conciliado Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' For lines with no price or no currency, moves the first price row of the invoice's
    ''' conciliado state into precio and moneda. The unit price is rounded to 4 decimals; if the
    ''' remainder rounds to a cent or more, the line drops one unit and a cloned one-unit line
    ''' carries the remainder. 1 over 300 units gives 0.0033 and a remainder of 0.01, so 299 units
    ''' at 0.0033 plus 1 unit at 0.0133.
    ''' </summary>
    Public Sub AdecuarPreciosDeLineas()
        Dim lstAgregar As New List(Of factura_linea)

        For Each fl In Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            If fl.precio = 0 Or fl.moneda_id = 0 Then
                Dim Flp = fl.lst_Factura_Linea_Precio.Find(Function(x) x.conciliado = Factura.conciliado And x.EstadoFila <> "D")
                If Flp IsNot Nothing Then 'Hay un importe
                    Dim new_precio = Math.Round(Flp.importe / fl.cantidad, 4, MidpointRounding.AwayFromZero)
                    Dim new_dif = Math.Round(Flp.importe - (new_precio * fl.cantidad), 4, MidpointRounding.AwayFromZero)
                    If Math.Round(new_dif, 2, MidpointRounding.AwayFromZero) <> 0 Then fl.cantidad -= 1
                    fl.moneda_id = Flp.moneda_id
                    fl.Moneda = Flp.Moneda
                    fl.precio = new_precio
                    If Math.Round(new_dif, 2, MidpointRounding.AwayFromZero) <> 0 Then
                        Dim fl_new = fl.Clone
                        fl_new.id = 0
                        fl_new.cantidad = 1
                        With fl_new
                            .precio += new_dif
                        End With
                        lstAgregar.Add(fl_new)
                    End If

                    fl.lst_Factura_Linea_Precio.Remove(Flp)
                End If
            End If
        Next
        ' Split lines are added after the loop so the list is not changed while it is iterated.
        Factura.lst_FacturaLinea.AddRange(lstAgregar)
    End Sub

    ''' <summary>
    ''' Turns the loaded invoice in memory into an unsaved counterpart with the opposite conciliado
    ''' state that points back at the original through factura_id. It refuses, with a message, a
    ''' conciliated invoice that is not ficticia, one already derived from another, and one with a
    ''' non-annulled derived invoice of the same tipo_factura. Extras and taxes are dropped, IVA and
    ''' suntuario reset to 0, and line, price and order-link ids zeroed so a later persist inserts
    ''' them.
    ''' </summary>
    Public Function DuplicarFacturaColor() As Boolean
        Dim lst As String

        With Factura
            Dim azul = .EsFicticia()

            If .conciliado And Not azul Then
                MessageBox.Show("No se puede crear otra factura a partir de la seleccionada.", "Atención")
                Return False
            End If
            If .factura_id <> 0 Then 'Es una factura creada a partir de otra factura.
                MessageBox.Show("La factura ya fue creada a partir de otra factura.", "Atención")
                Return False
            End If

            If .lst_Factura.Exists(Function(x) Not x.anulado AndAlso x.tipo_factura = .tipo_factura) Then
                lst = ""
                ' The message lists every derived invoice, annulled ones included.
                For Each f In .lst_Factura
                    lst &= IIf(lst.Length > 0, ", ", "") & f.v_PrefijoTipoNro
                Next
                MessageBox.Show("Ya se crearon facturas a partir de la seleccionada: " & lst.Trim & ".", "Atención")
                Return False
            End If

            .conciliado = Not .conciliado
            azul = Not azul
            .lst_FacturaExtra.Clear()
            .lst_FacturaImpuesto.Clear()
            For Each fl In .lst_FacturaLinea
                For Each flp In fl.lst_Factura_Linea_Precio
                    flp.factura_linea_id = 0
                    flp.id = 0
                    flp.conciliado = .conciliado
                    flp.Factura_linea = fl
                Next
                For Each flo In fl.lst_Factura_Linea_Orden
                    flo.factura_linea_id = 0
                    flo.id = 0
                Next
                fl.id = 0
                fl.Factura = Factura
                fl.iva = 0
                fl.suntuario = 0
            Next

            .EstadoFila = "N"
            ' factura_id is set before id is cleared because it copies the original's id.
            .factura_id = .id
            .proceso_id = 0
            .Proceso = Nothing
            .id = 0
        End With
        Return True
    End Function

    ''' <summary>
    ''' Delegates to a new ClsPagosProveedores instance.
    ''' </summary>
    Public Function FormasdePagoProv() As List(Of forma_pago)
        Dim pp = New ClsPagosProveedores
        Return pp.FormasdePagoProv
    End Function

    ''' <summary>
    ''' Adds one line per mesa entrada line with a registered quantity above 0; others are skipped
    ''' entirely. Each currency amount is copied whole, without prorating, and type A invoices get
    ''' the first enumerated IVA credit rate.
    ''' </summary>
    Public Sub FacturaFromMesaEntrada()
        For Each mel In lstMesaEntradaLinea
            FacturaLinea = Nothing

            With FacturaLinea
                .EstadoFila = "N"
                .Factura = Factura
                If Factura.tipo = "A" Then
                    .iva = modEntities.ClsEnumerados.Instancia.lst_iva_credito.First
                End If
                If mel.producto_id > 0 Then
                    .descripcion = mel.Producto.descripcion
                    .producto_id = mel.producto_id
                    .cod_bar = mel.Producto.cod_bar
                    .vCodProvAdic = mel.Producto.vCodBarProv(mel.Proveedor)
                Else
                    .descripcion = mel.mercaderia
                End If
                Dim importe As Decimal = 0
                If mel.cantidad_registrada > 0 Then
                    .cantidad = mel.cantidad_registrada
                    'Por cada moneda cargada crea un precio de linea de factura
                    For Each ml In mel.lst_MesaEntradaMoneda
                        ' Resetting the property gives a fresh price object per currency; a clone
                        ' is added to the line, so the property ends holding only the last one.
                        FacturaLineaPrecio = Nothing
                        With FacturaLineaPrecio
                            .importe = ml.importe
                            .moneda_id = ml.moneda_id
                            .conciliado = Factura.conciliado
                            .EstadoFila = "N"
                            .Factura_linea = FacturaLinea
                        End With
                        .lst_Factura_Linea_Precio.Add(FacturaLineaPrecio.Clone)

                    Next
                    Factura.lst_FacturaLinea.Add(FacturaLinea)

                End If
            End With
        Next
    End Sub
    Public Sub getMesaEntradaRelacionada(ByVal facId As Integer)
        ' Replaces lstMesaEntradaLinea with the mesa entrada lines of every tracking row tied to
        ' facId.
        lstMesaEntradaLinea = (From mes In mesa_entrada_seguimiento.FillListByFactura(facId, ClsVariablesSesion.Instancia.getConn)
                               Select mes.Mesa_entrada_linea).ToList
    End Sub
    ''' <summary>
    ''' Refills the shared table from the non-deleted invoice lines and returns that same instance.
    ''' Fixed columns are created only on the first call and rows are cleared on each; importe
    ''' columns are hidden first and ColumnasMonedas shows again only those the lines use.
    ''' </summary>
    Public Function FacturaLineasSource(ByRef grilla As DataGridView, Optional ByVal ocultarColImporte As Boolean = True) As DataTable
        If table.Columns.Count = 0 Then
            CrearColumnasFijas()
        End If
        If table.Rows IsNot Nothing AndAlso table.Rows.Count > 0 Then table.Rows.Clear()
        If ocultarColImporte Then OcultarColumnasImporte(grilla)

        For Each f As factura_linea In Me.Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            Dim r = table.NewRow
            r("id") = f.id
            r("factura_linea") = f
            r("cantidad") = f.cantidad
            r("cod_bar") = f.cod_bar
            r("vCodProvAdic") = f.vCodProvAdic
            r("descripcion") = f.descripcion
            r("iva") = f.iva
            r("suntuario") = f.suntuario
            r("suntuarioP") = f.suntuario
            r("v_RemitosNros") = f.v_RemitosNros
            ' A 1900-01-01 vencimiento is shown as an empty cell.
            r("vencimiento") = IIf(f.vencimiento = CDate("1900-01-01 00:00:00"), "", f.vencimiento.ToShortDateString)
            r("vServicio") = f.vServicio
            r("vGastoTipo") = f.Gasto_tipo.descripcion
            r("vEntidad") = f.vEntidad
            r("vSucursal") = f.Sucursal.nombre
            r("vNroFactura") = f.v_FacturaNro
            r("factura_id") = f.factura_id
            ColumnasMonedas(grilla, r, f)
            table.Rows.Add(r)
        Next
        Return table
    End Function


    Private Sub CrearColumnasFijas()
        table.Columns.Add("id", GetType(Integer))
        table.Columns.Add("factura_linea", GetType(factura_linea))
        table.Columns.Add("cantidad", GetType(Integer))
        table.Columns.Add("cod_bar", GetType(String))
        table.Columns.Add("vCodProvAdic", GetType(String))
        table.Columns.Add("descripcion", GetType(String))
        table.Columns.Add("iva", GetType(Decimal))
        table.Columns.Add("suntuarioP", GetType(Decimal))
        table.Columns.Add("suntuario", GetType(Boolean))
        table.Columns.Add("v_RemitosNros", GetType(String))
        table.Columns.Add("vencimiento", GetType(String))
        table.Columns.Add("vServicio", GetType(String))
        table.Columns.Add("vGastoTipo", GetType(String))
        table.Columns.Add("vEntidad", GetType(String))
        table.Columns.Add("vSucursal", GetType(String))
        table.Columns.Add("vNroFactura", GetType(String))
        table.Columns.Add("factura_id", GetType(Integer))
    End Sub
    ''' <summary>
    ''' Appends the totals row to the table and styles the grid's last row, so the grid must already
    ''' be bound to table and showing that row. ActualizarTotalesGrilla and ActualizarSource both
    ''' take the last row as the totals row, so it has to stay last.
    ''' </summary>
    Public Sub AgragarFilaTotales(ByRef grilla As DataGridView)
        Dim row As DataRow
        row = table.NewRow
        row("id") = 0
        row("descripcion") = "---- TOTALES ----"
        row("factura_linea") = New factura_linea
        table.Rows.Add(row)

        ' This style is replaced by the one ActualizarTotalesGrilla applies right after.
        With grilla.Rows(grilla.RowCount - 1).DefaultCellStyle
            .Font = New Font("Verdana", 8, FontStyle.Bold)
            .BackColor = Color.DarkSlateGray
            .ForeColor = Color.White
        End With
        ActualizarTotalesGrilla(grilla)

    End Sub
    Public Sub OcultarColumnasImporte(ByRef grilla As DataGridView)
        For Each col As DataGridViewColumn In grilla.Columns
            If col.Name.Contains("colImporte_") Then
                col.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' A line with a precio is first turned into a price row at position 0 worth precio times
    ''' cantidad less the converted bonificacion, and precio is zeroed so later calls do not add it
    ''' again: 50 by 4 less 20 gives 180. Each non-deleted price row then gets a key from its
    ''' currency name in lower case without spaces, plus _PRU when not conciliated, which names both
    ''' a table column and a grid column.
    ''' </summary>
    Public Sub ColumnasMonedas(ByRef grilla As DataGridView, ByRef r As DataRow, ByVal fl As factura_linea)
        If fl.precio <> 0 Then
            Dim flp As New factura_linea_precio
            flp.importe = (fl.precio * fl.cantidad) - fl.Moneda.Cotizar(fl.bonificacion)
            flp.Moneda = fl.Moneda
            flp.moneda_id = fl.moneda_id
            flp.conciliado = Factura.conciliado
            flp.Factura_linea = fl
            fl.lst_Factura_Linea_Precio.Insert(0, flp)
            fl.precio = 0
        End If

        For Each fp In fl.lst_Factura_Linea_Precio.FindAll(Function(x) x.EstadoFila <> "D")
            fp.Factura_linea = fl

            Dim n = fp.Moneda.nombre.ToLower.Replace(" ", "") & IIf(fp.conciliado, "", "_PRU")
            ' For a currency named Dolar Billete on an unconciliated row the key is
            ' dolarbillete_PRU, giving table column v_importe_dolarbillete_PRU and grid column
            ' colImporte_dolarbillete_PRU; the table column and the lst_Moneda entry are added
            ' only the first time.
            If table.Columns.IndexOf("v_importe_" & n) < 0 Then
                lst_Moneda.Add(fp.Moneda)
                table.Columns.Add("v_importe_" & n, GetType(Decimal))
            End If
            Dim newCol = New DataGridViewColumn
            With newCol
                .DataPropertyName = "v_importe_" & n
                .HeaderText = IIf(fp.conciliado, fp.Moneda.nombre, "(" & fp.Moneda.nombre & ")")
                .Name = "colImporte_" & n
                .Tag = fp.Moneda
                .CellTemplate = grilla.Columns(0).CellTemplate
                .DefaultCellStyle.Format = "{N2}"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle = grilla.DefaultCellStyle.Clone
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With

            ' A new grid column goes just before colFacLinRemito when that column exists,
            ' otherwise at the end; an existing one is only made visible again.
            If grilla.Columns(newCol.Name) Is Nothing Then
                Dim colRemitos = grilla.Columns.Item("colFacLinRemito")
                If colRemitos IsNot Nothing Then
                    grilla.Columns.Insert(colRemitos.Index, newCol)
                Else
                    grilla.Columns.Add(newCol)
                End If
            Else
                grilla.Columns(newCol.Name).Visible = True
            End If
            ' The cell shows the amount without IVA, rounded to 2 decimals.
            r("v_importe_" & n) = Math.Round(fp.vImporteSinIva, 2)
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the totals row, taken as the table row at the grid's last row index. Each
    ''' v_importe_ column sums the numeric cells of its grid column over all rows but the last; the
    ''' cantidad total comes from the invoice's non-deleted lines rather than from the grid.
    ''' </summary>
    Private Sub ActualizarTotalesGrilla(ByRef grilla As DataGridView)
        Dim row As DataRow = table.Rows(grilla.RowCount - 1)
        If row IsNot Nothing Then
            For Each col As DataColumn In table.Columns
                If col.ColumnName.ToLower.Contains("v_importe_") Then
                    ' Dropping the v_ prefix maps v_importe_x to colimporte_x, the grid column
                    ' created as colImporte_x.
                    Dim c As String = "col" & col.ColumnName.Substring(2)
                    row(col) = 0
                    For Each dr As DataGridViewRow In grilla.Rows
                        If dr.Index < grilla.Rows.Count - 1 And IsNumeric(dr.Cells(c).Value) Then
                            row(col) += dr.Cells(c).Value
                        End If
                    Next
                    row(col) = Math.Round(row(col), 2)
                ElseIf col.ColumnName.ToLower.Contains("cantidad") Then
                    row(col) = Me.Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(x) x.cantidad)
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
    ''' Makes sure the price row's currency has a table and grid column, shows it, and formats every
    ''' importe column as C2. With i set, row i has all importe cells cleared and refilled from the
    ''' line's non-deleted price rows, zero becoming DBNull; with the default -1 a new row for the
    ''' line is inserted just before the totals row. Totals are recomputed either way.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, ByVal factLinPrecio As factura_linea_precio,
                                     Optional ByVal i As Integer = -1) As DataTable

        Dim n = factLinPrecio.Moneda.nombre.ToLower.Replace(" ", "") & IIf(factLinPrecio.conciliado, "", "_PRU")
        If table.Columns.IndexOf("v_importe_" & n) < 0 Then
            lst_Moneda.Add(factLinPrecio.Moneda)
            table.Columns.Add("v_importe_" & n, GetType(Decimal))
            Dim newCol = New DataGridViewColumn
            With newCol
                .DataPropertyName = "v_importe_" & n
                .Name = "colImporte_" & n
                .Tag = factLinPrecio.Moneda
                .HeaderText = IIf(factLinPrecio.conciliado, factLinPrecio.Moneda.nombre, "(" & factLinPrecio.Moneda.nombre & ")")
                .CellTemplate = grilla.Columns(1).CellTemplate
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle = grilla.DefaultCellStyle.Clone
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            grilla.Columns.Add(newCol)
        End If
        For Each col As DataGridViewColumn In grilla.Columns
            If col.Name = "colImporte_" & n Then
                col.Visible = True
                Exit For
            End If
        Next
        For Each col As DataGridViewColumn In grilla.Columns
            If col.Name.Contains("colImporte_") Then
                col.DefaultCellStyle.Format = "C2"
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End If
        Next
        If i > -1 Then
            '--------- es un cambio en una fila exitente ------------------
            Dim dr As DataRow = table.Rows(i)
            If dr IsNot Nothing Then
                For Each col As DataColumn In table.Columns
                    If col.ColumnName.ToLower.Contains("v_importe_") Then
                        dr(col) = DBNull.Value
                    End If
                Next

                For Each lfp In factLinPrecio.Factura_linea.lst_Factura_Linea_Precio.FindAll(Function(x) x.EstadoFila <> "D")
                    Dim m As String = lfp.Moneda.nombre.ToLower.Replace(" ", "") & IIf(lfp.conciliado, "", "_PRU")
                    dr("v_importe_" & m) = IIf(lfp.vImporteSinIva <> 0, Math.Round(lfp.vImporteSinIva, 2), DBNull.Value)
                Next
            End If
        Else
            '------- es un grabar una fila nueva en el mismo Source -------------
            With factLinPrecio.Factura_linea
                Dim row = table.NewRow
                row("cantidad") = .cantidad
                row("cod_bar") = .cod_bar
                row("vCodProvAdic") = .vCodProvAdic
                row("descripcion") = .descripcion
                row("iva") = .iva
                row("suntuario") = .suntuario
                row("vencimiento") = IIf(.vencimiento = CDate("1900-01-01 00:00:00"), "", .vencimiento.ToShortDateString)
                row("vServicio") = .vServicio
                row("vGastoTipo") = .Gasto_tipo.descripcion
                row("vEntidad") = .vEntidad
                row("vSucursal") = .Sucursal.nombre
                row("factura_linea") = factLinPrecio.Factura_linea

                row("v_importe_" & n) = Math.Round(factLinPrecio.vImporteSinIva, 2)
                ' Inserting at the grid's last index keeps the totals row last.
                table.Rows.InsertAt(row, grilla.RowCount - 1)

            End With
        End If

        ActualizarTotalesGrilla(grilla)
        Return table
    End Function

    ''' <summary>
    ''' Finds the table row holding this exact factura_linea object and copies the line's fields
    ''' into it. The iva comparison happens before row("iva") is overwritten: when the rate changed,
    ''' the importe cells are recomputed through the price overload. A line with no row, or Nothing,
    ''' only refreshes the totals.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, ByVal fl As factura_linea) As DataTable
        If fl IsNot Nothing Then
            Dim rows As IEnumerable(Of DataRow) = From f As DataRow In table.Rows Where f("factura_linea") Is fl
            If rows.Count > 0 Then
                Dim row = rows.First()
                With fl
                    If .iva <> row("iva") Then
                        For Each flp In .lst_Factura_Linea_Precio.FindAll(Function(x) x.EstadoFila <> "D").ToList
                            ActualizarSource(grilla, flp, table.Rows.IndexOf(row))
                        Next
                    End If
                    row("cantidad") = .cantidad
                    row("cod_bar") = .cod_bar
                    row("descripcion") = .descripcion
                    row("iva") = .iva
                    row("suntuario") = .suntuario
                    row("vencimiento") = IIf(.vencimiento = CDate("1900-01-01 00:00:00"), "", .vencimiento.ToShortDateString)
                    row("vServicio") = .vServicio
                    row("vGastoTipo") = .Gasto_tipo.descripcion
                    row("vEntidad") = .vEntidad
                    row("vSucursal") = .Sucursal.nombre
                    row("factura_linea") = fl
                End With
            End If
        End If
        ActualizarTotalesGrilla(grilla)

        Return table
    End Function

    ''' <summary>
    ''' Lists the currencies of the enumerated materials ordered by Moneda.v_Base_o_Moneda.orden,
    ''' removing those already used by FacturaLinea's price rows except the currency of
    ''' FacturaLineaPrecio, so the row being edited keeps its own. A currency shared by several
    ''' materials appears once per material.
    ''' </summary>
    Public Function getMonedasPrecios() As List(Of moneda)
        Dim lstMon As New List(Of moneda)
        lstMon.AddRange(From m In modEntities.ClsEnumerados.Instancia.lstMaterial Order By m.Moneda.v_Base_o_Moneda.orden Select m.Moneda)
        For Each fp In FacturaLinea.lst_Factura_Linea_Precio
            If fp.moneda_id = FacturaLineaPrecio.moneda_id Then Continue For

            If FacturaLinea.lst_Factura_Linea_Precio.Exists(Function(x) x.moneda_id = fp.moneda_id) Then
                lstMon.RemoveAll(Function(x) x.id = fp.moneda_id)
            End If
        Next
        Return lstMon
    End Function
    ''' <summary>
    ''' Moves the line's period. The line is reread from the database, a log row is inserted, and
    ''' the entry on the expense type's account with the same vencimiento as the line gets the new
    ''' date, as does the line. Without such an entry it throws, after the log row was already
    ''' inserted under gettrn.
    ''' </summary>
    Public Sub ActualizarPeriodoFacLin(ByVal Fl As factura_linea, ByVal PeriodoNuevo As Date)
        'Primero voy a actualizar el libro diario si existiera con el renglon de la nueva facturalinea
        Fl.FillByfactura_linea(Fl.id, getConn)

        Dim ld As libro_diario

        Dim log As New log("MODIFICACION FACTURA COMPRA", "factura_linea", Fl.id, $"Factura {Fl.Factura.v_PrefijoTipoNro} Modificación periodo: {Fl.vencimiento} = {PeriodoNuevo}")
        log.Insert(getConn, gettrn)

        ld = Fl.Factura.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = Fl.Gasto_tipo.cuenta_id And x.vencimiento = Fl.vencimiento)
        If ld IsNot Nothing Then
            ld.vencimiento = PeriodoNuevo
            ld.Update(getConn, gettrn)
            Fl.vencimiento = PeriodoNuevo
            Fl.Update(getConn, gettrn)
        Else
            Throw New Exception("No se encontro la registracion contable para la cuenta " & Fl.Gasto_tipo.Cuenta_Descripcion & " por un importe de " & Fl.precio)
        End If


    End Sub
    ''' <summary>
    ''' Changes the expense type of a posted line by moving its entry to the new account. The entry
    ''' must sit on the old account with a net debe minus haber equal to the line amount without
    ''' IVA: 2 units at 60.5 with IVA 21 gives 100, matching an entry with debe 100 and haber 0.
    ''' </summary>
    Public Sub ActualizarGastoTipoFacLin(ByVal Fl As factura_linea, ByVal NewGastoTipo As gasto_tipo)
        'Primero voy a actualizar el libro diario si existiera con el renglon de la nueva facturalinea
        Fl.FillByfactura_linea(Fl.id, getConn)

        Dim ld As libro_diario

        Dim log As New log("MODIFICACION FACTURA COMPRA", "factura_linea", Fl.id, "Factura " & Fl.Factura.v_PrefijoTipoNro & " Modificación de línea: " & IIf(Fl.gasto_tipo_id > 0, Fl.Gasto_tipo.descripcion, Fl.descripcion) & " por " & NewGastoTipo.descripcion & ".")
        log.Insert(getConn, gettrn)

        ld = Fl.Factura.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = Fl.Gasto_tipo.cuenta_id And Math.Round(x.debe - x.haber, 2) = Math.Round((Fl.cantidad * Fl.precio) / (1 + Fl.iva / 100), 2))
        If ld IsNot Nothing Then
            ld.cuenta_id = NewGastoTipo.cuenta_id
            ld.Update(getConn, gettrn)
            Fl.Gasto_tipo = NewGastoTipo
            Fl.gasto_tipo_id = NewGastoTipo.id
            Fl.Update(getConn, gettrn)
        Else
            Throw New Exception("No se encontro la registracion contable para la cuenta " & Fl.Gasto_tipo.Cuenta_Descripcion & " por un importe de " & Fl.precio)
        End If

    End Sub
    ''' <summary>
    ''' Same matching as ActualizarGastoTipoFacLin, but the entry is found by the line's entidad_id,
    ''' and both entry and line move to the cost center's entity.
    ''' </summary>
    Public Sub ActualizarCentroCostoFacLin(ByVal Fl As factura_linea, ByVal NewCentroCosto As centro_costo)
        'Primero voy a actualizar el libro diario si existiera con el renglon de la nueva facturalinea
        Fl.FillByfactura_linea(Fl.id, getConn)

        Dim ld As libro_diario

        Dim log As New log("MODIFICACION FACTURA COMPRA", "factura_linea", Fl.id, "Factura " & Fl.Factura.v_PrefijoTipoNro & " Modificación de línea: " & Fl.descripcion & " Centro de Costo: " & IIf(Fl.entidad_id > 0, Fl.Entidad.nombre, "-") & " por " & NewCentroCosto.descripcion & ".")
        log.Insert(getConn, gettrn)

        ld = Fl.Factura.Proceso.lst_libro_diario.Find(Function(x) x.entidad_id = Fl.entidad_id And Math.Round(x.debe - x.haber, 2) = Math.Round((Fl.cantidad * Fl.precio) / (1 + Fl.iva / 100), 2))
        If ld IsNot Nothing Then
            ld.entidad_id = NewCentroCosto.entidad_id
            ld.Update(getConn, gettrn)
            Fl.Entidad = NewCentroCosto.Entidad
            Fl.entidad_id = NewCentroCosto.entidad_id
            Fl.Update(getConn, gettrn)
        Else
            Throw New Exception("No se encontro la registracion contable para la cuenta " & Fl.Gasto_tipo.Cuenta_Descripcion & " por un importe de " & Fl.precio)
        End If

    End Sub
    ''' <summary>
    ''' Redates the invoice. Entries dated on the old invoice date move to the new one, except those
    ''' on accounts whose madre_id is the MADRE CTACTE PROVEEDORES parameter; entries with other
    ''' dates are left as they are. The log text is built before fecha changes, so it holds both
    ''' dates.
    ''' </summary>
    Public Sub ModificarFechaFcCompra(ByVal FechaNueva As Date)
        Dim Facap As Integer = parametro.GetValor("MADRE CTACTE PROVEEDORES", 21100000, "Cuenta Madre de las cuentas corrientes de los proveedores")
        Dim lstPC As New List(Of Integer)

        '---------------------------------------
        lstPC = (From c In modEntities.ClsEnumerados.Instancia.Cuentas
                 Where c.madre_id = Facap
                 Select c.id).ToList
        '---------------------------------------

        For Each ld In (From l In Factura.Proceso.lst_libro_diario
                        Where l.vencimiento = Factura.fecha And Not lstPC.Contains(l.cuenta_id)).ToList

            ld.vencimiento = FechaNueva
            ld.Update(getConn, gettrn)

        Next

        Dim log As New log("MODIFICACION FACTURA COMPRA", "factura", Factura.id, "Factura " & Factura.v_PrefijoTipoNro & " Fecha " & Factura.fecha.ToShortDateString & " por " & FechaNueva.ToShortDateString & ".")
        log.Insert(getConn, gettrn)

        Factura.fecha = FechaNueva
        Factura.Update(getConn, gettrn)

    End Sub
    ''' <summary>
    ''' Renumbers the invoice. The stored invoice supplies the old number; entries whose comprobante
    ''' matches it with Like get the new one, as do the stored proceso and the invoice. Like treats
    ''' characters such as *, ?, # and [ in the old number as patterns.
    ''' </summary>
    Public Sub ModificarNroFcCompra(ByVal nroNuevo As String)
        ' Voy a modificar el libro diario y la factura, el nuevo comprobante.
        With Factura
            Dim FacViejo As New factura
            FacViejo.FillByfactura(Factura.id, ClsVariablesSesion.Instancia.getConn)
            Dim log As log

            For Each ld In (From l In Factura.Proceso.lst_libro_diario
                            Where l.comprobante Like FacViejo.nro_factura).ToList
                ld.comprobante = nroNuevo
                ld.Update(getConn, gettrn)

            Next

            FacViejo.Proceso.comprobante = nroNuevo
            FacViejo.Proceso.Update(getConn, gettrn)
            Factura.nro_factura = nroNuevo
            ' The old prefixed number comes from FacViejo while .nro_factura already holds the new
            ' one.
            log = New log("MODIFICACION FACTURA COMPRA", "factura", .id, "Factura " & FacViejo.v_PrefijoTipoNro & " por " & .nro_factura & ".")

            log.Insert(getConn, gettrn)

            Factura.Update(getConn, gettrn)
        End With
    End Sub
    ''' <summary>
    ''' Moves a tax of a posted invoice to another tax. The entry is the first on the old tax
    ''' account whose debe or haber equals the tax amount exactly; the log text is built before the
    ''' change so it shows the old tax, and it is inserted only after both updates.
    ''' </summary>
    Public Sub ModificarImpuestoFcCompra(ByVal FcImp As factura_impuesto, ByVal NuevoImpuesto As impuesto)
        With FcImp

            Dim ld = .Factura.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = .Impuesto.cuenta_id And (x.debe = .importe Or x.haber = .importe))

            If ld IsNot Nothing Then
                Dim log = New log("MODIFICACION FACTURA COMPRA", "factura_impuesto", .id, "Factura " & .Factura.v_PrefijoTipoNro & " Modificación de impuesto: " & .v_ImpuestoImporte & " por " & NuevoImpuesto.nombre & ".")
                ld.cuenta_id = NuevoImpuesto.cuenta_id
                ld.Update(getConn, gettrn)
                .Impuesto = NuevoImpuesto
                .impuesto_id = NuevoImpuesto.id
                .Update(getConn, gettrn)
                log.Insert(getConn, gettrn)

            Else
                Throw New Exception("No se encontro la registracion contable para la cuenta " & .Impuesto.Cuenta.descripcion & " por un importe de " & .importe)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Moves a posted line to another branch. The account is the expense type's, else the
    ''' service's, else a new cuenta; the entry must carry that account and the line's v_Subtotal on
    ''' debe or haber. The log is written only after both updates, and without a matching entry it
    ''' throws before logging.
    ''' </summary>
    Public Sub ModificarSucursalFcCompra(ByVal fl As factura_linea, ByVal nuevaSuc As sucursal)
        Dim cta As cuenta

        With fl
            If .gasto_tipo_id > 0 Then
                cta = .Gasto_tipo.Cuenta
            ElseIf .servicio_id > 0 Then
                cta = .Servicio.Cuenta
            Else
                cta = New cuenta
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
            Dim log = New log("MODIFICACION FACTURA COMPRA", "factura_linea", .id, "Factura " & .Factura.v_PrefijoTipoNro & " Modificación de Sucursal: " & ld.Sucursal.nombre & " por " & nuevaSuc.nombre & ".")
            log.Insert(getConn, gettrn)
        End With
    End Sub
#End Region
End Class
