Public Class factura_linea_precio
    Inherits EntidadBase

End Class
