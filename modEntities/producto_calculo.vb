Public Class producto_calculo
    Inherits EntidadBase

End Class
