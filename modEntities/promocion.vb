''' <summary>A promotion: a discount that its lines give on products.</summary>
Public Class promocion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>Who it applies to, e.g. "CLIENTE CATEGORIA".</summary>
    Public Property aplicable As String = ""
    Public Property empresa_id As Integer
    Public Property fecha_baja As Nullable(Of Date)

    ''' <summary>Promotions in force that apply to client categories, of the session company or of none.</summary>
    Public Shared Function FillListAplicableCliente_categoria(conn As MySqlConnection) As List(Of promocion)
        Return Listar(Of promocion)("SELECT * FROM promocion WHERE aplicable = @a AND fecha_baja IS NULL AND (empresa_id = @e OR empresa_id = 0) ORDER BY descripcion",
                                    conn, "@a", "CLIENTE CATEGORIA", "@e", ClsVariablesSesion.Instancia.Empresa.id)
    End Function

End Class
