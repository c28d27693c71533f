''' <summary>The bank side of an invoice payment by transfer: the company account, and the payment order a cross transfer settles.</summary>
Public Class pago_cuenta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_id As Integer
    Public Property banco_sucursal_cuenta_id As Integer
    Public Property orden_pago_id As Integer

    Private _OrdenPago As orden_pago
    Public Property OrdenPago As orden_pago
        Get
            If _OrdenPago Is Nothing Then
                _OrdenPago = New orden_pago
                If orden_pago_id > 0 Then _OrdenPago.FillByorden_pago(orden_pago_id, Nothing)
            End If
            Return _OrdenPago
        End Get
        Set(value As orden_pago)
            _OrdenPago = value
        End Set
    End Property

End Class
