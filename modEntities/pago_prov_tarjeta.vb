Public Class pago_prov_tarjeta
    Inherits EntidadBase

End Class
