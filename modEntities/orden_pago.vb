Public Class orden_pago
    Inherits EntidadBase

End Class
