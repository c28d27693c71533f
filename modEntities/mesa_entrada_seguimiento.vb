Public Class mesa_entrada_seguimiento
    Inherits EntidadBase

End Class
