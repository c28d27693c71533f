''' <summary>
''' A line of a delivery note: a stock item (producto_stk), a product by quantity, a service or a
''' job, its quantity, cost and price, and the invoice line that covers it.
''' </summary>
Public Class remito_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property remito_id As Integer
    Public Property producto_id As Integer
    Public Property producto_stk_id As Integer
    Public Property servicio_id As Integer
    Public Property gasto_tipo_id As Integer
    Public Property trabajo_precio_id As Integer
    Public Property factura_linea_id As Integer
    Public Property deposito_origen_id As Integer
    Public Property deposito_destino_id As Integer
    Public Property cod_bar As String
    Public Property descripcion As String
    Public Property cantidad As Decimal
    Public Property cantidad_recibida As Decimal
    Public Property costo As Decimal
    Public Property precio As Decimal
    Public Property adicionales As String

#Region "Navigation"
    Private _Remito As remito
    Public Property Remito As remito
        Get
            Return Adic.Relacion(_Remito, remito_id)
        End Get
        Set(value As remito)
            _Remito = value
        End Set
    End Property

    Private _Producto As producto
    Public Property Producto As producto
        Get
            Return Adic.Relacion(_Producto, producto_id)
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property

    Private _Producto_Stk As producto_stk
    Public Property Producto_Stk As producto_stk
        Get
            Return Adic.Relacion(_Producto_Stk, producto_stk_id)
        End Get
        Set(value As producto_stk)
            _Producto_Stk = value
        End Set
    End Property

    Private _Factura_Linea As factura_linea
    Public Property Factura_Linea As factura_linea
        Get
            Return Adic.Relacion(_Factura_Linea, factura_linea_id)
        End Get
        Set(value As factura_linea)
            _Factura_Linea = value
        End Set
    End Property

    Private _Deposito_Destino As deposito
    Public Property Deposito_Destino As deposito
        Get
            Return Adic.Relacion(_Deposito_Destino, deposito_destino_id)
        End Get
        Set(value As deposito)
            _Deposito_Destino = value
        End Set
    End Property

    Private _Deposito_Origen As deposito
    Public Property Deposito_Origen As deposito
        Get
            Return Adic.Relacion(_Deposito_Origen, deposito_origen_id)
        End Get
        Set(value As deposito)
            _Deposito_Origen = value
        End Set
    End Property
#End Region

