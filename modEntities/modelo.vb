''' <summary>A product model of a brand; products relate to models through producto_modelo.</summary>
Public Class modelo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    Public Property descripcion As String = ""
    Public Property marca_id As Integer

    Private _v_lstProductos As List(Of producto)
    ''' <summary>The products related to this model.</summary>
    Public Property v_lstProductos As List(Of producto)
        Get
            If _v_lstProductos Is Nothing Then
                _v_lstProductos = Listar(Of producto)("SELECT p.* FROM producto p JOIN producto_modelo pm ON pm.producto_id = p.id WHERE pm.modelo_id = @id ORDER BY p.descripcion", Nothing, "@id", id)
            End If
            Return _v_lstProductos
        End Get
        Set(value As List(Of producto))
            _v_lstProductos = value
        End Set
    End Property

    ''' <summary>Two models are the same model when their ids are equal (Intersect and Contains compare so).</summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return TypeOf obj Is modelo AndAlso CType(obj, modelo).id = id
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return id
    End Function

End Class
