''' <summary>
''' A purchase order to a supplier: requested (INICIADO), authorised (APROBADO), bought and received
''' (RECIBIDO), with its lines and the contract data (operation type, stamp-tax rates, tender
''' number...) kept in adicionales.
''' </summary>
Public Class ordencompra
    Inherits EntidadBase

    Public Property id As Integer
    Public Property proveedor_id As Integer
    Public Property sucursal_id As Integer
    Public Property usuario_id As Integer
    Public Property fecha As Date
    Public Property fecha_entrega As Date
    Public Property estado As String
    Public Property tipo As String
    Public Property tipo_orden As String
    Public Property factura_id As Integer
    Public Property gasto_id As Integer
    Public Property usuario_auth_id As Integer
    Public Property fechahora_auth As Date
    Public Property usuario_compra_id As Integer
    Public Property fechahora_compra As Date
    Public Property usuario_recibe_id As Integer
    Public Property fechahora_recepcion As Date
    Public Property observaciones As String
    Public Property adicionales As String

    Public Function FillByordencompra(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

#Region "Navigation"
    Private _Proveedor As proveedor
    Public Property Proveedor As proveedor
        Get
            Return Adic.Relacion(_Proveedor, proveedor_id)
        End Get
        Set(value As proveedor)
            _Proveedor = value
            If value IsNot Nothing Then proveedor_id = value.id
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

    Private _Factura As factura
    Public Property Factura As factura
        Get
            Return Adic.Relacion(_Factura, factura_id)
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property

    Private _Gasto As gasto
    Public Property Gasto As gasto
        Get
            Return Adic.Relacion(_Gasto, gasto_id)
        End Get
        Set(value As gasto)
            _Gasto = value
        End Set
    End Property

    Private _UsuarioSolicita As usuario
    ''' <summary>The user who requested the order (usuario_id).</summary>
    Public Property UsuarioSolicita As usuario
        Get
            Return Adic.Relacion(_UsuarioSolicita, usuario_id)
        End Get
        Set(value As usuario)
            _UsuarioSolicita = value
            If value IsNot Nothing Then usuario_id = value.id
        End Set
    End Property

    Private _UsuarioAuth As usuario
    ''' <summary>The user who authorised the order; setting it sets usuario_auth_id.</summary>
    Public Property UsuarioAuth As usuario
        Get
            Return Adic.Relacion(_UsuarioAuth, usuario_auth_id)
        End Get
        Set(value As usuario)
            _UsuarioAuth = value
            If value IsNot Nothing Then usuario_auth_id = value.id
        End Set
    End Property

    Private _UsuarioCompra As usuario
    ''' <summary>The user who made the purchase; setting it sets usuario_compra_id.</summary>
    Public Property UsuarioCompra As usuario
        Get
            Return Adic.Relacion(_UsuarioCompra, usuario_compra_id)
        End Get
        Set(value As usuario)
            _UsuarioCompra = value
            If value IsNot Nothing Then usuario_compra_id = value.id
        End Set
    End Property

    Private _UsuarioRecibe As usuario
    ''' <summary>The user who received the goods; setting it sets usuario_recibe_id.</summary>
    Public Property UsuarioRecibe As usuario
        Get
            Return Adic.Relacion(_UsuarioRecibe, usuario_recibe_id)
        End Get
        Set(value As usuario)
            _UsuarioRecibe = value
            If value IsNot Nothing Then usuario_recibe_id = value.id
        End Set
    End Property

    Private _lst_OrdencompraLinea As List(Of ordencompra_linea)
    Public Property lst_OrdencompraLinea As List(Of ordencompra_linea)
        Get
            If _lst_OrdencompraLinea Is Nothing Then
                Adic.Hijos(_lst_OrdencompraLinea, "ordencompra_id", id)
                For Each l In _lst_OrdencompraLinea
                    l.Ordencompra = Me
                Next
            End If
            Return _lst_OrdencompraLinea
        End Get
        Set(value As List(Of ordencompra_linea))
            _lst_OrdencompraLinea = value
        End Set
    End Property
#End Region

    ''' <summary>Reads the order again from the database, dropping every related object loaded before.</summary>
    Public Sub Refresh()
        If id > 0 Then Cargar(id, Nothing)
        _Proveedor = Nothing : _Sucursal = Nothing : _Factura = Nothing : _Gasto = Nothing
        _UsuarioSolicita = Nothing : _UsuarioAuth = Nothing : _UsuarioCompra = Nothing : _UsuarioRecibe = Nothing
        _lst_OrdencompraLinea = Nothing
    End Sub

