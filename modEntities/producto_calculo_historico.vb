Public Class producto_calculo_historico
    Inherits EntidadBase

End Class
