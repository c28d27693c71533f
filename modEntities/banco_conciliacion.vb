''' <summary>A journal entry matched against the bank statement.</summary>
Public Class banco_conciliacion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property libro_diario_id As Integer
    Public Property banco_sucursal_cuenta_id As Integer
    Public Property fecha As Date
    Public Property usuario_id As Integer

End Class
