Public Class billete
    Inherits EntidadBase

End Class
