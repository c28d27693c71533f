''' <summary>
''' Links a purchase-order line to what covers it: an invoice line, a delivery-note line, or a plain
''' receipt (both ids 0), with the quantity covered.
''' </summary>
Public Class ordencompra_linea_comprobante_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property ordencompra_linea_id As Integer
    Public Property factura_linea_id As Integer
    Public Property remito_linea_id As Integer
    Public Property cantidad As Decimal

    Private _Ordencompra_linea As ordencompra_linea
    Public Property Ordencompra_linea As ordencompra_linea
        Get
            Return Adic.Relacion(_Ordencompra_linea, ordencompra_linea_id)
        End Get
        Set(value As ordencompra_linea)
            _Ordencompra_linea = value
        End Set
    End Property

    Private _Remito_linea As remito_linea
    Public Property Remito_linea As remito_linea
        Get
            Return Adic.Relacion(_Remito_linea, remito_linea_id)
        End Get
        Set(value As remito_linea)
            _Remito_linea = value
        End Set
    End Property

    Private _Factura_linea As factura_linea
    Public Property Factura_linea As factura_linea
        Get
            Return Adic.Relacion(_Factura_linea, factura_linea_id)
        End Get
        Set(value As factura_linea)
            _Factura_linea = value
        End Set
    End Property

End Class
