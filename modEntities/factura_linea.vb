Public Class factura_linea
    Inherits EntidadBase

End Class
