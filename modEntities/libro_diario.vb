Public Class libro_diario
    Inherits EntidadBase

End Class
