Public Class impuesto
    Inherits EntidadBase

End Class
