Public Class gasto_linea
    Inherits EntidadBase

End Class
