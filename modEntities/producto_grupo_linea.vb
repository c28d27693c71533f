Public Class producto_grupo_linea
    Inherits EntidadBase

End Class