#Region "Computed"
    ''' <summary>The lines that a grouped line (FillListByRemitoIdsAgrupado) stands for; Nothing for a plain line.</summary>
    Private _idsGrupo As List(Of Integer)

    ''' <summary>Quantity invoiced: the whole line when tied to an invoice line, plus what factura_linea_remito_linea links to it (for a grouped line, of every line it stands for).</summary>
    Public ReadOnly Property vCantidadFacturada As Decimal
        Get
            If _idsGrupo IsNot Nothing Then
                Dim pars As New List(Of Object)
                Dim g = Escalar("SELECT SUM(LEAST(rl.cantidad, IF(rl.factura_linea_id > 0, rl.cantidad, 0) + IFNULL((SELECT SUM(x.cantidad) FROM factura_linea_remito_linea x" &
                                " WHERE x.remito_linea_id = rl.id), 0))) FROM remito_linea rl WHERE rl.id " & EnIds(_idsGrupo, pars), Nothing, Nothing, pars.ToArray)
                Return If(g Is Nothing OrElse IsDBNull(g), 0D, CDec(g))
            End If
            Dim v = If(id > 0, Escalar("SELECT SUM(cantidad) FROM factura_linea_remito_linea WHERE remito_linea_id = @id", Nothing, Nothing, "@id", id), Nothing)
            Return Math.Min(cantidad, If(factura_linea_id > 0, cantidad, 0D) + If(v Is Nothing, 0D, CDec(v)))
        End Get
    End Property

    ''' <summary>Quantity of the line not yet invoiced.</summary>
    Public ReadOnly Property v_CantidadPendienteFacturaLinea As Decimal
        Get
            Return Math.Max(0D, cantidad - vCantidadFacturada)
        End Get
    End Property

    ''' <summary>Whether something of the line is still to invoice.</summary>
    Public ReadOnly Property v_pendiente As Boolean
        Get
            Return v_CantidadPendienteFacturaLinea > 0
        End Get
    End Property

    Private _vCantidadPendienteParcialFL As Decimal?
    ''' <summary>What is left to invoice while a job shares invoice quantities among lines; starts at v_CantidadPendienteFacturaLinea.</summary>
    <NoColumna> Public Property vCantidadPendienteParcialFL As Decimal
        Get
            If Not _vCantidadPendienteParcialFL.HasValue Then _vCantidadPendienteParcialFL = v_CantidadPendienteFacturaLinea
            Return _vCantidadPendienteParcialFL.Value
        End Get
        Set(value As Decimal)
            _vCantidadPendienteParcialFL = value
        End Set
    End Property

    ''' <summary>
    ''' Quantity of the line still to bring into an invoice (the remito grid's pending-invoice
    ''' column; what an invoice of the note carries). With <paramref name="porItem"/> False a product
    ''' line counts every line of the note with that product.
    ''' </summary>
    Public Function v_CantPendienteIngr(Optional porItem As Boolean = True) As Decimal
        If Not porItem AndAlso producto_id > 0 AndAlso remito_id > 0 AndAlso _idsGrupo Is Nothing Then
            Return FillListByRemito(remito_id, Nothing).Where(Function(l) l.producto_id = producto_id).Sum(Function(l) l.v_CantidadPendienteFacturaLinea)
        End If
        Return v_CantidadPendienteFacturaLinea
    End Function

    ''' <summary>
    ''' Quantity still to enter in stock: for a stock item, the whole line until an incoming movement
    ''' of the note records it; otherwise the quantity less cantidad_recibida.
    ''' </summary>
    Public Function vCantPendienteStock() As Decimal
        If producto_stk_id > 0 Then
            Dim v = Escalar("SELECT 1 FROM movimiento m JOIN movimiento_estado me ON me.id = m.movimiento_estado_id" &
                            " WHERE m.remito_id = @r AND m.producto_stk_id = @p AND me.efecto = 'INGRESO' LIMIT 1",
                            Nothing, Nothing, "@r", remito_id, "@p", producto_stk_id)
            Return If(v Is Nothing, cantidad, 0D)
        End If
        Return Math.Max(0D, cantidad - cantidad_recibida)
    End Function

    Public Function get_v_CantPendienteIngr(Optional porItem As Boolean = True) As Decimal
        Return v_CantPendienteIngr(porItem)
    End Function

    ''' <summary>Marks the line to enter again in stock.</summary>
    <NoColumna> Public Property v_reingresar As Boolean

    ''' <summary>The numbers of the invoices that cover the line, joined.</summary>
    Public ReadOnly Property v_FacturasNro As String
        Get
            Dim pars As New List(Of Object) From {"@fl", factura_linea_id}
            Dim dt = Consultar("SELECT DISTINCT f.nro_factura FROM factura f JOIN factura_linea fl ON fl.factura_id = f.id" &
                               " WHERE fl.id = @fl OR fl.id IN (SELECT x.factura_linea_id FROM factura_linea_remito_linea x WHERE x.remito_linea_id " &
                               EnIds(If(_idsGrupo, New List(Of Integer) From {id}), pars) & ")", Nothing, Nothing, pars.ToArray)
            Return String.Join(", ", dt.Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "", CStr(r(0)))))
        End Get
    End Property

    Public ReadOnly Property v_CodigoBarra As String
        Get
            Return cod_bar
        End Get
    End Property

    ''' <summary>The bar code of the line's stock item (or product), else the line's own.</summary>
    Public ReadOnly Property v_CodBarProdStk As String
        Get
            If producto_stk_id > 0 Then Return Producto_Stk.cod_bar
            If producto_id > 0 Then Return Producto.cod_bar
            Return cod_bar
        End Get
    End Property

    ''' <summary>The supplier's code of the goods: the line's own (adicional cod_prov), else its product's.</summary>
    Public ReadOnly Property v_CodBarProv As String
        Get
            If vCodProvAdic <> "" Then Return vCodProvAdic
            If producto_id > 0 Then Return Producto.cod_bar_proveedor
            If producto_stk_id > 0 Then Return Producto_Stk.cod_bar_proveedor
            Return ""
        End Get
    End Property

    ''' <summary>The supplier's code of the product (adicional cod_prov).</summary>
    <NoColumna> Public Property vCodProvAdic As String
        Get
            Return Adic.Leer(adicionales, "cod_prov")
        End Get
        Set(value As String)
            adicionales = Adic.Escribir(adicionales, "cod_prov", value)
        End Set
    End Property

    ''' <summary>The code of the product in the supplier's catalogue: the supplier's code when the line has one, else its own.</summary>
    Public ReadOnly Property vCodBarProvCatalogo As String
        Get
            Dim c = vCodProvAdic
            Return If(c <> "", c, cod_bar)
        End Get
    End Property

    ''' <summary>The goods-entry line the line came from (adicional mesa_entrada_linea_id).</summary>
    <NoColumna> Public Property vMesaEntradaLineaId As Integer
        Get
            Dim v = Adic.Leer(adicionales, "mesa_entrada_linea_id")
            Return If(IsNumeric(v), CInt(v), 0)
        End Get
        Set(value As Integer)
            adicionales = Adic.Escribir(adicionales, "mesa_entrada_linea_id", If(value > 0, CStr(value), ""))
            _vMesaEntradaLinea = Nothing
        End Set
    End Property

    Private _vMesaEntradaLinea As mesa_entrada_linea
    Public ReadOnly Property vMesaEntradaLinea As mesa_entrada_linea
        Get
            Return Adic.Relacion(_vMesaEntradaLinea, vMesaEntradaLineaId)
        End Get
    End Property

    ''' <summary>The amount of the line in a currency (adicional importe_&lt;moneda_id&gt;).</summary>
    Public Function vImporte(moneda_id As Integer) As Decimal
        Return Adic.LeerDecimal(adicionales, "importe_" & moneda_id)
    End Function

    Public Sub setImporte(moneda_id As Integer, importe As Decimal)
        adicionales = Adic.Escribir(adicionales, "importe_" & moneda_id, importe)
    End Sub

    ''' <summary>The currencies in which the line holds an amount.</summary>
    Public ReadOnly Property vLstMonedasImportes As List(Of moneda)
        Get
            Dim l As New List(Of moneda)
            For Each c In Adic.Claves(adicionales).Where(Function(k) k.StartsWith("importe_", StringComparison.OrdinalIgnoreCase))
                Dim mid = c.Substring(8)
                If IsNumeric(mid) Then
                    Dim m As New moneda
                    If m.Cargar(CInt(mid), Nothing) Then l.Add(m)
                End If
            Next
            Return l
        End Get
    End Property

    ''' <summary>The batch of the goods (adicional lote), "" when none.</summary>
    Public ReadOnly Property vLote As String
        Get
            Return Adic.Leer(adicionales, "lote")
        End Get
    End Property

    ''' <summary>The position of the line in the order it came from (adicional orden).</summary>
    Public ReadOnly Property vAdicOrden As String
        Get
            Return Adic.Leer(adicionales, "orden")
        End Get
    End Property

    ''' <summary>The description with the batch, when there is one.</summary>
    Public ReadOnly Property vDescripcionCompleta As String
        Get
            Return If(vLote = "", descripcion, descripcion & " (Lote " & vLote & ")")
        End Get
    End Property

    Private Shared Function NombreDeposito(deposito_id As Integer) As String
        If deposito_id <= 0 Then Return ""
        Dim dt = Consultar("SELECT e.nombre, s.nombre, d.nombre FROM deposito d LEFT JOIN sector se ON se.id = d.sector_id" &
                           " LEFT JOIN sucursal s ON s.id = se.sucursal_id LEFT JOIN empresa e ON e.id = s.empresa_id WHERE d.id = @d",
                           Nothing, Nothing, "@d", deposito_id)
        If dt.Rows.Count = 0 Then Return ""
        Return String.Join(" - ", dt.Rows(0).ItemArray.Where(Function(x) Not IsDBNull(x)).Select(Function(x) CStr(x)))
    End Function

    ''' <summary>Company, branch and warehouse the goods go to.</summary>
    Public ReadOnly Property v_DepositoEmpresaSucursalDestino As String
        Get
            Return NombreDeposito(deposito_destino_id)
        End Get
    End Property

    ''' <summary>Company, branch and warehouse the goods come from.</summary>
    Public ReadOnly Property v_DepositoEmpresaSucursalOrigen As String
        Get
            Return NombreDeposito(deposito_origen_id)
        End Get
    End Property
