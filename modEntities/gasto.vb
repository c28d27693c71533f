Public Class gasto
    Inherits EntidadBase

End Class
