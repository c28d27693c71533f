Public Class ordencompra_linea
    Inherits EntidadBase

End Class
