''' <summary>A user of the system; a user is an entity (its id is the entity's).</summary>
Public Class usuario
    Inherits entidad

    Public Property login As String
    Public Property rol_id As Integer
    Public Property sucursal_id As Integer

    Public Function FillByUsuario(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
