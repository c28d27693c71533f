Public Class proceso
    Inherits EntidadBase

End Class
