''' <summary>A warehouse assigned to an entity (where a supplier's or client's goods are kept).</summary>
Public Class deposito_entidad
    Inherits EntidadBase

    Public Property id As Integer
    Public Property entidad_id As Integer
    Public Property deposito_id As Integer
    Public Property baja As Date

    Private _Deposito As deposito
    Public Property Deposito As deposito
        Get
            Return Adic.Relacion(_Deposito, deposito_id)
        End Get
        Set(value As deposito)
            _Deposito = value
        End Set
    End Property

End Class
