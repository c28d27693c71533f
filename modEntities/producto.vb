Public Class producto
    Inherits EntidadBase

End Class