#Region "Computed"
    ''' <summary>Branch number and order id, as the order is numbered: 0001-00000123.</summary>
    Public ReadOnly Property vPrefNro As String
        Get
            Return Sucursal.nro.ToString("0000") & "-" & id.ToString("00000000")
        End Get
    End Property

    ''' <summary>
    ''' Total of the order: quantity by price after the bonuses plus VAT for each line; a tax line (impuesto_id) adds
    ''' its amount. Lines marked for deletion ("D") do not count.
    ''' </summary>
    Public ReadOnly Property v_total As Decimal
        Get
            Return lst_OrdencompraLinea.Where(Function(l) l.EstadoFila <> "D").Sum(Function(l) l.v_Subtotal)
        End Get
    End Property

    ''' <summary>Days an order may wait to be received before it expires (setting DIAS VENCIMIENTO ORDEN COMPRA).</summary>
    Public Shared ReadOnly Property vDiasVencimiento As Integer
        Get
            Dim v = parametro.GetValor("DIAS VENCIMIENTO ORDEN COMPRA", "30", "Días desde su fecha en que una orden de compra no recibida vence.")
            Return If(IsNumeric(v), CInt(v), 30)
        End Get
    End Property

    ''' <summary>Whether the order, not yet received nor enabled again (rehabilitada), is older than vDiasVencimiento days.</summary>
    Public ReadOnly Property vVencida As Boolean
        Get
            If estado = "RECIBIDO" OrElse fecha = Date.MinValue OrElse hasAdicional("rehabilitada", "1") Then Return False
            Return fecha.Date.AddDays(vDiasVencimiento) < ClsMain.FechaHoy
        End Get
    End Property

    Public ReadOnly Property vSolicitaAyN As String
        Get
            Return Trim(fecha.ToString("g") & " " & UsuarioSolicita.AyN)
        End Get
    End Property

    Public ReadOnly Property vCompraAyN As String
        Get
            If usuario_compra_id = 0 Then Return ""
            Return Trim(If(fechahora_compra = Date.MinValue, "", fechahora_compra.ToString("g")) & " " & UsuarioCompra.AyN)
        End Get
    End Property

    Public ReadOnly Property vProveedor As String
        Get
            Return Proveedor.razon_social
        End Get
    End Property

    Public ReadOnly Property vSucursal As String
        Get
            Return Sucursal.nombre
        End Get
    End Property

    Private Function LineasProducto() As List(Of ordencompra_linea)
        Return lst_OrdencompraLinea.FindAll(Function(l) l.producto_id > 0)
    End Function

    ''' <summary>Units of products ordered.</summary>
    Public ReadOnly Property vCantidadPedidaProductos As Decimal
        Get
            Return LineasProducto.Sum(Function(l) l.cantidad)
        End Get
    End Property

    ''' <summary>Units of products delivered on delivery notes.</summary>
    Public ReadOnly Property vCantidadRemitida As Decimal
        Get
            Return LineasProducto.Sum(Function(l) l.lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.remito_linea_id > 0).Sum(Function(c) c.cantidad))
        End Get
    End Property

    ''' <summary>Units of products still to be delivered on delivery notes.</summary>
    Public ReadOnly Property vCantidadPendienteARecibirRemito As Decimal
        Get
            Return LineasProducto.Sum(Function(l) l.v_CantidadPendienteRemitoLinea)
        End Get
    End Property

    ''' <summary>Product lines with units still to be delivered.</summary>
    Public ReadOnly Property vProductosPendientes As Integer
        Get
            Return LineasProducto.Where(Function(l) l.v_CantidadPendienteRemitoLinea > 0).Count
        End Get
    End Property

    ''' <summary>Delivery of the products: PENDIENTE (none delivered), PARCIAL or COMPLETA; "" without product lines.</summary>
    Public ReadOnly Property vEstadoEntrega As String
        Get
            If LineasProducto.Count = 0 Then Return ""
            If vCantidadPendienteARecibirRemito = 0 Then Return "COMPLETA"
            Return If(vCantidadRemitida = 0, "PENDIENTE", "PARCIAL")
        End Get
    End Property

    ''' <summary>The delivery notes that cover the lines, joined.</summary>
    Public ReadOnly Property vNroRemitos As String
        Get
            Return String.Join(", ", lst_OrdencompraLinea.SelectMany(Function(l) l.vNroRemitos.Split({", "}, StringSplitOptions.RemoveEmptyEntries)).Distinct)
        End Get
    End Property

    ''' <summary>The invoices that cover the order or its lines, joined.</summary>
    Public ReadOnly Property vNroFacturas As String
        Get
            Dim l = lst_OrdencompraLinea.SelectMany(Function(x) x.vNroFacturas.Split({", "}, StringSplitOptions.RemoveEmptyEntries)).ToList
            If factura_id > 0 Then l.Insert(0, Factura.nro_factura)
            Return String.Join(", ", l.Distinct)
        End Get
    End Property

    Public ReadOnly Property vRecibeFechaAyN As String
        Get
            If usuario_recibe_id = 0 Then Return ""
            Return Trim(If(fechahora_recepcion = Date.MinValue, "", fechahora_recepcion.ToString("g")) & " " & UsuarioRecibe.AyN)
        End Get
    End Property
