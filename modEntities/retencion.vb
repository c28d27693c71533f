''' <summary>A tax withholding (IIBB of a province...): its account and the payment form it is settled with.</summary>
Public Class retencion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    Public Property provincia_id As Integer
    Public Property cuenta_id As Integer
    Public Property forma_pago_id As Integer
    Public Property adicionales As String = ""

    Private _Forma_pago As forma_pago
    Public Property Forma_pago As forma_pago
        Get
            Return Adic.Relacion(_Forma_pago, forma_pago_id)
        End Get
        Set(value As forma_pago)
            _Forma_pago = value
        End Set
    End Property

    ''' <summary>A withholding certificate is printed when the withholding is made.</summary>
    <NoColumna> Public Property vImprimirComprobanteAdic As Boolean
        Get
            Return Adic.LeerBoolean(adicionales, "imprimir_comprobante", False)
        End Get
        Set(value As Boolean)
            adicionales = Adic.Escribir(adicionales, "imprimir_comprobante", value)
        End Set
    End Property

End Class
