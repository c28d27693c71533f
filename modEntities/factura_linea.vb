''' <summary>
''' A line of an invoice. precio (unit) and bonificacion (amount of the line) are VAT-inclusive
''' and in the line's currency; iva and suntuario are percentages. A line may also carry prices
''' in other currencies (lst_Factura_Linea_Precio).
''' </summary>
Public Class factura_linea
    Inherits EntidadBase

    ''' <summary>Pattern (for Like) of the adicionales names that hold the utility percentage.</summary>
    Public Const vNombreAdicUtilidad As String = "utilidad*"
    ''' <summary>Pattern (for Like) of the adicionales names that hold a fixed new sale price.</summary>
    Public Const vNombreAdicPrecioFijoNuevo As String = "precio_fijo*"

    Public Property id As Integer
    Public Property factura_id As Integer
    Public Property cantidad As Decimal
    Public Property cod_bar As String = ""
    Public Property descripcion As String = ""
    Public Property nro_remito As String = ""
    Public Property precio As Decimal
    Public Property bonificacion As Decimal
    Private _iva As Decimal
    Public Property iva As Decimal
        Get
            Return _iva
        End Get
        Set(value As Decimal)
            If value <> _iva Then v_ivaAnt = _iva
            _iva = value
        End Set
    End Property
    Public Property suntuario As Decimal
    Public Property vencimiento As Date = CDate("1900-01-01 00:00:00")
    Public Property producto_id As Integer
    Public Property producto_stk_id As Integer
    Public Property servicio_id As Integer
    Public Property gasto_tipo_id As Integer
    Public Property orden_id As Integer
    Public Property trabajo_precio_id As Integer
    Public Property moneda_id As Integer = 1 ' a new line is in the local currency (1) until told otherwise
    Public Property entidad_id As Integer
    Public Property sucursal_id As Integer
    Public Property adicionales As String = ""

    Public Function FillByfactura_linea(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

#Region "Valores de trabajo (no se guardan)"

    ''' <summary>The rate the line had before its last change.</summary>
    <NoColumna> Public Property v_ivaAnt As Decimal
    ''' <summary>VAT rate to set on the product when prices are updated.</summary>
    <NoColumna> Public Property v_ivaAct As Decimal
    <NoColumna> Public Property vCostoBrutoAct As Decimal
    <NoColumna> Public Property vCostoBrutoSinBonifAct As Decimal
    <NoColumna> Public Property vPrecioVtaAct As Decimal
    <NoColumna> Public Property vFletePorcAct As Decimal
    <NoColumna> Public Property vFleteImpAct As Decimal
    <NoColumna> Public Property vFleteImpMonedaId As Integer
    ''' <summary>"%" or "$" (or PORCENTAJE/IMPORTE when imported): how the discount was typed.</summary>
    <NoColumna> Public Property vTipoBonif As String = ""
    <NoColumna> Public Property vValorBonif As Decimal
    Public Property npImpIva As impuesto
    Public Property vListaPrecioActualizar As List(Of lista_precio)
    Private _vListaTipoProdCalculoActualizar As List(Of tipo_producto_calculo)
    Public Property vListaTipoProdCalculoActualizar As List(Of tipo_producto_calculo)
        Get
            If _vListaTipoProdCalculoActualizar Is Nothing Then _vListaTipoProdCalculoActualizar = New List(Of tipo_producto_calculo)
            Return _vListaTipoProdCalculoActualizar
        End Get
        Set(value As List(Of tipo_producto_calculo))
            _vListaTipoProdCalculoActualizar = value
        End Set
    End Property
    Public Property v_Remito As remito

    ' What DlgProductosDetalle shows and sets for the cost update: the product's values now in the
    ' list Producto.listaPrecioId (Ant), the new ones (Act) and the row's choices.
    Public ReadOnly Property grupo_id As Integer
        Get
            Return Producto.vGrupoComponenteCosto.id
        End Get
    End Property
    Public ReadOnly Property vGrupo As String
        Get
            Return Producto.vLstGrupo
        End Get
    End Property
    Public ReadOnly Property vCostoBrutoAnt As Decimal
        Get
            Return Producto.vCostoBruto()
        End Get
    End Property
    Public ReadOnly Property v_ivaAntString As String
        Get
            Return Producto.vIva.ToString("0.##")
        End Get
    End Property
    Public ReadOnly Property v_utilidadAnt As Decimal
        Get
            Return Producto.ObtenerUtilidad(Producto.lstProductoCalculo, True, Nothing, Producto.listaPrecioId)
        End Get
    End Property
    Public ReadOnly Property vFletePorcAnt As Decimal
        Get
            Return Producto.ObtenerFletePorcentaje(Producto.lstProductoCalculo, True, 0, Nothing, Producto.listaPrecioId)
        End Get
    End Property
    Public ReadOnly Property vFleteImpAnt As Decimal
        Get
            Return Producto.ObtenerFleteImporte(Producto.lstProductoCalculo, True, 0, Nothing, Producto.listaPrecioId)
        End Get
    End Property
    Public ReadOnly Property vPrecioAnt As Decimal
        Get
            Return Producto.vPrecioVta
        End Get
    End Property
    Public ReadOnly Property vTipoPrecioAnt As String
        Get
            Return If(Producto.v_EsPrecioCalculado(Producto.listaPrecioId), "CALCULADO", "FIJO")
        End Get
    End Property
    Public ReadOnly Property vIvaActStr As String
        Get
            Return v_ivaAct.ToString("0.##")
        End Get
    End Property
    ''' <summary>"CALCULADO" (from cost and utility) or "FIJO": the new sale price's kind, kept in vAdicPrecioCalculadoNuevo.</summary>
    <NoColumna> Public Property vTipoPrecioAct As String
        Get
            Return If(vAdicPrecioCalculadoNuevo, "CALCULADO", "FIJO")
        End Get
        Set(value As String)
            vAdicPrecioCalculadoNuevo = (value = "CALCULADO")
        End Set
    End Property
    Public ReadOnly Property vSeleccionadoCal As Boolean
        Get
            Return vAdicPrecioCalculadoNuevo
        End Get
    End Property
    ''' <summary>The product of the line is updated.</summary>
    <NoColumna> Public Property vSeleccionadoAct As Boolean
    ''' <summary>The components chosen in the dialog are updated for the line.</summary>
    <NoColumna> Public Property vSeleccAplicarTipoProdCalculo As Boolean
    Private _vSeleccAplicarBonif As Boolean
    ''' <summary>The new gross cost is the one less the line's bonificacion (net of VAT, per unit).</summary>
    <NoColumna> Public Property vSeleccAplicarBonif As Boolean
        Get
            Return _vSeleccAplicarBonif
        End Get
        Set(value As Boolean)
            _vSeleccAplicarBonif = value
            vCostoBrutoAct = vCostoBrutoSinBonifAct - If(value AndAlso cantidad <> 0, v_BonificacionSinIva / cantidad, 0)
        End Set
    End Property

