''' <summary>A price of an invoice line in one currency and state (conciliado), VAT-inclusive.</summary>
Public Class factura_linea_precio
    Inherits EntidadBase

    Public Property id As Integer
    Public Property factura_linea_id As Integer
    Public Property moneda_id As Integer
    Public Property importe As Decimal
    Public Property conciliado As Boolean

    Private _Factura_linea As factura_linea
    Public Property Factura_linea As factura_linea
        Get
            Return Adic.Relacion(_Factura_linea, factura_linea_id)
        End Get
        Set(value As factura_linea)
            _Factura_linea = value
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

    ''' <summary>The amount without the line's VAT and luxury tax.</summary>
    Public ReadOnly Property vImporteSinIva As Decimal
        Get
            ' Takes out the VAT and luxury-tax percentages together, e.g. importe 121 with iva 21
            ' and suntuario 0 gives 121 * 100 / 121 = 100. It reads Factura_linea on every call,
            ' so that relation must resolve or the call fails.
            Return importe * 100 / (100 + Factura_linea.iva + Factura_linea.suntuario)
        End Get
    End Property

    Public Function Clone() As factura_linea_precio
        ' MemberwiseClone copies shallowly, so the clone shares the cached _Factura_linea and
        ' _Moneda objects with the original.
        Return CType(MemberwiseClone(), factura_linea_precio)
    End Function

End Class
