Public Class proveedor_categoria
    Inherits EntidadBase

End Class
