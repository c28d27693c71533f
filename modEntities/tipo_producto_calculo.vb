Public Class tipo_producto_calculo
    Inherits EntidadBase

End Class
