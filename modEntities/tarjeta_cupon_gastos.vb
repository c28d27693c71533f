''' <summary>A charge the card company takes from a coupon (fee, perception).</summary>
Public Class tarjeta_cupon_gastos
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_tarjeta_id As Integer
    Public Property tarjeta_percepcion_id As Integer
    Public Property importe As Decimal

    Private _Tarjeta_Percepcion As tarjeta_percepcion
    ''' <summary>
    ''' This key slot sits beside the cached object and is passed to Navegacion.Uno with
    ''' tarjeta_percepcion_id.
    ''' </summary>
    Private _Tarjeta_Percepcion_k As Integer
    Public Property Tarjeta_Percepcion As tarjeta_percepcion
        Get
            Return Navegacion.Uno(_Tarjeta_Percepcion, _Tarjeta_Percepcion_k, tarjeta_percepcion_id)
        End Get
        Set(value As tarjeta_percepcion)
            ' Assigning an object directly marks the key slot with -1.
            _Tarjeta_Percepcion = value : _Tarjeta_Percepcion_k = -1
        End Set
    End Property

End Class
