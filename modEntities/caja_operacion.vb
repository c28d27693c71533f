''' <summary>An opening of a cash box: what is done while it is open belongs to it.</summary>
Public Class caja_operacion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property caja_id As Integer
    Public Property sucursal_id As Integer
    Public Property usuario_id As Integer
    Public Property apertura As Date
    Public Property cierre As Date

End Class
