''' <summary>A payment of an invoice (tax payments and sales), in one payment form, with its form-specific detail.</summary>
Public Class pago
    Inherits EntidadBase

    ''' <summary>
    ''' Key that each detail property below matches against its child table's pago_id column through
    ''' Navegacion.UnoPor.
    ''' </summary>
    Public Property id As Integer
    Public Property factura_id As Integer
    Public Property proceso_id As Integer
    Public Property forma_pago_id As Integer
    Public Property importe As Decimal
    ''' <summary>True when the payment is change handed back.</summary>
    Public Property vuelto As Boolean
    ''' <summary>When it falls due (current account payments).</summary>
    Public Property vencimiento As Date

    ''' <summary>The banknotes handed over in this payment (cash).</summary>
    <NoColumna> Public Property v_lst_Billete As New List(Of billete)

    Private _Forma_pago As forma_pago
    ''' <summary>
    ''' Key field kept beside the cached payment form and handed to Navegacion.Uno together with
    ''' that cache and forma_pago_id; the setter puts -1 here.
    ''' </summary>
    Private _Forma_pago_k As Integer
    Public Property Forma_pago As forma_pago
        Get
            Return Navegacion.Uno(_Forma_pago, _Forma_pago_k, forma_pago_id)
        End Get
        Set(value As forma_pago)
            ' Assigning stores the object and sets the key field to -1, a value that no positive
            ' forma_pago_id equals.
            _Forma_pago = value : _Forma_pago_k = -1
        End Set
    End Property

    ''' <summary>
    ''' The detail properties from here down share one shape: the getter looks the row up by reverse
    ''' key, pago_id equal to this payment's id, and the setter only replaces the cached object,
    ''' with no key field beside it.
    ''' </summary>
    Private _ChequeMovimiento As cheque_movimiento
    Public Property ChequeMovimiento As cheque_movimiento
        Get
            ' The lookup uses whatever id holds at the moment of the read, so it depends on id
            ' being set before the detail is first read.
            Return Navegacion.UnoPor(_ChequeMovimiento, "pago_id", id)
        End Get
        Set(value As cheque_movimiento)
            _ChequeMovimiento = value
        End Set
    End Property

    Private _PagoTarjeta As pago_tarjeta
    Public Property PagoTarjeta As pago_tarjeta
        Get
            Return Navegacion.UnoPor(_PagoTarjeta, "pago_id", id)
        End Get
        Set(value As pago_tarjeta)
            _PagoTarjeta = value
        End Set
    End Property

    Private _PagoCtaCte As pago_cta_cte
    Public Property PagoCtaCte As pago_cta_cte
        Get
            Return Navegacion.UnoPor(_PagoCtaCte, "pago_id", id)
        End Get
        Set(value As pago_cta_cte)
            _PagoCtaCte = value
        End Set
    End Property

    Private _PagoVale As pago_vale
    Public Property PagoVale As pago_vale
        Get
            Return Navegacion.UnoPor(_PagoVale, "pago_id", id)
        End Get
        Set(value As pago_vale)
            _PagoVale = value
        End Set
    End Property

    Private _PagoRetencion As pago_retencion
    Public Property PagoRetencion As pago_retencion
        Get
            Return Navegacion.UnoPor(_PagoRetencion, "pago_id", id)
        End Get
        Set(value As pago_retencion)
            _PagoRetencion = value
        End Set
    End Property

    Private _PagoDigital As pago_digital
    Public Property PagoDigital As pago_digital
        Get
            Return Navegacion.UnoPor(_PagoDigital, "pago_id", id)
        End Get
        Set(value As pago_digital)
            _PagoDigital = value
        End Set
    End Property

    Private _PagoCuenta As pago_cuenta
    Public Property PagoCuenta As pago_cuenta
        Get
            Return Navegacion.UnoPor(_PagoCuenta, "pago_id", id)
        End Get
        Set(value As pago_cuenta)
            _PagoCuenta = value
        End Set
    End Property

End Class
