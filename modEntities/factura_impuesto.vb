Public Class factura_impuesto
    Inherits EntidadBase

End Class
