Public Class percepcion
    Inherits EntidadBase

End Class
