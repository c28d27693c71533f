Public Class producto_stk
    Inherits EntidadBase

End Class
