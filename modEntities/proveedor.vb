Public Class proveedor
    Inherits EntidadBase

End Class
