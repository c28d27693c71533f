''' <summary>A cost centre; it is an entity too (its name is the entity's surname).</summary>
Public Class centro_costo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String

    ''' <summary>The cost centre's name, as lists show it.</summary>
    Public ReadOnly Property descripcion As String
        Get
            Return nombre
        End Get
    End Property
    Public Property entidad_id As Integer

    Private _Entidad As entidad
    Public Property Entidad As entidad
        Get
            Return Adic.Relacion(_Entidad, entidad_id)
        End Get
        Set(value As entidad)
            _Entidad = value
        End Set
    End Property

End Class
