Public Class comunicacion
    Inherits EntidadBase

End Class
