''' <summary>A value that a property of products can take (e.g. property "Color", value "Rojo").</summary>
Public Class propiedad_valor
    Inherits EntidadBase

    Public Property id As Integer
    Public Property propiedad_id As Integer
    Public Property valor As String = ""

    ''' <summary>The values of the given properties.</summary>
    Public Shared Function FillListByPropiedadIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of propiedad_valor)
        Dim pars As New List(Of Object)
        Dim enLista = producto.ListaIn("@pr", ids, pars)
        Return Listar(Of propiedad_valor)("SELECT * FROM propiedad_valor WHERE propiedad_id IN (" & enLista & ") ORDER BY propiedad_id, valor", conn, pars.ToArray)
    End Function

End Class
