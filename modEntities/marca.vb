Public Class marca
    Inherits EntidadBase

End Class
