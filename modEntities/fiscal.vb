''' <summary>A fiscal printer: its point of sale and brand (EPSON_TICKET, ...).</summary>
Public Class fiscal
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pto_vta_id As Integer
    Public Property marca As String = ""

End Class
