''' <summary>A movement of a payment voucher (card, voucher, account payment) in a till.</summary>
Public Class movimiento_comprobante
    Inherits EntidadBase

    Public Property id As Integer
    Public Property fechahora As Date
    Public Property pago_tarjeta_id As Integer
    Public Property pago_vale_id As Integer
    Public Property pago_cuenta_id As Integer
    Public Property sucursal_id As Integer
    Public Property usuario_id As Integer
    Public Property movimiento_estado_id As Integer
    Public Property proceso_id As Integer
    Public Property caja_operacion_id As Integer

End Class