#End Region

#Region "Adicionales"

    Public Function getAdicional(clave As String) As String
        Return Adic.Leer(adicionales, clave)
    End Function

    Public Sub setAdicional(clave As String, valor As Object)
        adicionales = Adic.Escribir(adicionales, clave, valor)
    End Sub

    Public ReadOnly Property vLstNombresAdicionales As List(Of String)
        Get
            Return Adic.Claves(adicionales)
        End Get
    End Property

    <NoColumna> Public Property vAdicUtilidad As Decimal
        Get
            Return Adic.LeerDecimal(adicionales, "utilidad")
        End Get
        Set(value As Decimal)
            setAdicional("utilidad", value)
        End Set
    End Property

    ''' <summary>"G" (general) or the kind of the VAT rate chosen for the line.</summary>
    <NoColumna> Public Property vTipoIvaAdic As String
        Get
            Return Adic.Leer(adicionales, "tipo_iva")
        End Get
        Set(value As String)
            setAdicional("tipo_iva", value)
        End Set
    End Property

    ''' <summary>The supplier's code of the product.</summary>
    <NoColumna> Public Property vCodProvAdic As String
        Get
            Return Adic.Leer(adicionales, "cod_prov")
        End Get
        Set(value As String)
            setAdicional("cod_prov", value)
        End Set
    End Property

    ''' <summary>The sale price is recalculated from cost and utility.</summary>
    <NoColumna> Public Property vAdicPrecioCalculadoNuevo As Boolean
        Get
            Return Adic.LeerBoolean(adicionales, "precio_calculado", False)
        End Get
        Set(value As Boolean)
            setAdicional("precio_calculado", value)
        End Set
    End Property

    ''' <summary>A fixed new sale price (0 when none).</summary>
    <NoColumna> Public Property vAdicPrecioFijoNuevo As Decimal
        Get
            Return Adic.LeerDecimal(adicionales, "precio_fijo")
        End Get
        Set(value As Decimal)
            setAdicional("precio_fijo", value)
        End Set
    End Property

