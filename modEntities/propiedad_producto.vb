''' <summary>The value a product has for a property.</summary>
Public Class propiedad_producto
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property propiedad_id As Integer
    Public Property propiedad_valor_id As Integer

    Private _Propiedad_valor As propiedad_valor
    Public Property Propiedad_valor As propiedad_valor
        Get
            ' Loaded once and cached: an id of 0 or less leaves an empty, unloaded value, and
            ' later changes to propiedad_valor_id do not reload it unless the property is first
            ' set to Nothing.
            If _Propiedad_valor Is Nothing Then
                _Propiedad_valor = New propiedad_valor
                If propiedad_valor_id > 0 Then _Propiedad_valor.Cargar(propiedad_valor_id, Nothing)
            End If
            Return _Propiedad_valor
        End Get
        Set(value As propiedad_valor)
            _Propiedad_valor = value
        End Set
    End Property

    ''' <summary>The property values of the given products.</summary>
    Public Shared Function FillListByProductoIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of propiedad_producto)
        Dim pars As New List(Of Object)
        ' pars starts empty and goes to ListaIn; the returned text fills the IN list, and pars
        ' then supplies the query parameters.
        Dim enLista = producto.ListaIn("@p", ids, pars)
        Return Listar(Of propiedad_producto)("SELECT * FROM propiedad_producto WHERE producto_id IN (" & enLista & ") ORDER BY producto_id, id", conn, pars.ToArray)
    End Function

End Class
