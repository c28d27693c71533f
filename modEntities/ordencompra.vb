Public Class ordencompra
    Inherits EntidadBase

End Class
