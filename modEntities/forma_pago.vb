Public Class forma_pago
    Inherits EntidadBase

End Class
