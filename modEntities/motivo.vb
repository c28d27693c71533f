''' <summary>A reason (of a communication, a void...).</summary>
Public Class motivo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property padre_id As Integer
    Public Property tipo As String

    ''' <summary>The id of the reason named <paramref name="nombre"/> (and of the parent / type given, when given); 0 when there is none.</summary>
    Public Shared Function getMotivoId(nombre As String, Optional padre_id As Integer = 0, Optional tipo As String = "") As Integer
        Dim v = Escalar("SELECT id FROM motivo WHERE nombre = @n AND (@p = 0 OR padre_id = @p) AND (@t = '' OR tipo = @t) ORDER BY id LIMIT 1",
                        Nothing, Nothing, "@n", nombre, "@p", padre_id, "@t", If(tipo, ""))
        Return If(v Is Nothing, 0, CInt(v))
    End Function

End Class
