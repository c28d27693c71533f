Public Class sucursal
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property nro As Integer
    Public Property empresa_id As Integer
    Public Property entidad_id As Integer
    Public Property localidad_id As Integer

    Public Function FillBysucursal(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
