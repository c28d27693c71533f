Public Class movimiento
    Inherits EntidadBase

End Class
