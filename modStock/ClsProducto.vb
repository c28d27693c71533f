''' <summary>Product jobs of the stock module that modCompras uses.</summary>
Public Class ClsProducto
    Inherits ClsMain

    ''' <summary>True when the system manages stock items (producto_stk): alone or combined with quantities.</summary>
    Public Shared ReadOnly Property UsaProductoStock As Boolean
        Get
            Return cfg_Configuracion.Param_COMBINA_PRODUCTO_STOCK_Y_CANTIDAD = "1" OrElse cfg_Configuracion.Param_USA_PRODUCTO_CANTIDAD <> "1"
        End Get
    End Property

    Private _lst_Producto As List(Of producto)
    ''' <summary>The products of the last search.</summary>
    Public Property lst_Producto As List(Of producto)
        Get
            If _lst_Producto Is Nothing Then _lst_Producto = New List(Of producto)
            Return _lst_Producto
        End Get
        Set(value As List(Of producto))
            _lst_Producto = value
        End Set
    End Property

    ''' <summary>Searches products by description, code and supplier code, within a rubro when one is given.</summary>
    Public Sub FindProductosFiltros(descripcion As String, codigo As String, codProveedor As String, rubro As rubro)
        Dim idRubro = If(rubro Is Nothing, 0, rubro.id)
        lst_Producto = producto.FillListByFilter(getConn, descripcion, codigo, codProveedor, idRubro, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' Recalculates the cost of the products manufactured with the products of
    ''' <paramref name="lstProductos"/> (their components in producto_componente): the gross cost
    ''' (COSTO BRUTO) of a manufactured product becomes the sum of each component's gross cost
    ''' times the quantity it takes, in every price list and company where it has one. The
    ''' manufactured products are added to the list, so that the caller saves and recalculates them
    ''' with the rest; products manufactured from them follow in turn.
    ''' </summary>
    Public Sub actualizarCostosProductosFabricados(lstProductos As List(Of producto))
        Dim pendientes As New Queue(Of producto)(lstProductos)
        Dim conn = getConn()
        Dim trn = getTrn()
        While pendientes.Count > 0
            Dim componente = pendientes.Dequeue
            Dim dt = EntidadBase.Consultar("SELECT DISTINCT producto_id FROM producto_componente WHERE componente_id = @c", conn, trn, "@c", componente.id)
            For Each r As DataRow In dt.Rows
                Dim fabricadoId = CInt(r("producto_id"))
                Dim fabricado = lstProductos.Find(Function(x) x.id = fabricadoId)
                Dim nuevo = fabricado Is Nothing
                If nuevo Then
                    fabricado = New producto
                    If Not fabricado.Cargar(fabricadoId, conn, trn) Then Continue For
                    fabricado.listaPrecioId = componente.listaPrecioId
                End If
                If RecalcularCosto(fabricado, lstProductos, conn, trn) AndAlso nuevo Then
                    lstProductos.Add(fabricado)
                    pendientes.Enqueue(fabricado)
                End If
            Next
        End While
    End Sub

    ''' <summary>Sets the manufactured product's gross costs from its components; False when it has no gross cost to set.</summary>
    Private Function RecalcularCosto(fabricado As producto, lstProductos As List(Of producto), conn As MySqlConnection, trn As MySqlTransaction) As Boolean
        Dim dt = EntidadBase.Consultar("SELECT componente_id, cantidad FROM producto_componente WHERE producto_id = @p", conn, trn, "@p", fabricado.id)
        Dim cambio = False
        For Each pcFab In fabricado.lstProductoCalculo.Where(Function(x) (x.Tipo_producto_calculo.tipo & "").ToUpper = "COSTO BRUTO").ToList
            Dim total As Decimal = 0
            For Each r As DataRow In dt.Rows
                Dim compId = CInt(r("componente_id"))
                Dim comp = lstProductos.Find(Function(x) x.id = compId)
                If comp Is Nothing Then
                    comp = New producto
                    comp.Cargar(compId, conn, trn)
                End If
                Dim costo = comp.lstProductoCalculo.Find(Function(x) (x.Tipo_producto_calculo.tipo & "").ToUpper = "COSTO BRUTO" AndAlso
                                                              x.lista_precio_id = pcFab.lista_precio_id AndAlso x.empresa_id = pcFab.empresa_id)
                If costo IsNot Nothing Then total += costo.importe * CDec(r("cantidad"))
            Next
            If pcFab.importe <> total Then
                pcFab.importe = total
                cambio = True
            End If
        Next
        Return cambio
    End Function

End Class
