Public Class mesa_entrada_linea
    Inherits EntidadBase

End Class