#End Region

#Region "Adicionales"
    Public Sub setAdicional(clave As String, valor As Object)
        adicionales = Adic.Escribir(adicionales, clave, valor)
    End Sub

    Public Function getAdicional(clave As String) As String
        Return Adic.Leer(adicionales, clave)
    End Function

    Public Function hasAdicional(clave As String, valor As String) As Boolean
        Return getAdicional(clave) = valor
    End Function

    <NoColumna> Public Property vTipoOperacion As String
        Get
            Return getAdicional("tipo_operacion")
        End Get
        Set(value As String)
            setAdicional("tipo_operacion", value)
        End Set
    End Property

    <NoColumna> Public Property vNroConcurso As String
        Get
            Return getAdicional("nro_concurso")
        End Get
        Set(value As String)
            setAdicional("nro_concurso", value)
        End Set
    End Property

    <NoColumna> Public Property vDisposicionInterna As String
        Get
            Return getAdicional("disposicion_interna")
        End Get
        Set(value As String)
            setAdicional("disposicion_interna", value)
        End Set
    End Property

    <NoColumna> Public Property vDecretoAutorizacion As String
        Get
            Return getAdicional("decreto_autorizacion")
        End Get
        Set(value As String)
            setAdicional("decreto_autorizacion", value)
        End Set
    End Property

    <NoColumna> Public Property vPlazoEntrega As String
        Get
            Return getAdicional("plazo_entrega")
        End Get
        Set(value As String)
            setAdicional("plazo_entrega", value)
        End Set
    End Property

    <NoColumna> Public Property vLugarEntrega As String
        Get
            Return getAdicional("lugar_entrega")
        End Get
        Set(value As String)
            setAdicional("lugar_entrega", value)
        End Set
    End Property

    ''' <summary>The stamp-tax rates (per mil) saved on the order; Nothing when none were saved.</summary>
    Public ReadOnly Property vAlicuotasSelladoGuardadas As Decimal()
        Get
            Dim v = getAdicional("alicuotas_sellado")
            If v = "" Then Return Nothing
            Return v.Split(";"c).Select(Function(s) Decimal.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray
        End Get
    End Property

    Public Sub GuardarAlicuotasSellado(alicuotas As Decimal())
        setAdicional("alicuotas_sellado", If(alicuotas Is Nothing, "",
                     String.Join(";", alicuotas.Select(Function(a) a.ToString(Globalization.CultureInfo.InvariantCulture)))))
    End Sub
#End Region

#Region "Contract rules"
    ''' <summary>The kinds of contract an order may be made under.</summary>
    Public Shared ReadOnly Property vListaTiposOperacion As List(Of String)
        Get
            Return New List(Of String) From {"COMPRA DIRECTA", "CONCURSO DE PRECIOS", "LICITACION PRIVADA", "LICITACION PUBLICA", "DISPOSICION INTERNA"}
        End Get
    End Property

    Private Shared Function Tope(nombre As String, defecto As String) As Decimal
        Dim v = parametro.GetValor(nombre, defecto, "Importe máximo de una orden de compra para esa forma de contratación.")
        Return If(IsNumeric(v), CDec(v), CDec(defecto))
    End Function

    ''' <summary>
    ''' The kind of contract that an amount requires: up to TOPE COMPRA DIRECTA a direct purchase, up
    ''' to TOPE CONCURSO DE PRECIOS a price contest, up to TOPE LICITACION PRIVADA a private tender,
    ''' above it a public tender.
    ''' </summary>
    Public Shared Function GetTipoOperacionPorImporte(total As Decimal) As String
        If total <= Tope("TOPE COMPRA DIRECTA", "1000000") Then Return "COMPRA DIRECTA"
        If total <= Tope("TOPE CONCURSO DE PRECIOS", "5000000") Then Return "CONCURSO DE PRECIOS"
        If total <= Tope("TOPE LICITACION PRIVADA", "20000000") Then Return "LICITACION PRIVADA"
        Return "LICITACION PUBLICA"
    End Function

    ''' <summary>
    ''' The stamp-tax rates (per mil) that apply to an order of the amount: the setting ALICUOTAS
    ''' SELLADO ORDEN COMPRA, rates separated by ';'; none for a zero amount.
    ''' </summary>
    Public Shared Function GetAlicuotasSelladoPorMil(total As Decimal) As Decimal()
        If total <= 0 Then Return New Decimal() {}
        Dim v = parametro.GetValor("ALICUOTAS SELLADO ORDEN COMPRA", "10", "Alícuotas (por mil) del impuesto de sellos de las órdenes de compra, separadas por punto y coma.")
        Return v.Split(";"c).Select(Function(s) s.Trim).Where(Function(s) IsNumeric(s)).Select(Function(s) CDec(s)).ToArray
    End Function

    ''' <summary>One text line per rate: the rate and the tax it gives on the amount.</summary>
    Public Shared Function GetRenglonesSellado(total As Decimal, alicuotas As Decimal()) As List(Of String)
        Dim l As New List(Of String)
        If alicuotas Is Nothing Then Return l
        For Each a In alicuotas
            l.Add(String.Format("{0:0.##} por mil: {1:c}", a, Math.Round(total * a / 1000D, 2)))
        Next
        Return l
    End Function
