''' <summary>
''' A locality with postal code in a province; Provincia resolves through Adic.Relacion from the
''' cached field and provincia_id, and setting it leaves provincia_id unchanged.
''' </summary>
Public Class localidad
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property provincia_id As Integer
    Public Property codigo_postal As String

    Private _Provincia As provincia
    Public Property Provincia As provincia
        Get
            Return Adic.Relacion(_Provincia, provincia_id)
        End Get
        Set(value As provincia)
            _Provincia = value
        End Set
    End Property

End Class
