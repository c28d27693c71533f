''' <summary>A perception the card company applies to coupons.</summary>
Public Class tarjeta_percepcion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    Public Property alicuota As Decimal

End Class
