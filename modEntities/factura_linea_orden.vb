Public Class factura_linea_orden
    Inherits EntidadBase

End Class
