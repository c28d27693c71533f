''' <summary>Quantity of a product in a deposit of a branch (products without stock items).</summary>
Public Class producto_cantidad
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property deposito_id As Integer
    Public Property sucursal_id As Integer
    Public Property cantidad As Decimal

    ''' <summary>Not stored: the quantity the user picked from this row.</summary>
    <NoColumna> Public Property v_CantidadSeleccionada As Decimal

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

    ''' <summary>Rows of the products in the given deposits and branches (an empty list does not filter).</summary>
    Public Shared Function FillListByProductoDepositoSucursalIds(lstProductoIds As List(Of Integer), lstDepositoIds As List(Of Integer), lstSucursalIds As List(Of Integer), conn As MySqlConnection) As List(Of producto_cantidad)
        Dim pars As New List(Of Object)
        Dim sql = "SELECT * FROM producto_cantidad WHERE producto_id IN (" & producto.ListaIn("@p", lstProductoIds, pars) & ")"
        If lstDepositoIds IsNot Nothing AndAlso lstDepositoIds.Any Then sql &= " AND deposito_id IN (" & producto.ListaIn("@d", lstDepositoIds, pars) & ")"
        If lstSucursalIds IsNot Nothing AndAlso lstSucursalIds.Any Then sql &= " AND sucursal_id IN (" & producto.ListaIn("@s", lstSucursalIds, pars) & ")"
        Return Listar(Of producto_cantidad)(sql & " ORDER BY producto_id, deposito_id", conn, pars.ToArray)
    End Function

End Class
