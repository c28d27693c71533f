''' <summary>Membership of a product in a producto_grupo.</summary>
Public Class producto_grupo_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_grupo_id As Integer
    Public Property producto_id As Integer
    Public Property activo As Boolean = True

    ''' <summary>Not stored: the component types in which this product differs from its group.</summary>
    Public Property npDifEnComponetesCostos As List(Of String)

    Private _Producto_grupo As producto_grupo
    Public Property Producto_grupo As producto_grupo
        Get
            If _Producto_grupo Is Nothing Then
                _Producto_grupo = New producto_grupo
                If producto_grupo_id > 0 Then _Producto_grupo.Cargar(producto_grupo_id, Nothing)
            End If
            Return _Producto_grupo
        End Get
        Set(value As producto_grupo)
            _Producto_grupo = value
        End Set
    End Property

    ''' <summary>
    ''' Group lines filtered by groups and/or products (Nothing or empty: no filter on that).
    ''' Only active lines unless incluirInactivas.
    ''' </summary>
    Public Shared Function FillListByParameters(conn As MySqlConnection, lstGrupoIds As List(Of Integer), lstProductoIds As List(Of Integer), Optional grupoNombre As String = "", Optional incluirInactivas As Boolean = False) As List(Of producto_grupo_linea)
        Dim sql = "SELECT l.* FROM producto_grupo_linea l JOIN producto_grupo g ON g.id = l.producto_grupo_id WHERE 1 = 1"
        Dim pars As New List(Of Object)
        If lstGrupoIds IsNot Nothing AndAlso lstGrupoIds.Any Then sql &= " AND l.producto_grupo_id IN (" & producto.ListaIn("@g", lstGrupoIds, pars) & ")"
        If lstProductoIds IsNot Nothing AndAlso lstProductoIds.Any Then sql &= " AND l.producto_id IN (" & producto.ListaIn("@p", lstProductoIds, pars) & ")"
        If grupoNombre <> "" Then
            sql &= " AND g.nombre = @n"
            pars.Add("@n") : pars.Add(grupoNombre)
        End If
        If Not incluirInactivas Then sql &= " AND l.activo = 1"
        Return Listar(Of producto_grupo_linea)(sql & " ORDER BY l.producto_id, l.id", conn, pars.ToArray)
    End Function

End Class
