Public Class empresa
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property cuit As String
    Public Property condicion_iva As String

    Public Function FillByempresa(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
