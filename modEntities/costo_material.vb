Public Class costo_material
    Inherits EntidadBase

End Class
