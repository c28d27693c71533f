''' <summary>A batch of vouchers of a fiscal printer.</summary>
Public Class fiscal_lote
    Inherits EntidadBase

    Public Property id As Integer
    Public Property fiscal_id As Integer

End Class
