''' <summary>An extra amount of an invoice in another currency.</summary>
Public Class factura_extra
    Inherits EntidadBase

    Public Property id As Integer
    Public Property factura_id As Integer
    Public Property moneda_id As Integer
    Public Property importe As Decimal

    Private _Moneda As moneda
    Public Property Moneda As moneda
        Get
            Return Adic.Relacion(_Moneda, moneda_id)
        End Get
        Set(value As moneda)
            _Moneda = value
        End Set
    End Property

    ''' <summary>The currency's name, as the extras grid shows it.</summary>
    Public ReadOnly Property v_Moneda As String
        Get
            Return If(Moneda.nombre, "")
        End Get
    End Property

    ''' <summary>The amount in pesos at the current rate.</summary>
    Public ReadOnly Property v_ImportePeso As Decimal
        Get
            Return If(moneda_id <= 1, importe, Moneda.Cotizar(importe))
        End Get
    End Property

    ''' <summary>The amount in pesos at the rate of fecha.</summary>
    Public Function v_ImportePesoAFecha(fecha As Date) As Decimal
        Return If(moneda_id <= 1, importe, Moneda.CotizarAFecha(importe, fecha))
    End Function

End Class
