Public Class rubro
    Inherits EntidadBase

End Class
