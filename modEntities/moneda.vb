Public Class moneda
    Inherits EntidadBase

End Class
