' Holds the working state behind a purchase-order screen and builds orders from a spreadsheet.
' Lazily created properties hand callers a new object instead of Nothing.
' ImportarArchivoOrdenCompra reads a workbook, and ImportarExcelOC checks the required columns,
' then turns each row with a new product code into an item_arch_orden_compra, putting validation
' messages in str_error. CrearOrdenesCompraFromArchivo then groups the rows that have no error by
' supplier and opens one FrmOrdenCompra per supplier. PersistirOrdenCompra saves the header before
' its lines, all through getConn and gettrn.
Imports modEntities
Public Class ClsOrdenCompra
    Inherits modEntities.ClsMain

    Private _Ordencompra As ordencompra
    Public Property Ordencompra As ordencompra
        Get
            ' Visual Basic names are case-insensitive, so _OrdenCompra here is the same field as
            ' the _Ordencompra declared above.
            If _OrdenCompra Is Nothing Then
                _OrdenCompra = New ordencompra
            End If
            Return _OrdenCompra
        End Get
        Set(value As ordencompra)
            _OrdenCompra = value
        End Set
    End Property

    Private _Producto As producto
    Public Property Producto As producto
        Get
            If _Producto Is Nothing Then
                _Producto = New producto
            End If
            Return _Producto
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property

    Private _OrdenCompraLinea As ordencompra_linea
    Public Property OrdenCompraLinea As ordencompra_linea
        Get
            If _OrdenCompraLinea Is Nothing Then
                _OrdenCompraLinea = New ordencompra_linea
            End If
            Return _OrdenCompraLinea
        End Get
        Set(value As ordencompra_linea)
            _OrdenCompraLinea = value
        End Set
    End Property
    ''' <summary>
    ''' Copies the sorted sequence into a new list, so callers get a list ordered by razon_social
    ''' that is separate from the shared ClsEnumerados list, though the items are shared.
    ''' </summary>
    Public Function getListaProveedores() As List(Of proveedor)
        Dim lst_tmp As New List(Of proveedor)
        Dim lst = modEntities.ClsEnumerados.Instancia.lst_Proveedor.OrderBy(Function(p) p.razon_social)
        lst_tmp.AddRange(lst)
        Return lst_tmp
    End Function
    Public Function getListaSucursales() As List(Of sucursal)
        Dim lst_tmp As New List(Of sucursal)
        Dim lst = modEntities.ClsEnumerados.Instancia.lst_Sucursal.OrderBy(Function(s) s.nombre)
        lst_tmp.AddRange(lst)
        Return lst_tmp
    End Function
    Private _lstProducto As List(Of producto)
    Public Property lstProducto As List(Of producto)
        Get
            If _lstProducto Is Nothing Then
                _lstProducto = New List(Of producto)
            End If
            Return _lstProducto
        End Get
        Set(ByVal value As List(Of modEntities.producto))
            _lstProducto = value
        End Set
    End Property
    ''' <summary>
    ''' Backing store for lstArchivoOC. Setting the public property to Nothing makes the next read
    ''' start a new empty list; ImportarExcelOC relies on this.
    ''' </summary>
    Private Property _lstArchivoOC As List(Of item_arch_orden_compra)
    Public Property lstArchivoOC As List(Of item_arch_orden_compra)
        Get
            If _lstArchivoOC Is Nothing Then
                _lstArchivoOC = New List(Of item_arch_orden_compra)
            End If
            Return _lstArchivoOC
        End Get
        Set(ByVal value As List(Of item_arch_orden_compra))
            _lstArchivoOC = value
        End Set
    End Property
    Public Class item_arch_orden_compra
        Public Property cod_prod As String = ""
        Public Property descripcion As String = ""
        Public Property cantidad As Decimal
        Public Property costo As Decimal
        Public Property nombre_proveedor As String = ""
        Public Property str_error As String = ""
        ''' <summary>
        ''' Uses the matched supplier's razon_social when its id is positive. Otherwise it falls
        ''' back to the raw name read from the file, for example when the lookup failed.
        ''' </summary>
        Public ReadOnly Property vNombreProveedor As String
            Get
                If Proveedor.id > 0 Then
                    Return Proveedor.razon_social
                End If
                Return nombre_proveedor
            End Get
        End Property
        Private Property _Proveedor As proveedor
        Public Property Proveedor As proveedor
            Get
                If _Proveedor Is Nothing Then
                    _Proveedor = New proveedor
                End If
                Return _Proveedor
            End Get
            Set(value As proveedor)
                _Proveedor = value
            End Set
        End Property
        ''' <summary>
        ''' Each imported row carries a punto_de_pedido with the product, quantity and cost. These
        ''' are passed on to FrmOrdenCompra.
        ''' </summary>
        Private Property _PuntoPedido As modStock.ClsPuntoPedido.punto_de_pedido
        Public Property PuntoPedido As modStock.ClsPuntoPedido.punto_de_pedido
            Get
                If _PuntoPedido Is Nothing Then
                    _PuntoPedido = New modStock.ClsPuntoPedido.punto_de_pedido
                End If
                Return _PuntoPedido
            End Get
            Set(value As modStock.ClsPuntoPedido.punto_de_pedido)
                _PuntoPedido = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The header must be saved first, because InsertUpdate returns its id and each line needs that
    ''' id in ordencompra_id. This matters most for a new order, which has no id until this call.
    ''' </summary>
    Public Sub PersistirOrdenCompra()
        With Ordencompra
            .id = .InsertUpdate(getConn, gettrn)

            For Each x In .lst_OrdencompraLinea
                x.ordencompra_id = Ordencompra.id
                ' Lines marked with EstadoFila "D" are deleted. Every other line is inserted or
                ' updated, and all of them get the header id first.
                If x.EstadoFila = "D" Then
                    x.Delete(getConn, gettrn)
                Else
                    x.InsertUpdate(getConn, gettrn)
                End If

            Next
        End With
    End Sub

    ''' <summary>
    ''' Builds an autocomplete source from product descriptions and skips empty or whitespace-only
    ''' entries.
    ''' </summary>
    Public Function FindProductoDescripcion() As AutoCompleteStringCollection
        Dim pr = New producto
        Dim acsc = New AutoCompleteStringCollection
        For Each item In pr.getDescripcion
            If item.Trim.Length > 0 Then
                acsc.Add(item)
            End If
        Next
        Return acsc
    End Function

    Public Sub FindProductosFiltros(descCod As String, CodigoExacto As Boolean)

        Dim id_rubro As Integer = 0

        ' This overload filters only on the second argument, with rubro 0, and lets the caller
        ' choose exact code matching.
        lstProducto = producto.FillListByFilter(getConn, descCod,,, id_rubro,,,, 0, 0, False, 0, CodigoExacto)


    End Sub

    Public Sub FindProductosFiltros(Optional descCod As String = "", Optional Rubro As rubro = Nothing)

        Dim id_rubro As Integer = 0
        If Rubro IsNot Nothing Then
            id_rubro = Rubro.id
        End If

        ' Passes the same text in three filter positions, uses the rubro's id or 0 when none is
        ' given, and always asks for an exact code match.
        lstProducto = producto.FillListByFilter(getConn, descCod, descCod, descCod, id_rubro,,,, 0, 0, False, 0, True)


    End Sub
    Public Sub CrearOrdenesCompraFromArchivo()
        With Me.lstArchivoOC
            ' Drops rows with any str_error, groups the rest by Proveedor.id, and sorts the groups
            ' by razon_social in descending order. For example, three valid rows, two for supplier
            ' 5 and one for supplier 7, open two forms.
            Dim Ordenes = (From x In .Where(Function(r) String.IsNullOrWhiteSpace(r.str_error)) Group x By x.Proveedor.id Into Group Select Prov = Group.First().Proveedor, lstLineas = Group.ToList()).OrderByDescending(Function(b) b.Prov.razon_social).ToList()
            For Each item In Ordenes
                ' The form receives each row's punto_de_pedido, not the item itself.
                Dim Lineas = (From x In item.lstLineas Select x.PuntoPedido).ToList
                Dim frm As New FrmOrdenCompra(item.Prov, ClsVariablesSesion.Instancia, False, "COMPRA", Lineas)
                Dim frmp = modPermisos.ClsPermisos.loadForm(frm, False)
                With frmp
                    ' With no MDI parent, each generated order opens as its own top-level window.
                    .MdiParent = Nothing
                    .Show()
                End With
            Next
        End With
    End Sub
    Public Sub ImportarArchivoOrdenCompra()

        Dim Ta As DataTable
        Dim excep_file As String = ""
        ' If Imports4Excel returns Nothing, the import does nothing. Otherwise only the first
        ' table of the workbook is processed.
        Dim ds = modFunciones.FuncUtiles.Imports4Excel(excep_file)
        Try
            If ds IsNot Nothing Then
                Ta = ds.Tables(0)
                ImportarExcelOC(Ta)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Private Sub ImportarExcelOC(ByRef Table As DataTable)

        ' Returns the first missing column name. An empty string means all required columns are
        ' present.
        Dim ColumnaFaltante = ControlarColumnasArchOC(Table)
        If ColumnaFaltante.Length = 0 Then
            ' Throws away the items from any earlier import, so the list holds only this file's
            ' rows.
            lstArchivoOC = Nothing
            Dim fs As New Form
            Dim pb As New ProgressBar
            Dim lp As New Label

            fs = modFunciones.FuncUtiles.FormularioProgreso(pb, lp)
            ' The bar advances once per table row, skipped rows included, so it ends at its
            ' maximum.
            pb.Maximum = Table.Rows.Count

            fs.Show()
            Try
                For Each r As DataRow In Table.Rows
                    Dim cod_producto As String = ""
                    ' A null or blank Codigo leaves cod_producto empty, and the row is then
                    ' skipped without creating an item.
                    If Not r.IsNull("Codigo") AndAlso Not String.IsNullOrWhiteSpace(CStr(r.Item("Codigo"))) Then
                        cod_producto = CStr(r.Item("Codigo"))
                        cod_producto = cod_producto.Trim
                    End If

                    ' Duplicate codes keep only the first row. For example, "A1" and " A1 " are
                    ' equal after trimming, so the second row is ignored.
                    If Not String.IsNullOrWhiteSpace(cod_producto) AndAlso Not lstArchivoOC.Exists(Function(x) x.cod_prod = cod_producto) Then

                        Dim itemOC As New ClsOrdenCompra.item_arch_orden_compra
                        With itemOC
                            .cod_prod = cod_producto
                            ' Clearing the field makes the PuntoPedido getter create a new
                            ' punto_de_pedido on the next access, which the following line uses.
                            .PuntoPedido = Nothing
                            .PuntoPedido.se_indico_cantidad = True

                            Dim pr As New producto
                            If Not String.IsNullOrWhiteSpace(cod_producto) Then
                                pr = ObtenerProductoByCod(cod_producto)
                                ' A positive id means the barcode lookup found the product.
                                ' Otherwise the row is kept but marked with an error.
                                If pr.id > 0 Then
                                    .PuntoPedido.Producto = pr
                                Else
                                    .str_error += $"No se encontró el producto con el cód.: {cod_producto}"
                                End If
                            Else
                                .str_error = "No se indicó el código del producto."
                            End If
                            If Not r.IsNull("Descripcion") Then
                                .descripcion = CStr(r.Item("Descripcion"))
                            End If
                            If Not r.IsNull("Pedido") Then
                                ' A Pedido value that CDec cannot convert throws. The catch below
                                ' then closes the progress form and ends the whole import.
                                .cantidad = CDec(r.Item("Pedido"))
                                .PuntoPedido.cant_indicada = .cantidad
                            End If

                            ' When Pedido is null, cantidad keeps its default of zero, so this
                            ' error is recorded.
                            If .cantidad <= 0 Then
                                .str_error += " La cantidad pedida debe ser mayor a cero."
                            End If
                            ' A blank description in the file is replaced by the found product's
                            ' description.
                            If String.IsNullOrWhiteSpace(.descripcion) AndAlso pr.id > 0 Then
                                .descripcion = pr.descripcion
                            End If
                            ' Unlike Pedido, a non-numeric cost is checked with IsNumeric first.
                            ' It leaves costo at zero, and the check below then flags it.
                            If Not r.IsNull("Costo Reposicion") AndAlso IsNumeric(r.Item("Costo Reposicion")) Then
                                .costo = CDec(r.Item("Costo Reposicion"))
                                .PuntoPedido.costo_reposicion = .costo
                            End If
                            If .costo <= 0 Then
                                .str_error += " El costo de reposición debe ser mayor a cero."
                            End If

                            ' A null, blank or unknown supplier each add an error. Rows with any
                            ' of these are then left out of the generated orders.
                            If Not r.IsNull("Proveedor") Then
                                Dim str_cuit As String = ""
                                str_cuit = CStr(r.Item("Proveedor"))
                                .nombre_proveedor = str_cuit.Trim
                                If Not String.IsNullOrWhiteSpace(.nombre_proveedor) Then
                                    Dim pro = ObtenerProveedorByNombre(CStr(r.Item("Proveedor")))
                                    If pro.id > 0 Then
                                        .Proveedor = pro
                                    Else
                                        .str_error += $"No se encontró el prov.: {.nombre_proveedor}"
                                    End If
                                Else
                                    .str_error += "No se indicó el Proveedor"
                                End If
                            Else
                                .str_error += "No se indicó el Proveedor"
                            End If
                        End With
                        Me.lstArchivoOC.Add(itemOC)
                    End If

                    pb.Value += 1
                    lp.Text = "Cargando Lineas: " & CStr(pb.Value) & " de " & CStr(pb.Maximum)
                    ' Lets the progress window repaint while this loop runs on the UI thread.
                    Application.DoEvents()
                Next
                fs.Close()
            Catch ex As Exception
                ' The progress form is closed on both the success path and the failure path before
                ' the exception goes up.
                fs.Close()
                Throw New Exception(ex.Message)
            End Try
        Else
            Throw New Exception("Error en el formato Excel. Falta la columna " & ColumnaFaltante & ". Por favor corregir para poder procesar.")
        End If
    End Sub
    ''' <summary>
    ''' FillproductoByCodBar fills the new instance. Callers treat id &gt; 0 as found.
    ''' </summary>
    Private Function ObtenerProductoByCod(Codigo As String) As producto
        Dim pr As New producto
        pr.FillproductoByCodBar(Codigo, getConn)
        Return pr
    End Function
    ''' <summary>
    ''' Takes the first supplier that FillListByVarios returns for the name. With no match, the new
    ''' empty proveedor is returned, and the caller checks its id.
    ''' </summary>
    Private Function ObtenerProveedorByNombre(nombreProv As String) As proveedor
        Dim prv As New proveedor
        Dim lstProv = prv.FillListByVarios(getConn, nombreProv, "", False, False)
        If lstProv.Any Then
            prv = lstProv.First
        End If
        Return prv
    End Function
    ''' <summary>
    ''' Checks the columns in a fixed order and reports only the first one missing. The names must
    ''' match the workbook headers exactly, for example "Costo Reposicion".
    ''' </summary>
    Private Function ControlarColumnasArchOC(Ta As DataTable) As String
        With Ta
            If Not .Columns.Contains("Codigo") Then
                Return "Codigo"
            ElseIf Not .Columns.Contains("Descripcion") Then
                Return "Descripcion"
            ElseIf Not .Columns.Contains("Pedido") Then
                Return "Pedido"
            ElseIf Not .Columns.Contains("Costo Reposicion") Then
                Return "Costo Reposicion"
            ElseIf Not .Columns.Contains("Proveedor") Then
                Return "Proveedor"
            End If
        End With
        Return ""
    End Function
End Class