#End Region

#Region "Queries"
    ''' <summary>
    ''' The orders of the branch (every branch for 0) dated between desde and hasta; comprobante "SI"
    ''' keeps those with an invoice or a line tied to an invoice or delivery-note line, "NO" those without, anything else all.
    ''' </summary>
    Public Shared Function FillListOrdenesCompraxSucursal(conn As MySqlConnection, sucursal_id As Integer, desde As Date, hasta As Date,
                                                          Optional comprobante As String = Nothing) As List(Of ordencompra)
        Dim conComp = "(oc.factura_id <> 0 OR EXISTS (SELECT 1 FROM ordencompra_linea ol JOIN ordencompra_linea_comprobante_linea c ON c.ordencompra_linea_id = ol.id" &
                      " WHERE ol.ordencompra_id = oc.id AND (c.factura_linea_id <> 0 OR c.remito_linea_id <> 0)))"
        Dim sql = "SELECT oc.* FROM ordencompra oc WHERE (@s = 0 OR oc.sucursal_id = @s) AND oc.fecha >= @d AND oc.fecha < @h"
        If comprobante = "SI" Then sql &= " AND " & conComp
        If comprobante = "NO" Then sql &= " AND NOT " & conComp
        Return Listar(Of ordencompra)(sql & " ORDER BY oc.fecha, oc.id", conn, "@s", sucursal_id, "@d", desde.Date, "@h", hasta.Date.AddDays(1))
    End Function

    ''' <summary>
    ''' Loads the lines of all the orders, and the voucher links of all those lines, in two queries,
    ''' so that walking them afterwards reads nothing more.
    ''' </summary>
    Public Shared Sub PrecargarComprobantes(lst As List(Of ordencompra))
        If lst Is Nothing OrElse lst.Count = 0 Then Return
        Dim pars As New List(Of Object)
        Dim lineas = Listar(Of ordencompra_linea)("SELECT * FROM ordencompra_linea WHERE ordencompra_id " & EnIds(lst.Select(Function(o) o.id), pars) & " ORDER BY id",
                                                 Nothing, pars.ToArray)
        pars = New List(Of Object)
        Dim comps = If(lineas.Count = 0, New List(Of ordencompra_linea_comprobante_linea),
                       Listar(Of ordencompra_linea_comprobante_linea)("SELECT * FROM ordencompra_linea_comprobante_linea WHERE ordencompra_linea_id " &
                                                                      EnIds(lineas.Select(Function(l) l.id), pars) & " ORDER BY id", Nothing, pars.ToArray))
        For Each l In lineas
            Dim lid = l.id
            l.lst_ordencompra_linea_comprobante_linea = comps.FindAll(Function(c) c.ordencompra_linea_id = lid)
        Next
        For Each oc In lst
            Dim oid = oc.id
            oc.lst_OrdencompraLinea = lineas.FindAll(Function(l) l.ordencompra_id = oid)
            For Each l In oc.lst_OrdencompraLinea
                l.Ordencompra = oc
            Next
        Next
    End Sub
#End Region

End Class
