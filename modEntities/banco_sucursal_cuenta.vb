Public Class banco_sucursal_cuenta
    Inherits EntidadBase

End Class
