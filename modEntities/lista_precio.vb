''' <summary>A price list. A list that depends on another takes the components it lacks from that one.</summary>
Public Class lista_precio
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>The base list this one derives from; 0 for a root list.</summary>
    Public Property lista_precio_depende_id As Integer
    Public Property fecha_baja As Nullable(Of Date)
    ''' <summary>Position of the list when lists are shown.</summary>
    Public Property orden As Integer

    ''' <summary>The list's name, as the screens show it (DisplayMember "nombre").</summary>
    Public ReadOnly Property nombre As String
        Get
            Return descripcion
        End Get
    End Property

    Public ReadOnly Property vBaja As Boolean
        Get
            Return fecha_baja.HasValue
        End Get
    End Property

    Public Function FillBylista_precio(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

    ''' <summary>
    ''' The list and the lists it depends on, nearest first. Example: 3 depends on 2 and 2 on 1
    ''' gives 3, 2, 1. A loop in the data stops at the first repeated id.
    ''' </summary>
    Public Shared Function CadenaDependencia(listaId As Integer, conn As MySqlConnection) As List(Of Integer)
        Dim cadena As New List(Of Integer)
        Dim actual = listaId
        While actual > 0 AndAlso Not cadena.Contains(actual)
            cadena.Add(actual)
            Dim dep = Escalar("SELECT lista_precio_depende_id FROM lista_precio WHERE id = @id", conn, Nothing, "@id", actual)
            actual = If(dep Is Nothing, 0, CInt(dep))
        End While
        Return cadena
    End Function

End Class
