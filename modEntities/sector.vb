Public Class sector
    Inherits EntidadBase

End Class
