Public Class provincia
    Inherits EntidadBase

End Class
