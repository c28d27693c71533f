Public Class fiscal
    Inherits EntidadBase

End Class
