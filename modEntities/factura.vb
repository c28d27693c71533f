Public Class factura
    Inherits EntidadBase

End Class
