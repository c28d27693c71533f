Public Class factura_extra
    Inherits EntidadBase

End Class