#End Region

#Region "Relaciones"

    Private _Factura As factura
    Public Property Factura As factura
        Get
            Return Adic.Relacion(_Factura, factura_id)
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property

    Private _Producto As producto
    Public Property Producto As producto
        Get
            Return Adic.Relacion(_Producto, producto_id)
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property

    Private _Producto_stk As producto_stk
    Public Property Producto_stk As producto_stk
        Get
            Return Adic.Relacion(_Producto_stk, producto_stk_id)
        End Get
        Set(value As producto_stk)
            _Producto_stk = value
        End Set
    End Property

    Private _Servicio As servicio
    Public Property Servicio As servicio
        Get
            Return Adic.Relacion(_Servicio, servicio_id)
        End Get
        Set(value As servicio)
            _Servicio = value
        End Set
    End Property

    Private _Gasto_tipo As gasto_tipo
    Public Property Gasto_tipo As gasto_tipo
        Get
            Return Adic.Relacion(_Gasto_tipo, gasto_tipo_id)
        End Get
        Set(value As gasto_tipo)
            _Gasto_tipo = value
        End Set
    End Property

    Private _Orden As orden
    Public Property Orden As orden
        Get
            Return Adic.Relacion(_Orden, orden_id)
        End Get
        Set(value As orden)
            _Orden = value
        End Set
    End Property

    Private _Moneda As moneda
    Public Property Moneda As moneda
        Get
            Return Adic.Relacion(_Moneda, moneda_id)
        End Get
        Set(value As moneda)
            _Moneda = value
        End Set
    End Property

    Private _Entidad As entidad
    Public Property Entidad As entidad
        Get
            Return Adic.Relacion(_Entidad, entidad_id)
        End Get
        Set(value As entidad)
            _Entidad = value
        End Set
    End Property

    Private _Sucursal As sucursal
    Public Property Sucursal As sucursal
        Get
            Return Adic.Relacion(_Sucursal, sucursal_id)
        End Get
        Set(value As sucursal)
            _Sucursal = value
        End Set
    End Property

    Private _Cheque_Movimiento As cheque_movimiento
    ''' <summary>The cheque movement registered by this line (cheque_movimiento.factura_linea_id).</summary>
    Public Property Cheque_Movimiento As cheque_movimiento
        Get
            If _Cheque_Movimiento Is Nothing Then
                _Cheque_Movimiento = New cheque_movimiento
                If id > 0 Then _Cheque_Movimiento.CargarDonde("factura_linea_id = @id", Nothing, Nothing, "@id", id)
            End If
            Return _Cheque_Movimiento
        End Get
        Set(value As cheque_movimiento)
            _Cheque_Movimiento = value
        End Set
    End Property

    Private _lst_Factura_Linea_Precio As List(Of factura_linea_precio)
    Public Property lst_Factura_Linea_Precio As List(Of factura_linea_precio)
        Get
            If _lst_Factura_Linea_Precio Is Nothing Then
                Adic.Hijos(_lst_Factura_Linea_Precio, "factura_linea_id", id)
                For Each flp In _lst_Factura_Linea_Precio
                    flp.Factura_linea = Me
                Next
            End If
            Return _lst_Factura_Linea_Precio
        End Get
        Set(value As List(Of factura_linea_precio))
            _lst_Factura_Linea_Precio = value
        End Set
    End Property

    Private _lst_Factura_Linea_Orden As List(Of factura_linea_orden)
    Public Property lst_Factura_Linea_Orden As List(Of factura_linea_orden)
        Get
            Return Adic.Hijos(_lst_Factura_Linea_Orden, "factura_linea_id", id)
        End Get
        Set(value As List(Of factura_linea_orden))
            _lst_Factura_Linea_Orden = value
        End Set
    End Property

    Private _lst_factura_Linea_Remito_Linea As List(Of factura_linea_remito_linea)
    Public Property lst_factura_Linea_Remito_Linea As List(Of factura_linea_remito_linea)
        Get
            Return Adic.Hijos(_lst_factura_Linea_Remito_Linea, "factura_linea_id", id)
        End Get
        Set(value As List(Of factura_linea_remito_linea))
            _lst_factura_Linea_Remito_Linea = value
        End Set
    End Property

    Private _lst_Remito_Linea As List(Of remito_linea)
    ''' <summary>The remito lines that point to this line (remito_linea.factura_linea_id).</summary>
    Public Property lst_Remito_Linea As List(Of remito_linea)
        Get
            Return Adic.Hijos(_lst_Remito_Linea, "factura_linea_id", id)
        End Get
        Set(value As List(Of remito_linea))
            _lst_Remito_Linea = value
        End Set
    End Property

    Private _lst_ordencompra_linea_comprobante_linea As List(Of ordencompra_linea_comprobante_linea)
    Public Property lst_ordencompra_linea_comprobante_linea As List(Of ordencompra_linea_comprobante_linea)
        Get
            Return Adic.Hijos(_lst_ordencompra_linea_comprobante_linea, "factura_linea_id", id)
        End Get
        Set(value As List(Of ordencompra_linea_comprobante_linea))
            _lst_ordencompra_linea_comprobante_linea = value
        End Set
    End Property

    Private _lst_CredDeb As List(Of cred_deb)
    ''' <summary>The credit/debit note records made against this invoice line.</summary>
    Public Property lst_CredDeb As List(Of cred_deb)
        Get
            Return Adic.Hijos(_lst_CredDeb, "factura_linea_id", id)
        End Get
        Set(value As List(Of cred_deb))
            _lst_CredDeb = value
        End Set
    End Property

    ''' <summary>
    ''' The note record of the line: the one where this line is the note line, else the first
    ''' made against it, else a new one.
    ''' </summary>
    Public ReadOnly Property CredDeb As cred_deb
        Get
            If id > 0 Then
                Dim c As New cred_deb
                If c.CargarDonde("cred_deb_linea_id = @id", Nothing, Nothing, "@id", id) Then Return c
            End If
            If lst_CredDeb.Count > 0 Then Return lst_CredDeb(0)
            Return New cred_deb
        End Get
    End Property

#End Region

#Region "Importes"

    Private ReadOnly Property vDivisorIva As Decimal
        Get
            Return 100 + iva + suntuario
        End Get
    End Property

    Public ReadOnly Property v_PrecioSinIva As Decimal
        Get
            Return precio * 100 / vDivisorIva
        End Get
    End Property

    ''' <summary>The price without IVA in the line's own currency, with its symbol ("U$S 10.00").</summary>
    Public ReadOnly Property vStrPrecioCotizadoSinIva As String
        Get
            Return Moneda.simbolo & " " & v_PrecioSinIva.ToString("n2")
        End Get
    End Property

    Public ReadOnly Property v_BonificacionSinIva As Decimal
        Get
            Return bonificacion * 100 / vDivisorIva
        End Get
    End Property

    ''' <summary>The VAT part of the discount.</summary>
    Public ReadOnly Property v_iva_bonificacion As Decimal
        Get
            Return bonificacion * iva / vDivisorIva
        End Get
    End Property

    Public ReadOnly Property v_BonificacionPorcentaje As Decimal
        Get
            If precio * cantidad = 0 Then Return 0
            Return Math.Round(bonificacion * 100 / (precio * cantidad), 2)
        End Get
    End Property

    ''' <summary>The discount's percentage, as the invoices' lines grid binds it.</summary>
    Public ReadOnly Property vBonificacionPorcentaje As Decimal
        Get
            Return v_BonificacionPorcentaje
        End Get
    End Property

    ''' <summary>Price times quantity, before the discount.</summary>
    Public ReadOnly Property v_SubtotalBruto As Decimal
        Get
            Return precio * cantidad
        End Get
    End Property

    ''' <summary>The VAT rate as shown in the grid, with its kind when it is not the general one.</summary>
    Public ReadOnly Property vImporteIva As String
        Get
            Dim t = vTipoIvaAdic
            Return iva.ToString("0.##") & If(t <> "" AndAlso t <> "G", " " & t, "")
        End Get
    End Property

    Public ReadOnly Property v_Vencimiento As String
        Get
            Return If(vencimiento = CDate("1900-01-01 00:00:00") OrElse vencimiento = Date.MinValue, "", vencimiento.ToShortDateString)
        End Get
    End Property

    ''' <summary>Unit cost without VAT, after the discount.</summary>
    Public ReadOnly Property vPrecioBruto As Decimal
        Get
            If cantidad = 0 Then Return v_PrecioSinIva
            Return (v_PrecioSinIva * cantidad - v_BonificacionSinIva) / cantidad
        End Get
    End Property

    ''' <summary>Subtotal in pesos without VAT and luxury tax.</summary>
    Public ReadOnly Property vSubtotalSinIva As Decimal
        Get
            Return v_Subtotal() * 100 / vDivisorIva
        End Get
    End Property

    ''' <summary>The numbers of the remitos the line was received with (as loaded into nro_remito).</summary>
    Public ReadOnly Property v_RemitosNros As String
        Get
            Return nro_remito
        End Get
    End Property

    ''' <summary>The line's own amount and its price entries, each with its currency and state.</summary>
    Private Function Importes(concilAzul As Nullable(Of Boolean)) As List(Of Tuple(Of Decimal, moneda, Integer))
        Dim l As New List(Of Tuple(Of Decimal, moneda, Integer))
        Dim propio = precio * cantidad - bonificacion
        If propio <> 0 AndAlso (Not concilAzul.HasValue OrElse Factura.conciliado = concilAzul.Value) Then
            l.Add(Tuple.Create(propio, Moneda, moneda_id))
        End If
        For Each flp In lst_Factura_Linea_Precio.FindAll(Function(x) x.EstadoFila <> "D")
            If Not concilAzul.HasValue OrElse flp.conciliado = concilAzul.Value Then l.Add(Tuple.Create(flp.importe, flp.Moneda, flp.moneda_id))
        Next
        Return l
    End Function

    ''' <summary>Subtotal in pesos (VAT-inclusive) of every price (the grids' subtotal column).</summary>
    Public ReadOnly Property v_Subtotal As Decimal
        Get
            Return v_Subtotal(CType(Nothing, Nullable(Of Boolean)))
        End Get
    End Property

    ''' <summary>Subtotal in pesos (VAT-inclusive); with concilAzul only the prices of that state.</summary>
    Public ReadOnly Property v_Subtotal(concilAzul As Nullable(Of Boolean)) As Decimal
        Get
            Return Importes(concilAzul).Sum(Function(t) If(t.Item3 <= 1, t.Item1, t.Item2.Cotizar(t.Item1)))
        End Get
    End Property

    ''' <summary>Subtotal of the prices in M's currency base, in M.</summary>
    Public ReadOnly Property v_Subtotal(M As moneda, Optional concilAzul As Nullable(Of Boolean) = Nothing) As Decimal
        Get
            Dim total As Decimal = 0
            For Each t In Importes(concilAzul)
                If t.Item3 = M.id Then
                    total += t.Item1
                ElseIf t.Item3 > 0 AndAlso t.Item2.TienenMismaBase(M) Then
                    total += M.CotizarDePeso(t.Item2.Cotizar(t.Item1))
                End If
            Next
            Return total
        End Get
    End Property

    ''' <summary>Subtotal in pesos at the rates of fecha (current rates for Date.MinValue).</summary>
    Public Function v_SubtotalCotizadoAFecha(concilAzul As Nullable(Of Boolean), fecha As Date) As Decimal
        If fecha = Date.MinValue Then Return v_Subtotal(concilAzul)
        Return Importes(concilAzul).Sum(Function(t) If(t.Item3 <= 1, t.Item1, t.Item2.CotizarAFecha(t.Item1, fecha)))
    End Function

    Public Function vSubtotalAFecha(fecha As Date) As Decimal
        Return v_SubtotalCotizadoAFecha(Nothing, fecha)
    End Function

    ''' <summary>VAT of the conciliated subtotal, in pesos or, with M, in M.</summary>
    Public Function v_montoIva(Optional M As moneda = Nothing) As Decimal
        Return If(M Is Nothing, v_Subtotal(True), v_Subtotal(M, True)) * iva / vDivisorIva
    End Function

    ''' <summary>
    ''' VAT of the conciliated subtotal before the line's bonificacion, in pesos: CompraContable_nueva
    ''' posts the goods before the bonificacion too and credits the bonificacion with its own VAT
    ''' (v_iva_bonificacion).
    ''' </summary>
    Public ReadOnly Property v_montoIvaPeso As Decimal
        Get
            Dim bonif = If(Factura.conciliado, If(moneda_id <= 1, bonificacion, Moneda.Cotizar(bonificacion)), 0D)
            Return (v_Subtotal(True) + bonif) * iva / vDivisorIva
        End Get
    End Property

    Public Function v_montoIvaPesoCotizadoAFecha(fecha As Date) As Decimal
        Return v_SubtotalCotizadoAFecha(True, fecha) * iva / vDivisorIva
    End Function

    Public Function v_montoSuntuario(Optional M As moneda = Nothing) As Decimal
        Return If(M Is Nothing, v_Subtotal(True), v_Subtotal(M, True)) * suntuario / vDivisorIva
    End Function

    Public ReadOnly Property v_montoSuntuarioPeso As Decimal
        Get
            Return v_Subtotal(True) * suntuario / vDivisorIva
        End Get
    End Property

    Public Function v_montoSuntuarioPesoCotizadoAFecha(fecha As Date) As Decimal
        Return v_SubtotalCotizadoAFecha(True, fecha) * suntuario / vDivisorIva
    End Function

    ''' <summary>Quantity not yet received through remitos linked to the line.</summary>
    Public ReadOnly Property v_CantidadPendienteRemitoLinea As Decimal
        Get
            Return cantidad - lst_factura_Linea_Remito_Linea.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(x) x.cantidad)
        End Get
    End Property

    ''' <summary>The quantity still to be received, as the invoices' lines grid binds it.</summary>
    Public ReadOnly Property vCantPendiente As Decimal
        Get
            Return v_CantidadPendienteRemitoLinea
        End Get
    End Property

