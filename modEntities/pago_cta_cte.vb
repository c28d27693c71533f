''' <summary>An invoice payment left on current account.</summary>
Public Class pago_cta_cte
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_id As Integer

End Class
