Public Class formulario_configuracion
    Inherits EntidadBase

End Class
