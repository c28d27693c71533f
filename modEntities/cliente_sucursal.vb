''' <summary>A branch (delivery point) of a client or supplier entity.</summary>
Public Class cliente_sucursal
    Inherits EntidadBase

    Public Property id As Integer
    Public Property entidad_id As Integer
    Public Property nombre As String
    Public Property direccion As String
    Public Property localidad_id As Integer

End Class
