''' <summary>
''' A province row: its name, country id and codigo_afip number.
''' </summary>
Public Class provincia
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property pais_id As Integer
    Public Property codigo_afip As Integer

End Class
