' Handles purchase orders: it keeps the current order, line and product in lazily created
' properties, saves an order with its lines, and runs product searches. It also imports a
' spreadsheet of orders. ImportarArchivoOrdenCompra reads the file and checks every row into
' lstArchivoOC, recording problems as text in each item. CrearOrdenesCompraFromArchivo then reads
' that list, so it must run after the import. It groups the rows that have no errors by supplier
' and opens one purchase-order form for each supplier.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports modEntities
Imports modStock
Imports modFunciones.FuncUtiles
Imports System.Runtime.CompilerServices
Imports modFunciones
Imports modServicios
Imports modPermisos
Imports MySql.Data.MySqlClient

Public Class ClsOrdenCompra
    Inherits ClsMain

    Private _OrdenCompraLinea As ordencompra_linea
    Private _OrdenCompra As ordencompra
    Private _Producto As producto
    Private _lstProducto As List(Of producto)
    Private Property _lstArchivoOC As List(Of item_arch_orden_compra)
    ''' <summary>
    ''' One imported spreadsheet row. Validation messages are appended to str_error, and only rows
    ''' whose str_error is blank are later turned into orders.
    ''' </summary>
    Public Class item_arch_orden_compra
        Public Property cod_prod As String = ""
        Public Property descripcion As String = ""
        Public Property cantidad As Decimal
        Public Property costo As Decimal
        Public Property nombre_proveedor As String = ""
        Public Property str_error As String = ""

        ''' <summary>
        ''' Shows the name of the matched supplier when one was found (id &gt; 0), otherwise the raw
        ''' name typed in the file. Reading Proveedor here never gives Nothing, because its getter
        ''' creates an instance.
        ''' </summary>
        Public ReadOnly Property vNombreProveedor As String
            Get
                If Proveedor.id > 0 Then
                    vNombreProveedor = Proveedor.razon_social
                Else
                    vNombreProveedor = nombre_proveedor
                End If
            End Get
        End Property
        Private Property _Proveedor As proveedor
        Public Property Proveedor As proveedor
            Get
                ' Lazy creation means that assigning Nothing just resets the value: the next read
                ' returns a new, empty proveedor.
                If _Proveedor Is Nothing Then
                    _Proveedor = New proveedor
                End If
                Return _Proveedor
            End Get
            Set(value As proveedor)
                _Proveedor = value
            End Set
        End Property

        Private Property _PuntoPedido As ClsPuntoPedido.punto_de_pedido
        Public Property PuntoPedido As ClsPuntoPedido.punto_de_pedido
            Get
                ' Same lazy reset as Proveedor, which the import uses by assigning Nothing and
                ' then writing straight into the new instance.
                If _PuntoPedido Is Nothing Then
                    _PuntoPedido = New ClsPuntoPedido.punto_de_pedido
                End If
                Return _PuntoPedido
            End Get
            Set(value As ClsPuntoPedido.punto_de_pedido)
                _PuntoPedido = value
            End Set
        End Property
    End Class


    Public Property Ordencompra As ordencompra
        Get
            If _OrdenCompra Is Nothing Then
                _OrdenCompra = New ordencompra
            End If
            Return _OrdenCompra
        End Get
        Set(value As ordencompra)
            _OrdenCompra = value
        End Set
    End Property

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
    ''' Returns a new list of the shared supplier entries sorted by razon_social, so adding or
    ''' removing items in the result leaves the cached ClsEnumerados list unchanged.
    ''' </summary>
    Public Function getListaProveedores() As List(Of proveedor)
        Dim _lst_prov As New List(Of proveedor)
        Dim _lst As List(Of proveedor) = ClsEnumerados.Instancia.lst_Proveedor
        Dim _lst_ord = _lst.OrderBy(Function(p) p.razon_social)

        _lst_prov.AddRange(_lst_ord)
        Return _lst_prov
    End Function

    ''' <summary>
    ''' Same pattern as getListaProveedores, sorted by sucursal nombre.
    ''' </summary>
    Public Function getListaSucursales() As List(Of sucursal)
        Dim _lst_s As New List(Of sucursal)
        Dim _lst As List(Of sucursal) = ClsEnumerados.Instancia.lst_Sucursal
        Dim _lst_ord = _lst.OrderBy(Function(s) s.nombre)

        _lst_s.AddRange(_lst_ord)
        Return _lst_s
    End Function


    ''' <summary>
    ''' Saves the header first because its returned id is needed as the foreign key of each line.
    ''' Lines marked "D" in EstadoFila are deleted and every other line is inserted or updated, all
    ''' on the connection and transaction supplied by the base class.
    ''' </summary>
    Public Sub PersistirOrdenCompra()

        With Ordencompra
            .id = .InsertUpdate(getConn, gettrn)

            For Each li As ordencompra_linea In .lst_OrdencompraLinea
                li.ordencompra_id = Ordencompra.id
                If li.EstadoFila = "D" Then
                    li.Delete(getConn, gettrn)
                Else
                    li.InsertUpdate(getConn, gettrn)
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Builds the autocomplete source from product descriptions, skipping descriptions that are
    ''' empty or whitespace only.
    ''' </summary>
    Public Function FindProductoDescripcion() As AutoCompleteStringCollection

        Dim _Producto As New producto
        Dim _lst As New AutoCompleteStringCollection

        For Each _prod_desc As String In _Producto.getDescripcion
            If _prod_desc.Trim.Length > 0 Then
                _lst.Add(_prod_desc)
            End If
        Next
        Return _lst
    End Function


    Public Property lstProducto As List(Of producto)
        Get
            If _lstProducto Is Nothing Then
                _lstProducto = New List(Of producto)
            End If
            Return _lstProducto
        End Get
        Set(value As List(Of producto))
            _lstProducto = value
        End Set
    End Property

    ''' <summary>
    ''' Searches by code or description text only, with rubro id 0, and passes the exact-code flag
    ''' through to FillListByFilter.
    ''' </summary>
    Public Sub FindProductosFiltros(descCod As String, CodigoExacto As Boolean)
        Dim _idRubro As Integer = 0
        lstProducto = producto.FillListByFilter(getConn, descCod, "", "", _idRubro, , , , , , , , CodigoExacto)

    End Sub

    Public Sub FindProductosFiltros(Optional descCod As String = "", Optional Rubro As rubro = Nothing)
        Dim _idRubro As Integer = 0
        If Rubro IsNot Nothing Then
            _idRubro = Rubro.id

        End If

        ' The same search text goes into all three text filters. The rubro id is 0 when no rubro
        ' is given.
        lstProducto = producto.FillListByFilter(getConn, descCod, descCod, descCod, _idRubro)

    End Sub

    Public Sub CrearOrdenesCompraFromArchivo()

        ' Keeps only rows without errors, groups them by supplier id, takes the first row's
        ' Proveedor as the group's supplier and orders the groups by razon_social descending. For
        ' example, rows A and B for supplier 5 plus row C for supplier 7 with an error give one
        ' group: supplier 5 with two lines.
        Dim _lstProvdrs = From r In lstArchivoOC
                            Where String.IsNullOrWhiteSpace(r.str_error) Group By id = r.Proveedor.id Into Group
                            Select Prov = Group.First.Proveedor, lstLineas = Group.ToList Order By Prov.razon_social Descending

        For Each Prov In _lstProvdrs.ToList
            ' The form receives the PuntoPedido built for each line, which carries the product,
            ' quantity and cost taken from the file.
            Dim lstPtoPedido = (From l In Prov.lstLineas
                                Select l.PuntoPedido).ToList

            Dim f = ClsPermisos.loadForm(New FrmOrdenCompra(Prov.Prov, modEntities.ClsVariablesSesion.Instancia, False, "COMPRA", lstPtoPedido), False)
            ' Clearing MdiParent makes each order form a separate top-level window.
            f.MdiParent = Nothing
            f.Show()
        Next

    End Sub

    Public Property lstArchivoOC As List(Of item_arch_orden_compra)
        Get
            If _lstArchivoOC Is Nothing Then
                _lstArchivoOC = New List(Of item_arch_orden_compra)
            End If
            Return _lstArchivoOC
        End Get
        Set(value As List(Of item_arch_orden_compra))
            _lstArchivoOC = value
        End Set
    End Property

    Public Sub ImportarArchivoOrdenCompra()

        Dim Table As DataTable
        Dim _daMain As DataSet
        Dim _Msg As String = ""

        ' Reads the chosen spreadsheet into a DataSet. When the result is Nothing, nothing is
        ' imported.
        _daMain = Imports4Excel(_Msg)

        Try
            If Not _daMain Is Nothing Then
                ' Only the first sheet/table of the DataSet is processed.
                Table = _daMain.Tables(0)
                ImportarExcelOC(Table)
            End If
        Catch ex As Exception
            ' Rethrows as a plain Exception carrying the same message for the caller to show.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Private Sub ImportarExcelOC(ByRef Table As DataTable)

        Dim _Msg As String = ""
        ' Column validation comes first, so a badly shaped file is rejected before any row is
        ' read.
        _Msg = ControlarColumnasArchOC(Table)

        If _Msg.Length = 0 Then
            ' Setting Nothing makes the getter create a new empty list, which discards the rows of
            ' any earlier import.
            lstArchivoOC = Nothing
            Dim _frm_Progress As New Form
            Dim _pBar As New ProgressBar
            Dim _lblProgress As New Label

            _frm_Progress = FormularioProgreso(_pBar, _lblProgress)

            ' The bar advances once per table row, including skipped rows, so it ends exactly at
            ' Maximum.
            _pBar.Maximum = Table.Rows.Count

            _frm_Progress.Show()
            Try
                For Each r As DataRow In Table.Rows

                    Dim cod_prod = ""


                    If Not r.IsNull("Codigo") AndAlso Not String.IsNullOrWhiteSpace(r("Codigo")) Then
                        cod_prod = r("Codigo")
                        cod_prod = cod_prod.Trim
                    End If


                    ' Rows with a blank code, or with a trimmed code that is already in the list,
                    ' are skipped without an error, so the first occurrence wins. For example, two
                    ' rows with "A1" leave only the first.
                    If Not String.IsNullOrWhiteSpace(cod_prod) AndAlso Not lstArchivoOC.Exists(Function(x) x.cod_prod = cod_prod) Then
                        Dim c As New item_arch_orden_compra

                        With c
                            .cod_prod = cod_prod
                            ' Resets the punto de pedido to a new instance and marks it as having
                            ' an explicitly given quantity.
                            .PuntoPedido = Nothing
                            .PuntoPedido.se_indico_cantidad = True
                            Dim prod = New producto

                            If Not String.IsNullOrWhiteSpace(cod_prod) Then
                                prod = ObtenerProductoByCod(cod_prod)
                                If prod.id > 0 Then
                                    .PuntoPedido.Producto = prod
                                Else
                                    ' Messages are concatenated into str_error, so one row can
                                    ' gather several problems.
                                    .str_error += $"No se encontró el producto con el cód.: {cod_prod}"
                                End If
                            Else
                                .str_error = "No se indicó el código del producto."
                            End If


                            If Not r.IsNull("Descripcion") Then
                                .descripcion = r("Descripcion")
                            End If

                            If Not r.IsNull("Pedido") Then
                                ' The cell is converted implicitly to Decimal. A value that cannot
                                ' convert throws, which closes the progress form and stops the
                                ' whole import.
                                .cantidad = r("Pedido")
                                .PuntoPedido.cant_indicada = .cantidad
                            End If

                            ' A missing Pedido leaves cantidad at its default of 0, so it is
                            ' flagged here as well.
                            If .cantidad <= 0 Then
                                .str_error += $" La cantidad pedida debe ser mayor a cero."
                            End If

                            ' When the file has no description, the description of the matched
                            ' product is used instead.
                            If String.IsNullOrWhiteSpace(.descripcion) Then
                                If prod.id > 0 Then
                                    .descripcion = prod.descripcion
                                End If
                            End If

                            ' A non-numeric cost is ignored, leaving costo at 0, so the check
                            ' below flags it.
                            If Not r.IsNull("Costo Reposicion") AndAlso IsNumeric(r("Costo Reposicion")) Then
                                .costo = r("Costo Reposicion")
                                .PuntoPedido.costo_reposicion = .costo
                            End If

                            If .costo <= 0 Then
                                .str_error += $" El costo de reposición debe ser mayor a cero."
                            End If

                            ' A missing, blank or unknown supplier each add a message. A match is
                            ' found with ObtenerProveedorByNombre and stored on the item.
                            If Not r.IsNull("Proveedor") Then
                                Dim _proveedor As proveedor
                                Dim Prov As String = ""
                                Prov = r("Proveedor")
                                .nombre_proveedor = Prov.Trim

                                If Not String.IsNullOrWhiteSpace(.nombre_proveedor) Then
                                    _proveedor = ObtenerProveedorByNombre(r("Proveedor"))
                                    If _proveedor.id > 0 Then
                                        .Proveedor = _proveedor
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
                        ' Rows are added even when they have errors, so they can be listed to the
                        ' user. Only CrearOrdenesCompraFromArchivo filters them out.
                        lstArchivoOC.Add(c)
                    End If

                    _pBar.Value += 1
                    _lblProgress.Text = "Cargando Lineas: " & _pBar.Value & " de " & _pBar.Maximum
                    ' Lets the progress form repaint while the loop runs on the UI thread.
                    Application.DoEvents()
                Next

                _frm_Progress.Close()

            Catch ex As Exception
                ' Closes the progress window before rethrowing, so it does not stay open after a
                ' failure.
                _frm_Progress.Close()
                Throw New Exception(ex.Message)
            End Try
        Else
            Throw New Exception("Error en el formato Excel. Falta la columna " & _Msg & ". Por favor corregir para poder procesar.")
        End If

    End Sub
    ''' <summary>
    ''' Checks the required columns in a fixed order and returns the first one missing, or an empty
    ''' string when all are present. For example, a sheet lacking both Pedido and Proveedor returns
    ''' "Pedido".
    ''' </summary>
    Private Function ControlarColumnasArchOC(ByVal Ta As DataTable) As String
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
            Else
                Return ""
            End If
        End With

    End Function

    ''' <summary>
    ''' Always returns a producto instance, whether or not a product was found. Callers treat id
    ''' &gt; 0 as found.
    ''' </summary>
    Private Function ObtenerProductoByCod(Codigo As String) As producto
        ObtenerProductoByCod = New producto
        With ObtenerProductoByCod
            .FillproductoByCodBar(Codigo, Me.getConn)

        End With

    End Function

    ''' <summary>
    ''' Returns the first supplier matched by FillListByVarios, or a new empty proveedor when none
    ''' matches. Callers test id &gt; 0.
    ''' </summary>
    Private Function ObtenerProveedorByNombre(nombreProv As String) As proveedor

        ObtenerProveedorByNombre = New proveedor
        With ObtenerProveedorByNombre
            Dim Prov = .FillListByVarios(getConn, nombreProv)

            If Prov.Any Then
                ObtenerProveedorByNombre = Prov.First
            End If
        End With
    End Function


End Class
