Public Class trabajo_precio
    Inherits EntidadBase

End Class
