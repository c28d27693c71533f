''' <summary>
''' A line of a purchase order: a product, service or expense kind (or a tax, impuesto_id), its
''' quantity and unit price, and the receipts and invoices that cover it.
''' </summary>
Public Class ordencompra_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property ordencompra_id As Integer
    Public Property producto_id As Integer
    Public Property servicio_id As Integer
    Public Property gasto_tipo_id As Integer
    Public Property impuesto_id As Integer
    Public Property sucursal_id As Integer
    Public Property entidad_id As Integer
    Public Property descripcion As String
    Public Property cantidad As Decimal
    Public Property importe As Decimal
    Public Property iva As Decimal
    Public Property vencimiento As Date
    ''' <summary>Bonuses 1 to 4 of the line, percentages applied one after the other to the unit price.</summary>
    Public Property bonif1 As Decimal
    Public Property bonif2 As Decimal
    Public Property bonif3 As Decimal
    Public Property bonif4 As Decimal

    Private _Ordencompra As ordencompra
    Public Property Ordencompra As ordencompra
        Get
            Return Adic.Relacion(_Ordencompra, ordencompra_id)
        End Get
        Set(value As ordencompra)
            _Ordencompra = value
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

    Private _lst_ordencompra_linea_comprobante_linea As List(Of ordencompra_linea_comprobante_linea)
    ''' <summary>The receipts (no voucher), delivery-note lines and invoice lines that cover this line.</summary>
    Public Property lst_ordencompra_linea_comprobante_linea As List(Of ordencompra_linea_comprobante_linea)
        Get
            Return Adic.Hijos(_lst_ordencompra_linea_comprobante_linea, "ordencompra_linea_id", id)
        End Get
        Set(value As List(Of ordencompra_linea_comprobante_linea))
            _lst_ordencompra_linea_comprobante_linea = value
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

    Private _Servicio As servicio
    Public Property Servicio As servicio
        Get
            Return Adic.Relacion(_Servicio, servicio_id)
        End Get
        Set(value As servicio)
            _Servicio = value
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

    ''' <summary>Unit price without VAT, before the bonuses (importe).</summary>
    Public ReadOnly Property v_PrecioSinIva As Decimal
        Get
            Return importe
        End Get
    End Property

    ''' <summary>Unit price without VAT after bonuses 1 to 4, each on what the one before left.</summary>
    Public ReadOnly Property v_PrecioBonificado As Decimal
        Get
            Return importe * (1D - bonif1 / 100D) * (1D - bonif2 / 100D) * (1D - bonif3 / 100D) * (1D - bonif4 / 100D)
        End Get
    End Property

    ''' <summary>Unit price after the bonuses, plus VAT; a tax line gives its amount.</summary>
    Public ReadOnly Property v_PrecioFinal As Decimal
        Get
            If impuesto_id > 0 Then Return importe
            Return v_PrecioBonificado * (1D + iva / 100D)
        End Get
    End Property

    ''' <summary>The unit price shown on the authorisation screen: without VAT, after the bonuses.</summary>
    Public ReadOnly Property precio As Decimal
        Get
            Return If(impuesto_id > 0, importe, v_PrecioBonificado)
        End Get
    End Property

    ''' <summary>Total of the line: quantity by the final price.</summary>
    Public ReadOnly Property v_totallinea As Decimal
        Get
            Return cantidad * v_PrecioFinal
        End Get
    End Property

    ''' <summary>Amount of the line: quantity by price after the bonuses plus VAT; a tax line gives quantity by its amount.</summary>
    Public ReadOnly Property v_Subtotal As Decimal
        Get
            Return v_totallinea
        End Get
    End Property

    ''' <summary>The description; a product line leads with the product's code.</summary>
    Public ReadOnly Property vDescripcion As String
        Get
            If producto_id > 0 AndAlso Not String.IsNullOrEmpty(Producto.cod_bar) Then Return Producto.cod_bar & " - " & descripcion
            Return descripcion
        End Get
    End Property

    ''' <summary>The expense type or the service of the line.</summary>
    Public ReadOnly Property vGastoOServicio As String
        Get
            If gasto_tipo_id > 0 Then Return Gasto_tipo.descripcion
            If servicio_id > 0 Then Return Servicio.descripcion
            Return ""
        End Get
    End Property

    ''' <summary>The cost centre's entity of an expense line.</summary>
    Public ReadOnly Property vEntidad As String
        Get
            Return If(entidad_id > 0, Entidad.AyN, "")
        End Get
    End Property

    ''' <summary>The period (due date) of an expense line; Nothing when it has none.</summary>
    Public ReadOnly Property vPeriodo As Date?
        Get
            If vencimiento = Date.MinValue Then Return Nothing
            Return vencimiento
        End Get
    End Property

    Public ReadOnly Property vSucursal As String
        Get
            Return If(sucursal_id > 0, Sucursal.nombre, "")
        End Get
    End Property

    ''' <summary>Quantity received without an invoice: receipts and delivery-note lines.</summary>
    Public ReadOnly Property vCantidadRecibidaSinFactura As Decimal
        Get
            Return lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.factura_linea_id = 0).Sum(Function(c) c.cantidad)
        End Get
    End Property

    ''' <summary>Quantity already invoiced (links to invoice lines).</summary>
    Public ReadOnly Property vCantidadFacturada As Decimal
        Get
            Return lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.factura_linea_id > 0).Sum(Function(c) c.cantidad)
        End Get
    End Property

    ''' <summary>Quantity of the line not yet covered by delivery notes.</summary>
    Public ReadOnly Property v_CantidadPendienteRemitoLinea As Decimal
        Get
            Return Math.Max(0D, cantidad - lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.remito_linea_id > 0).Sum(Function(c) c.cantidad))
        End Get
    End Property

    ''' <summary>The numbers of the invoices that cover the line, joined.</summary>
    Public ReadOnly Property vNroFacturas As String
        Get
            Dim ids = lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.factura_linea_id > 0).Select(Function(c) c.factura_linea_id).Distinct.ToList
            If ids.Count = 0 Then Return ""
            Dim pars As New List(Of Object)
            Dim dt = Consultar("SELECT DISTINCT f.nro_factura FROM factura f JOIN factura_linea fl ON fl.factura_id = f.id WHERE fl.id " & EnIds(ids, pars), Nothing, Nothing, pars.ToArray)
            Return String.Join(", ", dt.Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "", CStr(r(0)))))
        End Get
    End Property

    ''' <summary>The numbers of the delivery notes that cover the line, joined.</summary>
    Public ReadOnly Property vNroRemitos As String
        Get
            Dim ids = lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.remito_linea_id > 0).Select(Function(c) c.remito_linea_id).Distinct.ToList
            If ids.Count = 0 Then Return ""
            Dim pars As New List(Of Object)
            Dim dt = Consultar("SELECT DISTINCT r.num_remito FROM remito r JOIN remito_linea rl ON rl.remito_id = r.id WHERE rl.id " & EnIds(ids, pars), Nothing, Nothing, pars.ToArray)
            Return String.Join(", ", dt.Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "", CStr(r(0)))))
        End Get
    End Property

    ''' <summary>Quantity of the line not yet invoiced.</summary>
    Public ReadOnly Property v_CantidadPendienteFacturaLinea As Decimal
        Get
            Return Math.Max(0D, cantidad - vCantidadFacturada)
        End Get
    End Property

    ''' <summary>Quantity received by a plain receipt (no voucher) not yet covered by delivery notes.</summary>
    Public ReadOnly Property vCantidadPendienteARecibirRemito As Decimal
        Get
            Dim recibida = lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.factura_linea_id = 0 AndAlso c.remito_linea_id = 0).Sum(Function(c) c.cantidad)
            Return Math.Max(0D, recibida - lst_ordencompra_linea_comprobante_linea.Where(Function(c) c.remito_linea_id > 0).Sum(Function(c) c.cantidad))
        End Get
    End Property

    ''' <summary>Quantity received (by receipt or delivery note) that is not yet invoiced.</summary>
    Public ReadOnly Property vCantidadPendienteARecibirFact As Decimal
        Get
            Return Math.Max(0D, vCantidadRecibidaSinFactura - vCantidadFacturada)
        End Get
    End Property

    Private _vCantidadPendienteParcialFact As Decimal?
    ''' <summary>What is left to invoice while a job shares invoice quantities among lines; starts at v_CantidadPendienteFacturaLinea.</summary>
    <NoColumna> Public Property vCantidadPendienteParcialFact As Decimal
        Get
            If Not _vCantidadPendienteParcialFact.HasValue Then _vCantidadPendienteParcialFact = v_CantidadPendienteFacturaLinea
            Return _vCantidadPendienteParcialFact.Value
        End Get
        Set(value As Decimal)
            _vCantidadPendienteParcialFact = value
        End Set
    End Property

    Private _vCantRecibida As Decimal?
    ''' <summary>The quantity being received now; starts at what is still to receive.</summary>
    <NoColumna> Public Property vCantRecibida As Decimal
        Get
            If Not _vCantRecibida.HasValue Then
                _vCantRecibida = Math.Max(0D, cantidad - lst_ordencompra_linea_comprobante_linea.Sum(Function(c) c.cantidad))
            End If
            Return _vCantRecibida.Value
        End Get
        Set(value As Decimal)
            _vCantRecibida = value
        End Set
    End Property

End Class
