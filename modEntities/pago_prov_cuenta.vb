''' <summary>The bank side of a supplier payment by transfer or deposit: which company account, when, the reference.</summary>
Public Class pago_prov_cuenta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_prov_id As Integer
    Public Property banco_sucursal_cuenta_id As Integer
    ''' <summary>The supplier's bank account it went to.</summary>
    Public Property entidad_cuenta_id As Integer
    ''' <summary>The account payment it pays into (cross transfers).</summary>
    Public Property pago_cuenta_id As Integer
    Public Property usuario_id As Integer
    Public Property fechahora As Date
    Public Property nro_referencia As String = ""

    Private _Banco_sucursal_cuenta As banco_sucursal_cuenta
    Private _Banco_sucursal_cuenta_k As Integer
    Public Property Banco_sucursal_cuenta As banco_sucursal_cuenta
        Get
            Return Navegacion.Uno(_Banco_sucursal_cuenta, _Banco_sucursal_cuenta_k, banco_sucursal_cuenta_id)
        End Get
        Set(value As banco_sucursal_cuenta)
            _Banco_sucursal_cuenta = value : _Banco_sucursal_cuenta_k = -1
        End Set
    End Property

End Class
