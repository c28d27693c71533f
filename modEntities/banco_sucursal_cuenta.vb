''' <summary>A bank account of a bank branch, posted on its ledger account.</summary>
Public Class banco_sucursal_cuenta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property banco_sucursal_id As Integer
    Public Property cuenta_id As Integer
    Public Property nro_cuenta As String = ""
    Public Property cbu As String = ""
    Public Property moneda_id As Integer
    Public Property empresa_id As Integer
    ''' <summary>When it was closed (1900-01-01: open).</summary>
    Public Property baja As Date = New Date(1900, 1, 1)

    Public Function FillBybanco_sucursal_cuenta(id As Integer, conn As MySqlConnection) As Boolean
        ' Loads through Cargar with no explicit transaction; False when no account has that id.
        Return Cargar(id, conn)
    End Function

    Private _Cuenta As cuenta
    Private _Cuenta_k As Integer
    Public Property Cuenta As cuenta
        Get
            ' Cuenta and Banco_sucursal follow one pattern: the getter hands cache, marker and key
            ' to Navegacion.Uno, and the setter stores the object with marker -1.
            Return Navegacion.Uno(_Cuenta, _Cuenta_k, cuenta_id)
        End Get
        Set(value As cuenta)
            _Cuenta = value : _Cuenta_k = -1
        End Set
    End Property

    Private _Banco_sucursal As banco_sucursal
    Private _Banco_sucursal_k As Integer
    Public Property Banco_sucursal As banco_sucursal
        Get
            Return Navegacion.Uno(_Banco_sucursal, _Banco_sucursal_k, banco_sucursal_id)
        End Get
        Set(value As banco_sucursal)
            _Banco_sucursal = value : _Banco_sucursal_k = -1
        End Set
    End Property

    ''' <summary>Account number and ledger account, as lists show it.</summary>
    Public ReadOnly Property v_Descripcion As String
        Get
            ' Goes through the Cuenta property; Trim removes the leading space when nro_cuenta is
            ' empty or the trailing one when the description is.
            Return Trim(nro_cuenta & " " & Cuenta.descripcion)
        End Get
    End Property

    ''' <summary>Bank branch, account number and ledger account.</summary>
    Public ReadOnly Property v_DescripcionLarga As String
        Get
            ' Joins the branch's v_Descripcion (bank and branch names) with this account's number
            ' and ledger account in one line.
            Return Trim(Banco_sucursal.v_Descripcion & " " & v_Descripcion)
        End Get
    End Property

End Class
