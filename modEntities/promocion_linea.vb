''' <summary>The discount of a promotion on one product: a percentage or an amount, as tipo says.</summary>
Public Class promocion_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property promocion_id As Integer
    Public Property producto_id As Integer
    Public Property descripcion As String = ""
    ''' <summary>"PORCENTAJE" or "IMPORTE".</summary>
    Public Property tipo As String = ""
    Public Property descuento As Decimal

    Private _Producto As producto
    Public Property Producto As producto
        Get
            If _Producto Is Nothing Then
                _Producto = New producto
                If producto_id > 0 Then _Producto.Cargar(producto_id, Nothing)
            End If
            Return _Producto
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property

    ''' <summary>The promotion lines of the given products.</summary>
    Public Shared Function FillListByProductoIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of promocion_linea)
        Dim pars As New List(Of Object)
        Dim enLista = producto.ListaIn("@p", ids, pars)
        Return Listar(Of promocion_linea)("SELECT * FROM promocion_linea WHERE producto_id IN (" & enLista & ") ORDER BY producto_id, id", conn, pars.ToArray)
    End Function

    ''' <summary>The product's lines in promotions of the session company (or of no company).</summary>
    Public Shared Function FillListByProductoEmpresaSesion(productoId As Integer, conn As MySqlConnection) As List(Of promocion_linea)
        Return Listar(Of promocion_linea)("SELECT pl.* FROM promocion_linea pl JOIN promocion p ON p.id = pl.promocion_id " &
                                          "WHERE pl.producto_id = @p AND (p.empresa_id = @e OR p.empresa_id = 0) ORDER BY pl.id",
                                          conn, "@p", productoId, "@e", ClsVariablesSesion.Instancia.Empresa.id)
    End Function

End Class
