Public Class pago_detalle
    Inherits EntidadBase

End Class
