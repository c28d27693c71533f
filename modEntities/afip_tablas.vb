Public Class afip_tablas
    Inherits EntidadBase

End Class
