Public Class cuenta
    Inherits EntidadBase

End Class
