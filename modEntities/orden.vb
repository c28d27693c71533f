Public Class orden
    Inherits EntidadBase

End Class
