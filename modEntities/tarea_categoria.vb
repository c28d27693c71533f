''' <summary>A category of tasks, within a group.</summary>
Public Class tarea_categoria
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property grupo As String

    ''' <summary>The id of the category <paramref name="nombre"/> of <paramref name="grupo"/>, created when it does not exist.</summary>
    Public Shared Function getTareaCategoriaId(nombre As String, grupo As String) As Integer
        Dim v = Escalar("SELECT id FROM tarea_categoria WHERE nombre = @n AND grupo = @g ORDER BY id LIMIT 1", Nothing, Nothing, "@n", nombre, "@g", grupo)
        If v IsNot Nothing Then Return CInt(v)
        Dim c As New tarea_categoria With {.nombre = nombre, .grupo = grupo}
        Return c.Insert(Nothing, Nothing)
    End Function

End Class
