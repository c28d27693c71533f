''' <summary>A communication with an entity (a thread of comunicacion_linea rows).</summary>
Public Class comunicacion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property entidad_id As Integer
    Public Property asunto As String
    Public Property fechahora As Date
    Public Property usuario_id As Integer
    Public Property estado As String

    Private _lst_ComunicacionLinea As List(Of comunicacion_linea)
    ''' <summary>
    ''' The child lines are those whose comunicacion_id equals id, got through Adic.Hijos from the
    ''' cached list field. Setting the property replaces that cached list.
    ''' </summary>
    Public Property lst_ComunicacionLinea As List(Of comunicacion_linea)
        Get
            Return Adic.Hijos(_lst_ComunicacionLinea, "comunicacion_id", id)
        End Get
        Set(value As List(Of comunicacion_linea))
            _lst_ComunicacionLinea = value
        End Set
    End Property

End Class
