Public Class cheque
    Inherits EntidadBase

End Class
