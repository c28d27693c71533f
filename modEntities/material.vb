Public Class material
    Inherits EntidadBase

End Class
