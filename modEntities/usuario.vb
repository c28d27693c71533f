Public Class usuario
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property apellido As String

    ''' <summary>Surname and name, as lists show a user.</summary>
    Public ReadOnly Property AyN As String
        Get
            Return Trim(apellido & " " & nombre)
        End Get
    End Property

    Public Function FillByUsuario(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
