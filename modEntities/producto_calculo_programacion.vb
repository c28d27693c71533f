Public Class producto_calculo_programacion
    Inherits EntidadBase

End Class
