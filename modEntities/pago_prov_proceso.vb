Public Class pago_prov_proceso
    Inherits EntidadBase

End Class
