''' <summary>A bank account of the company and the supplier (the bank) it belongs to.</summary>
Public Class ClsBanco
    Inherits ClsMain

    Private _BancoSucursalCuenta As banco_sucursal_cuenta
    Public Property BancoSucursalCuenta As banco_sucursal_cuenta
        Get
            ' Never returns Nothing: the first read creates an empty account, and after setting
            ' Nothing the next read creates a fresh one.
            If _BancoSucursalCuenta Is Nothing Then _BancoSucursalCuenta = New banco_sucursal_cuenta
            Return _BancoSucursalCuenta
        End Get
        Set(value As banco_sucursal_cuenta)
            _BancoSucursalCuenta = value
        End Set
    End Property

    Private _Proveedor As proveedor
    Public Property Proveedor As proveedor
        Get
            ' Same lazy rule for the supplier: a blank proveedor appears on first read.
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

End Class
