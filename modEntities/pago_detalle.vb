''' <summary>A planned payment (instalment) of an invoice: form, amount and due date.</summary>
Public Class pago_detalle
    Inherits EntidadBase

    Public Property id As Integer
    Public Property factura_id As Integer
    Public Property forma_pago_id As Integer
    Public Property cuota As Integer
    Public Property importe As Decimal
    Public Property vencimiento As Date

    Private _Forma_pago As forma_pago
    Private _Forma_pago_k As Integer
    Public Property Forma_pago As forma_pago
        Get
            Return Navegacion.Uno(_Forma_pago, _Forma_pago_k, forma_pago_id)
        End Get
        Set(value As forma_pago)
            ' Same pattern as the payment's Forma_pago: setting stores the object and marks the
            ' key field -1, and the getter hands the cache, key field and forma_pago_id to
            ' Navegacion.Uno.
            _Forma_pago = value : _Forma_pago_k = -1
        End Set
    End Property

End Class
