''' <summary>A payment form enabled at a branch.</summary>
Public Class forma_pago_sucursal
    Inherits EntidadBase

    Public Property id As Integer
    Public Property forma_pago_id As Integer
    Public Property sucursal_id As Integer

End Class
