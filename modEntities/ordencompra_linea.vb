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

    ''' <summary>Amount of the line: quantity by price plus VAT; a tax line gives quantity by its amount.</summary>
    Public ReadOnly Property v_Subtotal As Decimal
        Get
            If impuesto_id > 0 Then Return cantidad * importe
            Return cantidad * importe * (1D + iva / 100D)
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
