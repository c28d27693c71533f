' Imports a spreadsheet of prices, matches each row to a product or to a work-price record, and
' then writes the new amounts to the database. ImportarExcel loads the first table,
' ControlarColumnasGenericos renames its headers to canonical names and checks that the required
' ones exist, and ImportarExcelPreciosGenericos fills lstPreciosGenericos with matched rows and
' lstCodigosNoEncontrados with text for rows that matched nothing. ActualiarPrecios must be called
' afterwards with the same file type, because it walks lstPreciosGenericos and sends each entry to
' ActualizarPrecioVenta or ActualizarTrabajoPrecio. The type character "P" selects products, and
' any other value selects work prices.
Imports MySql.Data.MySqlClient
Imports modEntities
Imports modFunciones

Friend Class ClsImportar
    Inherits modEntities.ClsMain

    ''' <summary>
    ''' Set only when ImportarExcel receives a value, so a True stays in force for later imports
    ''' until a call passes False explicitly.
    ''' </summary>
    Private _CambiarFormato As Boolean = False
    Private _lstPreciosGenericos As List(Of RegistroGenerico)
    ''' <summary>
    ''' Reading the property never returns Nothing, because the getter creates an empty list on
    ''' demand; setting it to Nothing therefore acts as a reset.
    ''' </summary>
    Public Property lstPreciosGenericos() As List(Of RegistroGenerico)
        Get
            If _lstPreciosGenericos Is Nothing Then
                _lstPreciosGenericos = New List(Of RegistroGenerico)
            End If
            Return _lstPreciosGenericos
        End Get
        Set(ByVal value As List(Of RegistroGenerico))
            _lstPreciosGenericos = value
        End Set
    End Property

    Private Property _lstCodigosNoEncontrados As List(Of String)
    ''' <summary>
    ''' Holds one readable line per spreadsheet row that matched no record, and like
    ''' lstPreciosGenericos it is recreated empty when read after being set to Nothing.
    ''' </summary>
    Public Property lstCodigosNoEncontrados() As List(Of String)
        Get
            If _lstCodigosNoEncontrados Is Nothing Then
                _lstCodigosNoEncontrados = New List(Of String)
            End If
            Return _lstCodigosNoEncontrados
        End Get
        Set(ByVal value As List(Of String))
            _lstCodigosNoEncontrados = value
        End Set
    End Property

    Public Sub ImportarExcel(TipoArchivo As Char, Optional cambiarFormato As Boolean? = Nothing)
        Dim Tbl As New DataTable
        Dim ds As New DataSet
        ' Omitting the argument leaves _CambiarFormato at whatever an earlier call set.
        If cambiarFormato.HasValue Then
            _CambiarFormato = cambiarFormato
        End If
        Dim Path As String = ""
        ds = FuncUtiles.Imports4Excel(Path)
        Try
            ' A Nothing result ends the import without touching either list, so they keep the
            ' contents of any earlier import; only the first table of the DataSet is read.
            If Not ds Is Nothing Then
                Tbl = ds.Tables(0)
                ImportarExcelPreciosGenericos(Tbl, TipoArchivo)
            End If
        Catch ex As Exception
            ' Any failure is raised again as a plain Exception that carries only the original
            ' message.
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Private Sub ImportarExcelPreciosGenericos(T As DataTable, TipoArchivo As Char)
        Dim columnasFaltantes As String = ""

        ' The check also renames the table's columns in place, so every later lookup by "codigo",
        ' "cod_prov", "id" or "precio" depends on it running first.
        columnasFaltantes = ControlarColumnasGenericos(T, TipoArchivo)
        ' If a required column is missing, the returned text is not used here and both lists keep
        ' their earlier contents.
        If columnasFaltantes.Length = 0 Then
            ' Both lists are reset only after the columns pass, so a rejected file does not clear
            ' a previous import.
            lstPreciosGenericos = Nothing
            lstCodigosNoEncontrados = Nothing
            Dim lstCodBar As New List(Of String)
            ' Collects every non-null provider code first, so products can be loaded in one call
            ' instead of one query per row.
            For Each r As DataRow In T.Rows
                Dim cli_cols = (From c As DataColumn In r.Table.Columns Where FuncUtiles.Sin_Acentos(c.ColumnName.ToLower.Trim) = "cod_prov").Any
                If cli_cols AndAlso Not r.IsNull("cod_prov") Then
                    lstCodBar.Add(r.Item("cod_prov"))
                End If
            Next
            Dim lstProd = producto.FillListByLstCodBarProveedor(lstCodBar, ClsVariablesSesion.Instancia.getConn)
            For Each row As DataRow In T.Rows
                Dim MiPrecio As New RegistroGenerico
                With MiPrecio
                    If TipoArchivo = "P" Then
                        If row.Table.Columns.Contains("cod_prov") Then
                            ' When cod_prov exists, matching uses only the batch-loaded list and
                            ' the codigo column is ignored. If Find returns Nothing, the Producto
                            ' getter replaces it with a fresh producto, so .Producto.id can still
                            ' be read.
                            .Producto = lstProd.Find(Function(x) x.cod_bar_proveedor = row("cod_prov"))
                        Else
                            BuscarProducto(row, MiPrecio)
                        End If
                        If .Producto.id > 0 Then
                            If Not row.IsNull("precio") Then
                                MiPrecio.precio = row("precio")
                                ' Math.Round with no mode rounds halves to even, so 12.5 becomes
                                ' 12 and 13.5 becomes 14. The parameter is read again for each row
                                ' and each amount.
                                If CBool(parametro.GetValor("PRECIO_REDONDO", "0", "Indica si los precios seran redondeados 1=SI 0=NO")) Then
                                    MiPrecio.precio = Math.Round(MiPrecio.precio, 0)
                                End If
                            End If
                            If row.Table.Columns.Contains("costo") AndAlso Not row.IsNull("costo") Then
                                If _CambiarFormato Then
                                    ' The cell text has its dots turned into commas before
                                    ' conversion to Decimal, so 12.50 is converted as 12,50;
                                    ' without this setting the cell is converted as it stands.
                                    MiPrecio.costo = Replace(row("costo"), ".", ",")
                                Else
                                    MiPrecio.costo = row("costo")
                                End If
                                If CBool(parametro.GetValor("PRECIO_REDONDO", "0", "Indica si los precios seran redondeados 1=SI 0=NO")) Then
                                    MiPrecio.costo = Math.Round(MiPrecio.costo, 0)
                                End If
                            End If
                            MiPrecio.cod_prov = MiPrecio.Producto.cod_bar_proveedor
                            MiPrecio.descripcion = MiPrecio.Producto.descripcion
                            lstPreciosGenericos.Add(MiPrecio)
                        Else
                            ' The text uses the codigo column when present, otherwise cod_prov,
                            ' and formats the price as currency in the current culture, for
                            ' example "Código: 123 --> Precio: $45.00".
                            Dim cat As String = "Código: " & If(row.Table.Columns.Contains("codigo"), row("codigo"), row("cod_prov")) & " --> Precio: " & String.Format("{0:C2}", row("precio"))
                            lstCodigosNoEncontrados.Add(cat)
                        End If
                    Else
                        ' Work-price rows are always looked up by the id column; a codigo column
                        ' alone never finds a record.
                        BuscarTrabajo(row, MiPrecio)
                        If MiPrecio.TrabajoPrecio.id > 0 Then
                            If Not row.IsNull("precio") Then
                                MiPrecio.precio = row("precio")
                                If CBool(parametro.GetValor("PRECIO_REDONDO", "0", "Indica si los precios seran redondeados 1=SI 0=NO")) Then
                                    MiPrecio.precio = Math.Round(MiPrecio.precio, 0)
                                End If
                            End If
                            MiPrecio.descripcion = MiPrecio.TrabajoPrecio.observacion
                            lstPreciosGenericos.Add(MiPrecio)
                        Else
                            ' This falls back to the id column when no codigo column exists,
                            ' mirroring the product branch.
                            Dim cat As String = "Código: " & If(row.Table.Columns.Contains("codigo"), row("codigo"), row("id")) & " --> Precio: " & String.Format("{0:C2}", row("precio"))
                            lstCodigosNoEncontrados.Add(cat)
                        End If
                    End If

                End With
            Next
        End If
    End Sub
    ''' <summary>
    ''' Tries the barcode in codigo first and falls back to the provider code only while the filled
    ''' product's id is still 0. The product found, or an unfilled one, is always assigned, so
    ''' callers test Producto.id.
    ''' </summary>
    Private Sub BuscarProducto(F As DataRow, R As RegistroGenerico)
        Dim MiProducto As New producto
        With R
            Dim cod_bar = (From c As DataColumn In F.Table.Columns Where FuncUtiles.Sin_Acentos(c.ColumnName.ToLower.Trim) = "codigo").Any
            If cod_bar AndAlso Not F.IsNull("codigo") Then
                .codigo = F.Item("codigo")
                MiProducto.FillproductoByCodBar(.codigo, ClsVariablesSesion.Instancia.getConn)
            End If
            If MiProducto.id = 0 Then
                Dim cod_prov = (From c As DataColumn In F.Table.Columns Where FuncUtiles.Sin_Acentos(c.ColumnName.ToLower.Trim) = "cod_prov").Any
                If cod_prov AndAlso Not F.IsNull("cod_prov") Then
                    .cod_prov = F.Item("cod_prov")
                    MiProducto.FillproductoByCodProveedor(.cod_prov, ClsVariablesSesion.Instancia.getConn)
                End If
            End If
            .Producto = MiProducto
        End With
    End Sub
    Private Sub BuscarTrabajo(F As DataRow, R As RegistroGenerico)
        Dim MiTrabajoPrecio As New trabajo_precio
        With R
            ' Besides filling the record, this copies its nro_trabajo into codigo, so the row's
            ' own codigo value is not used.
            If F.Table.Columns.Contains("id") AndAlso Not F.IsNull("id") Then
                .id = F.Item("id")
                MiTrabajoPrecio.FillBytrabajo_precio(.id, ClsVariablesSesion.Instancia.getConn)
                .codigo = MiTrabajoPrecio.nro_trabajo
            End If
            .TrabajoPrecio = MiTrabajoPrecio
        End With
    End Sub
    ''' <summary>
    ''' Maps the header spellings accepted for each file type to canonical names, then returns the
    ''' first missing requirement as text, or an empty string when the table is usable. For example,
    ''' a "Cod.Prov." header becomes "cod_prov" for product files, and "nro_trabajo" becomes
    ''' "codigo" for work files.
    ''' </summary>
    Private Function ControlarColumnasGenericos(Ta As DataTable, TipoArchivo As Char) As String
        For Each Dc As DataColumn In Ta.Columns

            If TipoArchivo = "P" Then

                ' The exact "Código" test catches that header even when the lower-cased,
                ' normalized form does not match "codigo".
                If FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "codigo" OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "cod.bar." OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "cod_bar" OrElse Dc.ColumnName = "Código" Then
                    Dc.ColumnName = "codigo"
                End If
                If FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "cod.prov." OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "codigo_prov" OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "cod_prov" OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "cod_proveedor" OrElse Dc.ColumnName.ToLower = "cod#prov#" Then
                    Dc.ColumnName = "cod_prov"
                End If
            Else
                If FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "codigo" OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "nro_trabajo" OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "nro.trabajo" Then
                    Dc.ColumnName = "codigo"
                End If
            End If

            ' The id and precio renames apply to both file types and run after the type-specific
            ' renames, on the possibly renamed column.
            If FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "id" OrElse FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "i.d." Then
                Dc.ColumnName = "id"
            End If
            If FuncUtiles.Sin_Acentos(Dc.ColumnName.ToLower.Trim) = "precio" Then
                Dc.ColumnName = "precio"
            End If
        Next
        With Ta
            If TipoArchivo = "P" Then
                ' Product files need at least one of the two code columns plus precio; work files
                ' need id or codigo plus precio.
                If Not .Columns.Contains("codigo") AndAlso Not .Columns.Contains("cod_prov") Then
                    Return "codigo o sino cod.prov."
                End If
                If Not .Columns.Contains("precio") Then
                    Return "precio"
                End If
            Else
                If Not .Columns.Contains("id") AndAlso Not .Columns.Contains("codigo") Then
                    Return "id o codigo"
                End If
                If Not .Columns.Contains("precio") Then
                    Return "precio"
                End If
            End If
        End With
        Return ""
    End Function
    Public Sub ActualiarPrecios(TipoArchivo As Char, listaPrecioId As Integer)
        Dim FrmProgreso As New Form
        Dim Progreso As New ProgressBar
        Dim label As New Label
        Try
            ' The progress bar and label passed in are the ones shown on the returned form, so
            ' updating them here moves its display.
            FrmProgreso = FuncUtiles.FormularioProgreso(Progreso, label)
            Progreso.Value = 0
            ' With an empty list the loop never runs, so the percentage below never divides by a
            ' zero Maximum.
            Progreso.Maximum = lstPreciosGenericos.Count
            FrmProgreso.Show()
            For Each precio As RegistroGenerico In lstPreciosGenericos
                If Not precio Is Nothing Then
                    Try
                        ' TipoArchivo must match the import, because only that branch's object,
                        ' either Producto or TrabajoPrecio, was filled for each entry.
                        If TipoArchivo = "P" Then
                            ActualizarPrecioVenta(precio.Producto, precio.precio, precio.costo, listaPrecioId)
                        Else
                            ActualizarTrabajoPrecio(precio.TrabajoPrecio, precio.precio)
                        End If
                    Catch ex As Exception
                        ' The first failing entry stops the whole update; entries already written
                        ' stay written, and the outer handler closes the form.
                        Throw New Exception(ex.Message)
                    End Try
                End If
                Progreso.Value += 1
                ' For example, after 3 of 8 entries the label shows 37.5%.
                label.Text = "Actualizando Precios " & Math.Round((Progreso.Value * 100) / Progreso.Maximum, 2) & "%"
                ' Lets the form repaint and process input during the loop, which runs on the UI
                ' thread.
                Application.DoEvents()
            Next
            FrmProgreso.Close()
        Catch ex As Exception
            FrmProgreso.Close()
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Private Sub ActualizarPrecioVenta(Producto As producto, precio As Decimal, costo As Decimal, listaPrecio As Integer)
        Dim PrecioActual As New producto_calculo
        Dim PrecioNuevo As Decimal
        ' Only one amount is written per entry: a positive cost updates "COSTO BRUTO" and the sale
        ' price is then ignored; otherwise the sale price updates "PRECIO VENTA".
        If costo > 0 Then
            PrecioActual = Producto.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "COSTO BRUTO")
            PrecioNuevo = costo
        Else
            PrecioActual = Producto.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "PRECIO VENTA")
            PrecioNuevo = precio
        End If
        If Not PrecioActual Is Nothing Then
            ' When the amount changes, the old amount is first saved as a history row and then
            ' overwritten; an equal amount writes nothing.
            If PrecioActual.importe <> PrecioNuevo Then
                Dim ph As New producto_calculo_historico
                With ph
                    .empresa_id = PrecioActual.empresa_id
                    .moneda_id = PrecioActual.moneda_id
                    .producto_id = PrecioActual.producto_id
                    .tipo_producto_calculo_id = PrecioActual.tipo_producto_calculo_id
                    .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                    .fechahora = FechaHora
                    .importe = PrecioActual.importe
                    .Insert(getConn, gettrn)
                End With
                With PrecioActual
                    .fechahora = FechaHora
                    .importe = PrecioNuevo
                    .Update(getConn, gettrn)
                End With
            End If
        Else
            ' With no existing row for the chosen type, a row of that type is inserted using the
            ' new amount. It takes the session company and the first currency in the list.
            Dim ProductoPrecio As New producto_calculo
            With ProductoPrecio
                .empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                .producto_id = Producto.id
                ' The type id is looked up with the same cost-or-price rule used to pick
                ' PrecioActual above.
                .tipo_producto_calculo_id = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo = If(costo > 0, "COSTO BRUTO", "PRECIO VENTA")).id
                .fechahora = FechaHora
                .importe = PrecioNuevo
                .Insert(getConn, gettrn)
            End With

        End If
    End Sub
    ''' <summary>
    ''' Stores a cost derived from the imported price so that adding the record's utilidad
    ''' percentage gives that price back; for example, a price of 120 with utilidad 20 gives 120 /
    ''' 1.2 = 100.
    ''' </summary>
    Private Sub ActualizarTrabajoPrecio(trabajoPrecio As trabajo_precio, valor As Decimal)
        With trabajoPrecio
            .costo = valor / (1 + .utilidad / 100)
            .Update(getConn, gettrn)
        End With
    End Sub

    ''' <summary>
    ''' One imported spreadsheet row after matching, keeping the codes read, the amounts to apply
    ''' and the matched product or work-price record.
    ''' </summary>
    Friend Class RegistroGenerico

        Public Property codigo As String = ""
        Public Property id As String = ""
        Public Property cod_prov As String = ""
        Public Property descripcion As String = ""
        Public Property precio As Decimal = 0
        Public Property costo As Decimal = 0

        Private _TrabajoPrecio As trabajo_precio
        ''' <summary>
        ''' The lazy getter means TrabajoPrecio is never Nothing when read, which the id tests in
        ''' the import rely on.
        ''' </summary>
        Public Property TrabajoPrecio() As trabajo_precio
            Get
                If _TrabajoPrecio Is Nothing Then
                    _TrabajoPrecio = New trabajo_precio
                End If
                Return _TrabajoPrecio
            End Get
            Set(ByVal value As trabajo_precio)
                _TrabajoPrecio = value
            End Set
        End Property

        Private _Producto As producto
        ''' <summary>
        ''' Like TrabajoPrecio, Producto never returns Nothing when read, even after a failed Find
        ''' assigns Nothing.
        ''' </summary>
        Public Property Producto() As producto
            Get
                If _Producto Is Nothing Then
                    _Producto = New producto
                End If
                Return _Producto
            End Get
            Set(ByVal value As producto)
                _Producto = value
            End Set
        End Property
    End Class

End Class
