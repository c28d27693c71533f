Public Class pago
    Inherits EntidadBase

End Class
