''' <summary>A kind of credit/debit note (bank debit, cheque rejection...) and its account.</summary>
Public Class cred_deb_tipo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>To whom it applies (CLIENTE, PROVEEDOR...).</summary>
    Public Property aplicable As String = ""
    ''' <summary>CREDITO or DEBITO.</summary>
    Public Property tipo_nota As String = ""
    Public Property tipo As String = ""
    Public Property cuenta_id As Integer
    Public Property tiene_gastos As Boolean

    Private _Cuenta As cuenta
    Public Property Cuenta As cuenta
        Get
            Return Adic.Relacion(_Cuenta, cuenta_id)
        End Get
        Set(value As cuenta)
            _Cuenta = value
        End Set
    End Property

End Class
