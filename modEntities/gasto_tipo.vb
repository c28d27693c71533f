''' <summary>A kind of expense, with its account and cost centre.</summary>
Public Class gasto_tipo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String
    Public Property centro_costo_id As Integer
    Public Property cuenta_id As Integer
    Public Property pertenece As String
    Public Property baja As Boolean

    ''' <summary>
    ''' Holds the account set through Cuenta; the getter passes it, with cuenta_id, to Adic.Relacion
    ''' and returns what that gives.
    ''' </summary>
    Private _Cuenta As cuenta
    Public Property Cuenta As cuenta
        Get
            Return Adic.Relacion(_Cuenta, cuenta_id)
        End Get
        Set(value As cuenta)
            _Cuenta = value
        End Set
    End Property

    Public ReadOnly Property Cuenta_Descripcion As String
        Get
            ' Reads through the Cuenta getter, so the description is of whatever account
            ' Adic.Relacion returns.
            Return Cuenta.descripcion
        End Get
    End Property

End Class
