''' <summary>A batch (closing) of card vouchers of a POS terminal.</summary>
Public Class lote
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nro_lote As Integer
    Public Property posnet_id As Integer
    Public Property fecha As Date

End Class
