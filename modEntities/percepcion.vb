''' <summary>A tax perception (IIBB of a province) of a rubro.</summary>
Public Class percepcion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    Public Property rubro As String = ""
    Public Property provincia_id As Integer

    ''' <summary>The tax and its rubro, as lists show a perception.</summary>
    Public ReadOnly Property vDescripcionImpuestoRubro As String
        Get
            Return nombre & If(String.IsNullOrWhiteSpace(rubro), "", " - " & rubro)
        End Get
    End Property

End Class