#End Region

#Region "Textos"

    Public ReadOnly Property vEntidad As String
        Get
            Return If(entidad_id > 0, Entidad.AyN, "")
        End Get
    End Property

    Public ReadOnly Property vServicio As String
        Get
            Return If(servicio_id > 0, Servicio.descripcion, "")
        End Get
    End Property

    Public ReadOnly Property vGastoOServicio As String
        Get
            Return If(gasto_tipo_id > 0, Gasto_tipo.descripcion, vServicio)
        End Get
    End Property

    Public ReadOnly Property vDescripcionCompleta As String
        Get
            Return Trim(descripcion & If(vCodProvAdic <> "", " (" & vCodProvAdic & ")", ""))
        End Get
    End Property

    Public ReadOnly Property v_FacturaFecha As Date
        Get
            Return Factura.fecha
        End Get
    End Property

    Public ReadOnly Property v_FacturaNro As String
        Get
            Return Factura.v_PrefijoTipoNro
        End Get
    End Property

    Public ReadOnly Property vProveedor As String
        Get
            Return Factura.AyNentidad
        End Get
    End Property

#End Region

    ''' <summary>A copy of the line with its own lists (holding the same items).</summary>
    Public Function Clone() As factura_linea
        Dim c = CType(MemberwiseClone(), factura_linea)
        If _lst_Factura_Linea_Precio IsNot Nothing Then c._lst_Factura_Linea_Precio = New List(Of factura_linea_precio)(_lst_Factura_Linea_Precio)
        If _lst_Factura_Linea_Orden IsNot Nothing Then c._lst_Factura_Linea_Orden = New List(Of factura_linea_orden)(_lst_Factura_Linea_Orden)
        If _lst_factura_Linea_Remito_Linea IsNot Nothing Then c._lst_factura_Linea_Remito_Linea = New List(Of factura_linea_remito_linea)(_lst_factura_Linea_Remito_Linea)
        If _lst_CredDeb IsNot Nothing Then c._lst_CredDeb = New List(Of cred_deb)(_lst_CredDeb)
        Return c
    End Function

#Region "Consultas"

    Public Shared Function FillListByFactura(factura_id As Integer, conn As MySqlConnection) As List(Of factura_linea)
        Return Listar(Of factura_linea)("SELECT * FROM factura_linea WHERE factura_id = @f ORDER BY id", conn, "@f", factura_id)
    End Function

    ''' <summary>
    ''' Lines of the given products bought (vouchers of tipo_factura, not voided) between two dates,
    ''' newest first.
    ''' </summary>
    Public Shared Function FillListByCompraProductos(desde As Date, hasta As Date, lstProductos As List(Of producto), tipo_factura As String) As List(Of factura_linea)
        If lstProductos Is Nothing OrElse lstProductos.Count = 0 Then Return New List(Of factura_linea)
        Dim pars As New List(Of Object) From {"@tf", tipo_factura, "@desde", desde.Date, "@hasta", hasta.Date.AddDays(1)}
        Dim ids = EnIds(lstProductos.Select(Function(p) CInt(p.id)).Distinct, pars)
        Return Listar(Of factura_linea)("SELECT fl.* FROM factura_linea fl JOIN factura f ON f.id = fl.factura_id " &
                                        "WHERE fl.producto_id " & ids & " AND f.tipo_factura = @tf AND f.fecha >= @desde AND f.fecha < @hasta " &
                                        "AND (f.anulado = 0 OR f.anulado IS NULL) ORDER BY f.fecha DESC, fl.id DESC",
                                        Nothing, pars.ToArray)
    End Function

    ''' <summary>
    ''' The entity's expense lines, one per expense type, description and branch (its latest),
    ''' newest first, at most limite of them.
    ''' </summary>
    Public Shared Function FillListGastoAgrupado(entidad_id As Integer, limite As Integer, conn As MySqlConnection) As List(Of factura_linea)
        Return Listar(Of factura_linea)("SELECT fl.* FROM factura_linea fl WHERE fl.id IN (" &
                                        "SELECT MAX(l.id) FROM factura_linea l JOIN factura f ON f.id = l.factura_id " &
                                        "WHERE f.entidad_id = @ent AND l.gasto_tipo_id > 0 GROUP BY l.gasto_tipo_id, l.descripcion, l.sucursal_id) " &
                                        "ORDER BY fl.id DESC LIMIT @lim", conn, "@ent", entidad_id, "@lim", limite)
    End Function

#End Region

End Class
