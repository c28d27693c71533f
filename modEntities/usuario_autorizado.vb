''' <summary>
''' An authorisation (a named action, such as "MODIFICAR ORDEN DE COMPRA") granted to a user. The row
''' with usuario_id 0 describes the authorisation; it is created the first time the code asks for it.
''' </summary>
Public Class usuario_autorizado
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property descripcion As String
    Public Property usuario_id As Integer

    Public Shared Function EstaAutorizado(nombre As String, usuario_id As Integer) As Boolean
        Return EstaAutorizado(nombre, "", usuario_id)
    End Function

    ''' <summary>
    ''' Whether the user (the session's user for 0) holds the authorisation <paramref name="nombre"/>.
    ''' </summary>
    Public Shared Function EstaAutorizado(nombre As String, descripcion As String, usuario_id As Integer) As Boolean
        If usuario_id = 0 Then usuario_id = ClsVariablesSesion.Instancia.Usuario.id
        If Escalar("SELECT id FROM usuario_autorizado WHERE nombre = @n AND usuario_id = 0", Nothing, Nothing, "@n", nombre) Is Nothing Then
            Dim def As New usuario_autorizado With {.nombre = nombre, .descripcion = descripcion, .usuario_id = 0}
            def.Insert(Nothing, Nothing)
        End If
        Return Escalar("SELECT id FROM usuario_autorizado WHERE nombre = @n AND usuario_id = @u", Nothing, Nothing, "@n", nombre, "@u", usuario_id) IsNot Nothing
    End Function

End Class
