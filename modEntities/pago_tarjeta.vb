''' <summary>The card detail of an invoice payment: coupon date, batch, and the card payment it refers to.</summary>
Public Class pago_tarjeta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_id As Integer
    ''' <summary>The card payment this one refers to (0: none).</summary>
    Public Property pago_tarjeta_id As Integer
    Public Property fecha As Date
    Public Property vencimiento As Date
    ''' <summary>Days from the coupon date until the card pays it.</summary>
    Public Property dias_cobro As Integer
    Public Property lote_id As Integer
    ''' <summary>The batch number.</summary>
    Public Property lote As Integer

    ''' <summary>When the card pays the coupon.</summary>
    Public ReadOnly Property FechadeCobro As Date
        Get
            Return fecha.AddDays(dias_cobro)
        End Get
    End Property

    Private _Lote_ As modEntities.lote
    Private _Lote__k As Integer
    Public Property Lote_ As modEntities.lote
        Get
            Return Navegacion.Uno(_Lote_, _Lote__k, lote_id)
        End Get
        Set(value As modEntities.lote)
            _Lote_ = value : _Lote__k = -1
        End Set
    End Property

    Private _Pago_Tarjeta As pago_tarjeta
    Private _Pago_Tarjeta_k As Integer
    Public Property Pago_Tarjeta As pago_tarjeta
        Get
            Return Navegacion.Uno(_Pago_Tarjeta, _Pago_Tarjeta_k, pago_tarjeta_id)
        End Get
        Set(value As pago_tarjeta)
            _Pago_Tarjeta = value : _Pago_Tarjeta_k = -1
        End Set
    End Property

    Private _lst_MovimientoComprobante As List(Of movimiento_comprobante)
    Public Property lst_MovimientoComprobante As List(Of movimiento_comprobante)
        Get
            Return Navegacion.Hijos(_lst_MovimientoComprobante, "pago_tarjeta_id", id)
        End Get
        Set(value As List(Of movimiento_comprobante))
            _lst_MovimientoComprobante = value
        End Set
    End Property

    Private _lst_TarjetaCuponGastos As List(Of tarjeta_cupon_gastos)
    Public Property lst_TarjetaCuponGastos As List(Of tarjeta_cupon_gastos)
        Get
            Return Navegacion.Hijos(_lst_TarjetaCuponGastos, "pago_tarjeta_id", id)
        End Get
        Set(value As List(Of tarjeta_cupon_gastos))
            _lst_TarjetaCuponGastos = value
        End Set
    End Property

End Class
