Public Class mesa_entrada
    Inherits EntidadBase

End Class
