Public Class retencion
    Inherits EntidadBase

End Class
