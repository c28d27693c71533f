Public Class remito_linea
    Inherits EntidadBase

End Class
