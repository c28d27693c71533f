Public Class pago_prov
    Inherits EntidadBase

End Class