#End Region

    Public Function Clone() As remito_linea
        Return CType(MemberwiseClone(), remito_linea)
    End Function

#Region "Queries"
    Public Shared Function FillListByRemito(remito_id As Integer, conn As MySqlConnection) As List(Of remito_linea)
        Return Listar(Of remito_linea)("SELECT * FROM remito_linea WHERE remito_id = @r ORDER BY id", conn, "@r", remito_id)
    End Function

    Public Shared Function FillListByFacturaLineaIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of remito_linea)
        Dim pars As New List(Of Object)
        Return Listar(Of remito_linea)("SELECT * FROM remito_linea WHERE factura_linea_id " & EnIds(ids, pars) & " ORDER BY id", conn, pars.ToArray)
    End Function

    ''' <summary>
    ''' The lines of the notes, one per note and product (stock item lines grouped by their product):
    ''' quantities and received quantities added, cost and price averaged, the first line's id and text.
    ''' </summary>
    Public Shared Function FillListByRemitoIdsAgrupado(ids As List(Of Integer)) As List(Of remito_linea)
        Dim pars As New List(Of Object)
        Dim sql = "SELECT MIN(rl.id) AS id, rl.remito_id, rl.producto_id, MIN(rl.producto_stk_id) AS producto_stk_id, MIN(rl.servicio_id) AS servicio_id," &
                  " MIN(rl.trabajo_precio_id) AS trabajo_precio_id, MIN(rl.cod_bar) AS cod_bar, MIN(rl.descripcion) AS descripcion," &
                  " SUM(rl.cantidad) AS cantidad, SUM(rl.cantidad_recibida) AS cantidad_recibida, AVG(rl.costo) AS costo, AVG(rl.precio) AS precio," &
                  " MIN(rl.deposito_origen_id) AS deposito_origen_id, MIN(rl.deposito_destino_id) AS deposito_destino_id" &
                  " FROM remito_linea rl WHERE rl.remito_id " & EnIds(ids, pars) &
                  " GROUP BY rl.remito_id, rl.producto_id, IF(rl.producto_id > 0, 0, rl.id) ORDER BY rl.remito_id, MIN(rl.id)"
        Dim dt = Consultar(sql.Replace(" FROM remito_linea rl WHERE", ", GROUP_CONCAT(rl.id) AS ids_grupo FROM remito_linea rl WHERE"), Nothing, Nothing, pars.ToArray)
        Return dt.Rows.Cast(Of DataRow).Select(Function(f)
                                                   Dim l As New remito_linea
                                                   l.CargarFila(f)
                                                   l._idsGrupo = CStr(f("ids_grupo")).Split(","c).Select(Function(x) CInt(x)).ToList
                                                   Return l
                                               End Function).ToList
    End Function
#End Region

End Class
