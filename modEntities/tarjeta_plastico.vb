''' <summary>A company credit card (plastic) of a bank account, with its closing and due days.</summary>
Public Class tarjeta_plastico
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>Last digits of the card number.</summary>
    Public Property nro As String = ""
    Public Property banco_sucursal_cuenta_id As Integer
    Public Property dia_cierre As Integer
    Public Property dia_vencimiento As Integer
    Public Property activo As Boolean = True

    ''' <summary>Number and description, as lists show a card.</summary>
    Public ReadOnly Property vNroDescripcion As String
        Get
            Return Trim(If(String.IsNullOrEmpty(nro), "", nro & " - ") & descripcion)
        End Get
    End Property

    Private _BancoSucursalCuenta As banco_sucursal_cuenta
    Private _BancoSucursalCuenta_k As Integer
    Public Property BancoSucursalCuenta As banco_sucursal_cuenta
        Get
            Return Navegacion.Uno(_BancoSucursalCuenta, _BancoSucursalCuenta_k, banco_sucursal_cuenta_id)
        End Get
        Set(value As banco_sucursal_cuenta)
            _BancoSucursalCuenta = value : _BancoSucursalCuenta_k = -1
        End Set
    End Property

End Class
