''' <summary>A journal entry (libro_diario) excluded from, or placed in, a month's VAT book.</summary>
Public Class libro_iva_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property libro_iva_id As Integer
    Public Property libro_diario_id As Integer
    Public Property usuario_id As Integer
    Public Property fechahora As Date
    Public Property excluir As Boolean

End Class
