Public Class centro_costo
    Inherits EntidadBase

End Class
