''' <summary>A characteristic that can be given to an entity (e.g. tipo "PAGO PROVEEDOR", "PAGO PENDIENTE").</summary>
Public Class caracteristica
    Inherits EntidadBase

    Public Property id As Integer
    Public Property tipo As String = ""
    Public Property descripcion As String = ""
    Public Property fecha_baja As Nullable(Of Date)

End Class
