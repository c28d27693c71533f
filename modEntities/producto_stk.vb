''' <summary>A stock item of a product: what entered, where it is, its cost and price.</summary>
Public Class producto_stk
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property descripcion As String = ""
    Public Property cod_bar As String = ""
    Public Property cod_bar_proveedor As String = ""
    Public Property cantidad As Decimal
    Public Property iva As Decimal
    Public Property suntuario As Decimal
    Public Property costo As Decimal
    Public Property precio As Decimal
    Public Property utilidad As Decimal
    Public Property deposito_id As Integer
    Public Property sucursal_id As Integer
    ''' <summary>The purchase invoice it entered with, if any.</summary>
    Public Property factura_id As Integer
    Public Property vendido As Boolean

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

    ''' <summary>Description and brand, as lists show a stock item.</summary>
    Public ReadOnly Property DescMarc As String
        Get
            Dim m = If(producto_id > 0, Producto.v_Marca, "")
            Return If(m <> "", descripcion & " - " & m, descripcion)
        End Get
    End Property

    Private _lst_CostoMaterial As List(Of costo_material)
    Public Property lst_CostoMaterial As List(Of costo_material)
        Get
            If _lst_CostoMaterial Is Nothing Then
                _lst_CostoMaterial = Listar(Of costo_material)("SELECT * FROM costo_material WHERE producto_stk_id = @id ORDER BY id", Nothing, "@id", id)
            End If
            Return _lst_CostoMaterial
        End Get
        Set(value As List(Of costo_material))
            _lst_CostoMaterial = value
        End Set
    End Property

    Private _lst_Movimiento As List(Of movimiento)
    ''' <summary>The stock movements of this item, oldest first.</summary>
    Public Property lst_Movimiento As List(Of movimiento)
        Get
            If _lst_Movimiento Is Nothing Then
                _lst_Movimiento = Listar(Of movimiento)("SELECT * FROM movimiento WHERE producto_stk_id = @id ORDER BY id", Nothing, "@id", id)
            End If
            Return _lst_Movimiento
        End Get
        Set(value As List(Of movimiento))
            _lst_Movimiento = value
        End Set
    End Property

    ''' <summary>The item's last stock movement; an empty one when it has none.</summary>
    Public ReadOnly Property vUltimoMovimiento As movimiento
        Get
            Return If(lst_Movimiento.LastOrDefault, New movimiento)
        End Get
    End Property

    ''' <summary>The deposit the item is in now: that of its last movement, else its own.</summary>
    Public ReadOnly Property v_deposito_id As Integer
        Get
            Dim m = lst_Movimiento.LastOrDefault(Function(x) x.deposito_id > 0)
            Return If(m IsNot Nothing, m.deposito_id, deposito_id)
        End Get
    End Property

    ''' <summary>True when its product keeps its stock as stock items.</summary>
    Public ReadOnly Property isStock As Boolean
        Get
            Return producto_id > 0 AndAlso Producto.es_producto_stk
        End Get
    End Property

    Public Function Clone() As producto_stk
        Return CType(MemberwiseClone(), producto_stk)
    End Function

    Public Shared Function FillListByIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of producto_stk)
        Dim pars As New List(Of Object)
        Return Listar(Of producto_stk)("SELECT * FROM producto_stk WHERE id IN (" & producto.ListaIn("@i", ids, pars) & ") ORDER BY id", conn, pars.ToArray)
    End Function

    ''' <summary>Stock items that entered with the given invoice.</summary>
    Public Shared Function FillListByFactura(facturaId As Integer) As List(Of producto_stk)
        Return Listar(Of producto_stk)("SELECT * FROM producto_stk WHERE factura_id = @f ORDER BY id", Nothing, "@f", facturaId)
    End Function

    ''' <summary>
    ''' Stock items of a branch. soloConStock keeps those with quantity above 0; idsExcluidos
    ''' ("4,7,9") leaves those out; the texts filter by part of description, code, supplier code and
    ''' brand when not empty.
    ''' </summary>
    Public Shared Function FillListByParameters(soloConStock As Boolean, idsExcluidos As String, descripcion As String, codigo As String, codProveedor As String, marca As String, sucursalId As Integer) As List(Of producto_stk)
        Dim sql = "SELECT ps.* FROM producto_stk ps LEFT JOIN producto p ON p.id = ps.producto_id LEFT JOIN marca m ON m.id = p.marca_id WHERE ps.sucursal_id = @s"
        Dim pars As New List(Of Object) From {"@s", sucursalId}
        If soloConStock Then sql &= " AND ps.cantidad > 0"
        Dim excluidos = producto.IdsDeTexto(idsExcluidos)
        If excluidos.Any Then sql &= " AND ps.id NOT IN (" & producto.ListaIn("@x", excluidos, pars) & ")"
        If descripcion <> "" Then sql &= " AND ps.descripcion LIKE @d" : pars.Add("@d") : pars.Add("%" & descripcion & "%")
        If codigo <> "" Then sql &= " AND ps.cod_bar LIKE @c" : pars.Add("@c") : pars.Add("%" & codigo & "%")
        If codProveedor <> "" Then sql &= " AND ps.cod_bar_proveedor LIKE @cp" : pars.Add("@cp") : pars.Add("%" & codProveedor & "%")
        If marca <> "" Then sql &= " AND m.descripcion LIKE @m" : pars.Add("@m") : pars.Add("%" & marca & "%")
        Return Listar(Of producto_stk)(sql & " ORDER BY ps.descripcion, ps.id", Nothing, pars.ToArray)
    End Function

    ''' <summary>Stock items of the given products in the given deposits.</summary>
    Public Shared Function FillListInventario(conn As MySqlConnection, lstProductoIds As List(Of Integer), lstDepositoIds As List(Of Integer)) As List(Of producto_stk)
        Dim pars As New List(Of Object)
        Dim sql = "SELECT * FROM producto_stk WHERE producto_id IN (" & producto.ListaIn("@p", lstProductoIds, pars) & ")" &
                  " AND deposito_id IN (" & producto.ListaIn("@d", lstDepositoIds, pars) & ")"
        Return Listar(Of producto_stk)(sql & " ORDER BY producto_id, deposito_id", conn, pars.ToArray)
    End Function

    ''' <summary>Stock items of a product whose price is updated with it; a deposit above 0 and a code narrow them.</summary>
    Public Shared Function FillListToActualizarPrecio(depositoId As Integer, codBar As String, conn As MySqlConnection, productoId As Integer) As List(Of producto_stk)
        Dim sql = "SELECT * FROM producto_stk WHERE producto_id = @p"
        Dim pars As New List(Of Object) From {"@p", productoId}
        If depositoId > 0 Then sql &= " AND deposito_id = @d" : pars.Add("@d") : pars.Add(depositoId)
        If codBar <> "" Then sql &= " AND cod_bar = @c" : pars.Add("@c") : pars.Add(codBar)
        Return Listar(Of producto_stk)(sql & " ORDER BY id", conn, pars.ToArray)
    End Function

    ''' <summary>Writes the sale price and the utility on each stock item.</summary>
    Public Shared Sub UpdatePrecioUtilidad(lst As List(Of producto_stk), precio As Decimal, utilidad As Decimal, conn As MySqlConnection, trn As MySqlTransaction)
        For Each ps In lst
            ps.precio = precio
            ps.utilidad = utilidad
            Ejecutar("UPDATE producto_stk SET precio = @pr, utilidad = @u WHERE id = @id", conn, trn, "@pr", precio, "@u", utilidad, "@id", ps.id)
        Next
    End Sub

End Class
