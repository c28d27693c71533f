Public Class entidad
    Inherits EntidadBase

End Class
