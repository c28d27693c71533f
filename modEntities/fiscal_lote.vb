Public Class fiscal_lote
    Inherits EntidadBase

End Class
