Public Class promocion_linea
    Inherits EntidadBase

End Class
