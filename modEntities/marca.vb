Public Class marca
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>What the brand is of: "PRODUCTO", "VEHICULO", ...</summary>
    Public Property pertenece As String = ""

    Public Function FillBymarca(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
