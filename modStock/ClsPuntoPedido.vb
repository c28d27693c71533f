Imports System.ComponentModel

''' <summary>The reorder point: products whose stock is below the point at which they are ordered again.</summary>
Public Class ClsPuntoPedido
    Inherits ClsMain

    ''' <summary>A product at or below its reorder point, and what to order of it.</summary>
    Public Class punto_de_pedido

        Public Property seleccionado As Boolean

        Private _Producto As producto
        <Browsable(False)>
        Public Property Producto As producto
            Get
                If _Producto Is Nothing Then _Producto = New producto
                Return _Producto
            End Get
            Set(value As producto)
                _Producto = value
            End Set
        End Property

        Public ReadOnly Property cod_bar As String
            Get
                Return Producto.cod_bar
            End Get
        End Property

        Public ReadOnly Property descripcion As String
            Get
                Return Producto.descripcion
            End Get
        End Property

        ''' <summary>Stock in the company's deposits.</summary>
        Public Property stock As Decimal
        ''' <summary>The quantity at which the product is ordered again.</summary>
        Public Property punto_pedido As Decimal

        ''' <summary>What is missing to reach the reorder point.</summary>
        Public ReadOnly Property cant_sugerida As Decimal
            Get
                Return Math.Max(punto_pedido - stock, 0D)
            End Get
        End Property

        ''' <summary>The quantity the user asked for (used instead of the suggested one when se_indico_cantidad).</summary>
        Public Property cant_indicada As Decimal
        Public Property se_indico_cantidad As Boolean

        ''' <summary>The quantity to order: the one asked for, or the suggested one.</summary>
        Public ReadOnly Property cant_pedir As Decimal
            Get
                Return If(se_indico_cantidad, cant_indicada, cant_sugerida)
            End Get
        End Property

        ''' <summary>The product's last gross cost, at which it is bought again.</summary>
        Public Property costo_reposicion As Decimal

    End Class

    Private _Proveedor As proveedor
    ''' <summary>The supplier whose products are listed; an empty one (id 0) lists every supplier's.</summary>
    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _lstPuntoPedido As List(Of punto_de_pedido)
    Public Property lstPuntoPedido As List(Of punto_de_pedido)
        Get
            If _lstPuntoPedido Is Nothing Then _lstPuntoPedido = New List(Of punto_de_pedido)
            Return _lstPuntoPedido
        End Get
        Set(value As List(Of punto_de_pedido))
            _lstPuntoPedido = value
        End Set
    End Property

    ''' <summary>
    ''' Lists the products with a reorder point (producto_punto_pedido of the session company) whose stock in the
    ''' session company's deposits (producto_cantidad and producto_stk) is below it, of the supplier when one is set
    ''' (a component of the product carries the supplier), with their last gross cost.
    ''' </summary>
    Public Sub BuscarProductosBajoPuntoPedido(Optional descripcion As String = "")
        Dim sql = "SELECT p.id, pp.punto_pedido," &
                  " COALESCE((SELECT SUM(pc.cantidad) FROM producto_cantidad pc JOIN sucursal s ON s.id = pc.sucursal_id" &
                  "           WHERE pc.producto_id = p.id AND s.empresa_id = @emp), 0) +" &
                  " COALESCE((SELECT SUM(ps.cantidad) FROM producto_stk ps JOIN sucursal s2 ON s2.id = ps.sucursal_id" &
                  "           WHERE ps.producto_id = p.id AND s2.empresa_id = @emp), 0) AS stock," &
                  " COALESCE((SELECT c.importe FROM producto_calculo c JOIN tipo_producto_calculo t ON t.id = c.tipo_producto_calculo_id" &
                  "           WHERE c.producto_id = p.id AND t.tipo = 'COSTO BRUTO' ORDER BY c.fechahora DESC, c.id DESC LIMIT 1), 0) AS costo" &
                  " FROM producto p JOIN producto_punto_pedido pp ON pp.producto_id = p.id AND pp.empresa_id = @emp" &
                  " WHERE pp.punto_pedido > 0"
        Dim pars As New List(Of Object) From {"@emp", ClsVariablesSesion.Instancia.Empresa.id}
        If Proveedor.id > 0 Then
            sql &= " AND EXISTS (SELECT 1 FROM producto_calculo c2 WHERE c2.producto_id = p.id AND c2.proveedor_id = @prov)"
            pars.Add("@prov") : pars.Add(Proveedor.id)
        End If
        If Not String.IsNullOrWhiteSpace(descripcion) Then
            sql &= " AND (p.descripcion LIKE @d OR p.cod_bar LIKE @d)"
            pars.Add("@d") : pars.Add("%" & descripcion.Trim & "%")
        End If
        sql &= " HAVING stock < punto_pedido ORDER BY p.descripcion"

        Dim lst As New List(Of punto_de_pedido)
        Dim conn = getConn()
        For Each r As DataRow In EntidadBase.Consultar(sql, conn, getTrn, pars.ToArray).Rows
            Dim prod As New producto
            prod.Cargar(CInt(r("id")), conn, getTrn)
            lst.Add(New punto_de_pedido With {.Producto = prod, .punto_pedido = CDec(r("punto_pedido")), .stock = CDec(r("stock")),
                                             .costo_reposicion = CDec(r("costo"))})
        Next
        lstPuntoPedido = lst
    End Sub

End Class
