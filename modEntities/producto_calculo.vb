''' <summary>
''' One component of a product's price in a price list and company: the gross cost, a
''' bonification, IVA, internal tax, freight, utility, a fixed sale price, a supplier code...
''' Its type (tipo_producto_calculo) says what it is and whether importe is an amount or a
''' percentage. define_precio marks the component that sets the price (UTILIDAD: calculated
''' price; PRECIO VENTA: fixed price).
''' </summary>
Public Class producto_calculo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property tipo_producto_calculo_id As Integer
    Public Property lista_precio_id As Integer
    Public Property empresa_id As Integer
    Public Property moneda_id As Integer
    Public Property proveedor_id As Integer
    Public Property usuario_id As Integer
    Public Property importe As Decimal
    Public Property texto As String = ""
    Public Property define_precio As Boolean
    ''' <summary>Extra data as "KEY=value;" pairs (e.g. TIPOIVA=E for an exempt IVA).</summary>
    Public Property adicionales As String = ""
    Public Property fechahora As Date

    ''' <summary>Value of tipo for IVA components.</summary>
    Public Const TIPO_IVA As String = "VALOR_IVA"

    ''' <summary>The component's kind as the purchase screens name it: "VALOR_" and its type ("VALOR_IVA", "VALOR_UTILIDAD", "VALOR_COSTO_BRUTO").</summary>
    Public ReadOnly Property tipo As String
        Get
            Return "VALOR_" & (Tipo_producto_calculo.tipo & "").ToUpper.Replace(" ", "_")
        End Get
    End Property

    Private _Tipo_producto_calculo As tipo_producto_calculo
    Public Property Tipo_producto_calculo As tipo_producto_calculo
        Get
            If _Tipo_producto_calculo Is Nothing OrElse (_Tipo_producto_calculo.id <> tipo_producto_calculo_id AndAlso tipo_producto_calculo_id > 0) Then
                ' The session's list of types first; the database for a type it lacks.
                _Tipo_producto_calculo = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(t) t.id = tipo_producto_calculo_id)
                If _Tipo_producto_calculo Is Nothing Then
                    _Tipo_producto_calculo = New tipo_producto_calculo
                    If tipo_producto_calculo_id > 0 Then _Tipo_producto_calculo.Cargar(tipo_producto_calculo_id, Nothing)
                End If
            End If
            Return _Tipo_producto_calculo
        End Get
        Set(value As tipo_producto_calculo)
            _Tipo_producto_calculo = value
        End Set
    End Property

    Private _Proveedor As proveedor
    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
                If proveedor_id > 0 Then _Proveedor.Cargar(proveedor_id, Nothing)
            End If
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    ''' <summary>The kind of IVA of an IVA component, kept in adicionales under TIPOIVA ("" when none).</summary>
    <NoColumna> Public Property vTipoIvaAdic As String
        Get
            Return LeerAdicional("TIPOIVA")
        End Get
        Set(value As String)
            EscribirAdicional("TIPOIVA", value)
        End Set
    End Property

    ''' <summary>The numeric value shown for the component: importe, or 0 for a Texto type.</summary>
    Public ReadOnly Property vImporte As Decimal
        Get
            If (Tipo_producto_calculo.formacalculo & "").ToUpper = "TEXTO" Then Return 0
            Return importe
        End Get
    End Property

    Private Function LeerAdicional(clave As String) As String
        For Each par In (adicionales & "").Split(";"c)
            Dim i = par.IndexOf("="c)
            If i > 0 AndAlso par.Substring(0, i).Trim.ToUpper = clave Then Return par.Substring(i + 1)
        Next
        Return ""
    End Function

    Private Sub EscribirAdicional(clave As String, valor As String)
        Dim pares = (adicionales & "").Split(";"c).Where(Function(p) p.Trim <> "" AndAlso Not p.Trim.ToUpper.StartsWith(clave & "=")).ToList
        If valor <> "" Then pares.Add(clave & "=" & valor)
        adicionales = String.Join(";", pares)
    End Sub

    Public Function Clone() As producto_calculo
        Return CType(MemberwiseClone(), producto_calculo)
    End Function

    ''' <summary>
    ''' The stored component with the same product, company, type and list (and currency, unless
    ''' this one's is 0); Nothing when there is none.
    ''' </summary>
    Public Function Existe() As producto_calculo
        Dim sql = "SELECT * FROM producto_calculo WHERE producto_id = @p AND empresa_id = @e AND tipo_producto_calculo_id = @t AND lista_precio_id = @l"
        If moneda_id <> 0 Then sql &= " AND moneda_id = @m"
        Dim l = ListarTrn(Of producto_calculo)(sql & " ORDER BY id LIMIT 1", ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn,
                                              "@p", producto_id, "@e", empresa_id, "@t", tipo_producto_calculo_id, "@l", lista_precio_id, "@m", moneda_id)
        Return l.FirstOrDefault
    End Function

    ''' <summary>
    ''' Saves the component as it is now to the history, once for each company given (with no
    ''' list, once for its own company). An empty date stamps the current time.
    ''' </summary>
    Public Sub GuardarHistorial(fechaHora As Date, Optional lstEmpresa As List(Of empresa) = Nothing)
        If fechaHora = Date.MinValue Then fechaHora = ClsMain.FechaHora
        If lstEmpresa Is Nothing Then lstEmpresa = New List(Of empresa) From {New empresa With {.id = empresa_id}}
        For Each e In lstEmpresa
            Dim h As New producto_calculo_historico With {
                .producto_id = producto_id, .tipo_producto_calculo_id = tipo_producto_calculo_id, .lista_precio_id = lista_precio_id,
                .empresa_id = If(e.id <> 0, e.id, empresa_id), .moneda_id = moneda_id, .proveedor_id = proveedor_id,
                .usuario_id = ClsVariablesSesion.Instancia.Usuario.id, .importe = importe, .texto = texto,
                .define_precio = define_precio, .adicionales = adicionales, .fechahora = fechaHora}
            h.Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
        Next
    End Sub

    ''' <summary>A new component (id 0) with the values of a history record.</summary>
    Public Shared Function FromProductoCalculoHistorico(pch As producto_calculo_historico) As producto_calculo
        Return New producto_calculo With {
            .producto_id = pch.producto_id, .tipo_producto_calculo_id = pch.tipo_producto_calculo_id, .lista_precio_id = pch.lista_precio_id,
            .empresa_id = pch.empresa_id, .moneda_id = pch.moneda_id, .proveedor_id = pch.proveedor_id, .usuario_id = pch.usuario_id,
            .importe = pch.importe, .texto = pch.texto, .define_precio = pch.define_precio, .adicionales = pch.adicionales, .fechahora = pch.fechahora}
    End Function

    ''' <summary>All the components of a product, of every company and list.</summary>
    Public Shared Function FillListByProducto(productoId As Integer, conn As MySqlConnection) As List(Of producto_calculo)
        Return Listar(Of producto_calculo)("SELECT * FROM producto_calculo WHERE producto_id = @p ORDER BY lista_precio_id, tipo_producto_calculo_id, id", conn, "@p", productoId)
    End Function

    ''' <summary>
    ''' Components of the given products for a company: those in the given lists, those with no
    ''' list (0), and those whose type is in tiposTodasLasListas whatever their list.
    ''' </summary>
    Public Shared Function FillListByProductoIdsYListas(lstProductoIds As List(Of Integer), conn As MySqlConnection, empresaId As Integer, lstListaIds As List(Of Integer), tiposTodasLasListas As List(Of Integer)) As List(Of producto_calculo)
        Dim pars As New List(Of Object) From {"@e", empresaId}
        Dim sql = "SELECT * FROM producto_calculo WHERE empresa_id = @e AND producto_id IN (" & producto.ListaIn("@p", lstProductoIds, pars) & ")" &
                  " AND (lista_precio_id = 0 OR lista_precio_id IN (" & producto.ListaIn("@l", lstListaIds, pars) & ")" &
                  " OR tipo_producto_calculo_id IN (" & producto.ListaIn("@t", tiposTodasLasListas, pars) & "))"
        Return Listar(Of producto_calculo)(sql & " ORDER BY producto_id, lista_precio_id, tipo_producto_calculo_id, id", conn, pars.ToArray)
    End Function

End Class
