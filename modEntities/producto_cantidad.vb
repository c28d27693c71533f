Public Class producto_cantidad
    Inherits EntidadBase

End Class
