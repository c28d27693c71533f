Public Class promocion
    Inherits EntidadBase

End Class
