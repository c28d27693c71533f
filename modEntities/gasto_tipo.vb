Public Class gasto_tipo
    Inherits EntidadBase

End Class
