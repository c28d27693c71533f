Public Class orden_pago_retencion
    Inherits EntidadBase

End Class
