Public Class lista_precio
    Inherits EntidadBase

End Class
