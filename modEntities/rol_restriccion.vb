''' <summary>A section (tab, panel) of a screen that a role may not see.</summary>
Public Class rol_restriccion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property rol_id As Integer
    Public Property formulario As String
    Public Property seccion As String

    ''' <summary>Whether the session user's role has the section <paramref name="nombreSeccion"/> of the screen restricted.</summary>
    Public Shared Function SeccionRestringida(nombreForm As String, nombreSeccion As String) As Boolean
        Return Escalar("SELECT id FROM rol_restriccion WHERE rol_id = @r AND formulario = @f AND seccion = @s LIMIT 1", Nothing, Nothing,
                       "@r", ClsVariablesSesion.Instancia.Usuario.rol_id, "@f", nombreForm, "@s", nombreSeccion) IsNot Nothing
    End Function

End Class
