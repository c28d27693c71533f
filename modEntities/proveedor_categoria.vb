''' <summary>A category of suppliers; categories form a tree through padre_id.</summary>
Public Class proveedor_categoria
    Inherits EntidadBase

    Public Property id As Integer
    Public Property categoria As String
    Public Property padre_id As Integer

End Class
