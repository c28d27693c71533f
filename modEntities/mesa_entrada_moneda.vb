Public Class mesa_entrada_moneda
    Inherits EntidadBase

End Class
