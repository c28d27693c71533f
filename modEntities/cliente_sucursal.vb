Public Class cliente_sucursal
    Inherits EntidadBase

End Class
