''' <summary>Relation of a product with a model.</summary>
Public Class producto_modelo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property modelo_id As Integer

End Class
