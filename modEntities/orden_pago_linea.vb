Public Class orden_pago_linea
    Inherits EntidadBase

End Class
