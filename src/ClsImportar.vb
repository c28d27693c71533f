''' <summary>
''' Imports a price sheet from Excel and writes its prices either to products (TipoArchivo "P") or,
''' for any other value, to work price records. ImportarExcel takes the first table returned by
''' Imports4Excel and renames its headers to fixed names. It then matches each row to a product or
''' work record, filling lstPreciosGenericos with matched rows and lstCodigosNoEncontrados with a
''' text line for each unmatched one. ActualiarPrecios must run afterwards with the same
''' TipoArchivo: it walks lstPreciosGenericos behind a progress form and writes each record through
''' getConn and gettrn. The two lists and the _CambiarFormato flag are instance state shared by
''' these calls.
''' </summary>
Public Class ClsImportar
    Inherits modEntities.ClsMain
    ''' <summary>
    ''' Decides whether the dots in costo cells become commas before conversion; only a call to
    ''' ImportarExcel that passes a value changes it, so a later call with Nothing keeps the setting
    ''' from an earlier call on the same instance.
    ''' </summary>
    Private _CambiarFormato As Boolean = False

    ''' <summary>
    ''' One matched sheet row: the price and cost read from it, plus the product or work record it
    ''' matched, carried from the import into ActualiarPrecios.
    ''' </summary>
    Public Class RegistroGenerico
        Public Property codigo As String = ""
        Public Property id As String = ""
        Public Property cod_prov As String = ""
        Public Property descripcion As String = ""
        Public Property precio As Decimal = 0
        Public Property costo As Decimal = 0
        Private _TrabajoPrecio As modEntities.trabajo_precio
        ''' <summary>
        ''' The getter creates an empty trabajo_precio when none is set, so callers can read
        ''' TrabajoPrecio.id without a null check even before BuscarTrabajo runs.
        ''' </summary>
        Public Property TrabajoPrecio As modEntities.trabajo_precio
            Get
                If _TrabajoPrecio Is Nothing Then
                    _TrabajoPrecio = New modEntities.trabajo_precio
                End If
                Return _TrabajoPrecio
            End Get
            Set(value As modEntities.trabajo_precio)
                _TrabajoPrecio = value
            End Set
        End Property
        Private _Producto As modEntities.producto
        ''' <summary>
        ''' Same lazy rule as TrabajoPrecio; assigning Nothing, as a failed List.Find does, makes
        ''' the next read return a fresh producto instead of a null reference.
        ''' </summary>
        Public Property Producto As modEntities.producto
            Get
                If _Producto Is Nothing Then
                    _Producto = New modEntities.producto
                End If
                Return _Producto
            End Get
            Set(value As modEntities.producto)
                _Producto = value
            End Set
        End Property
    End Class


    Private _lstPreciosGenericos As List(Of RegistroGenerico)
    ''' <summary>
    ''' Filled by the import and read by ActualiarPrecios, so an import must run first; assigning
    ''' Nothing clears it, because the getter then builds a new empty list.
    ''' </summary>
    Public Property lstPreciosGenericos As List(Of RegistroGenerico)
        Get
            If _lstPreciosGenericos Is Nothing Then
                _lstPreciosGenericos = New List(Of RegistroGenerico)
            End If
            Return _lstPreciosGenericos
        End Get
        Set(value As List(Of RegistroGenerico))
            _lstPreciosGenericos = value
        End Set
    End Property
    Private Property _lstCodigosNoEncontrados As List(Of String)
    ''' <summary>
    ''' One display line per sheet row that matched no product or work record, in the form "Código:
    ''' 123 --&gt; Precio: " followed by the price in C2 currency format for the current culture.
    ''' </summary>
    Public Property lstCodigosNoEncontrados As List(Of String)
        Get
            If _lstCodigosNoEncontrados Is Nothing Then
                _lstCodigosNoEncontrados = New List(Of String)
            End If
            Return _lstCodigosNoEncontrados
        End Get
        Set(value As List(Of String))
            _lstCodigosNoEncontrados = value
        End Set
    End Property
    Public Sub ImportarExcel(ByVal TipoArchivo As Char)
        ImportarExcel(TipoArchivo, Nothing)
    End Sub
    Public Sub ImportarExcel(ByVal TipoArchivo As Char, ByVal cambiarFormato As Boolean?)
        Dim Fi As New DataTable
        Dim mydata As New DataSet
        If cambiarFormato.HasValue Then
            Me._CambiarFormato = cambiarFormato.Value
        End If
        Dim MsgError As String = ""
        mydata = modFunciones.FuncUtiles.Imports4Excel(MsgError)
        Try
            ' A DataSet of Nothing ends the call without touching either list; only the first
            ' table of the DataSet is imported.
            If Not mydata Is Nothing Then
                Fi = mydata.Tables(0)
                ImportarExcelPreciosGenericos(Fi, TipoArchivo)
            End If
        Catch ex As System.Exception
            ' The new exception carries only the original message, so callers see the text but not
            ' the original exception type.
            Throw New Exception(ex.Message)
        End Try

    End Sub
    Private Sub ImportarExcelPreciosGenericos(ByVal T As DataTable, ByVal TipoArchivo As Char)
        ' Column names are normalised in place before any row is read. A non-empty result names
        ' the first missing column and ends the import, with its message, before the lists are reset.
        Dim falta As String = ControlarColumnasGenericos(T, TipoArchivo)
        If falta.Length > 0 Then
            Throw New Exception("Error en el formato Excel. Falta la columna " & falta & ". Por favor corregir para poder procesar.")
        End If
        ' Assigning Nothing empties both lists through their lazy getters, so rows from an earlier
        ' import never mix with this one.
        lstPreciosGenericos = Nothing
        lstCodigosNoEncontrados = Nothing
        Dim lstProv As New List(Of String)
        Dim r As DataRow
        ' The first pass gathers every non-null cod_prov cell, under either TipoArchivo, so that
        ' all candidate products are fetched by a single FillListByLstCodBarProveedor call before
        ' the second pass.
        For Each r In T.Rows
            ' After ControlarColumnasGenericos every supplier-code alias is already named
            ' cod_prov, so this test holds for every row exactly when the sheet has such a column.
            If r.Table.Columns.Cast(Of DataColumn).Where(Function(c) modFunciones.FuncUtiles.Sin_Acentos(c.ColumnName.ToLower.Trim) = "cod_prov").Any Then
                If Not r.IsNull("cod_prov") Then
                    lstProv.Add(r("cod_prov"))
                End If
            End If
        Next
        Dim lstProd As List(Of modEntities.producto)
        With modEntities.ClsVariablesSesion.Instancia
            lstProd = modEntities.producto.FillListByLstCodBarProveedor(lstProv, .getConn)
        End With
        For Each R In T.Rows
            Dim PrecioGenerico As New RegistroGenerico
            With PrecioGenerico
                ' Product rows are matched through cod_prov, or through BuscarProducto when the
                ' sheet has no cod_prov column.
                If TipoArchivo = "P" Then
                    If R.Table.Columns.Contains("cod_prov") Then
                        ' Find returns the first product whose cod_bar_proveedor equals the cell,
                        ' or Nothing when none does; when a cod_prov column exists, the codigo
                        ' column is not used for the lookup.
                        .Producto = lstProd.Find(Function(x As modEntities.producto) x.cod_bar_proveedor = R("cod_prov"))
                    Else
                        BuscarProducto(R, PrecioGenerico)
                    End If
                    ' An unmatched row goes to lstCodigosNoEncontrados; its costo is not read, and
                    ' its precio appears only in the message.
                    If .Producto.id > 0 Then
                        If Not R.IsNull("precio") Then
                            .precio = R("precio")
                            ' PRECIO_REDONDO is read for every row; CBool turns "1" into True and
                            ' "0", the default, into False. Math.Round on a Decimal with no mode
                            ' rounds halves to even, so 12.5 becomes 12 and 13.5 becomes 14.
                            If CBool(modEntities.parametro.GetValor("PRECIO_REDONDO", "0", "Indica si los precios seran redondeados 1=SI 0=NO")) Then
                                .precio = Math.Round(.precio, 0)
                            End If
                        End If
                        If R.Table.Columns.Contains("costo") AndAlso Not R.IsNull("costo") Then
                            If Me._CambiarFormato Then
                                ' With the flag on, a cell text such as "12.50" becomes "12,50"
                                ' before the implicit conversion to Decimal; that conversion
                                ' follows the current culture, so with a comma decimal separator
                                ' it yields 12.5.
                                .costo = Replace(R("costo"), ".", ",")
                            Else
                                .costo = R("costo")
                            End If
                            If CBool(modEntities.parametro.GetValor("PRECIO_REDONDO", "0", "Indica si los precios seran redondeados 1=SI 0=NO")) Then
                                .costo = Math.Round(.costo, 0)
                            End If
                        End If
                        .cod_prov = .Producto.cod_bar_proveedor
                        .descripcion = .Producto.descripcion
                        lstPreciosGenericos.Add(PrecioGenerico)
                    Else
                        ' The label uses the codigo cell when that column exists, and cod_prov
                        ' otherwise; the column check guarantees that one of the two is present.
                        Dim codigo As String = "Código: " & If(R.Table.Columns.Contains("codigo"), R("codigo"), R("cod_prov")) & " --> Precio: " & String.Format("{0:C2}", R("precio"))
                        lstCodigosNoEncontrados.Add(codigo)
                    End If
                Else
                    ' For any TipoArchivo other than "P", the row is matched to a work price
                    ' record through its id cell only.
                    BuscarTrabajo(R, PrecioGenerico)
                    If .TrabajoPrecio.id > 0 Then
                        If Not R.IsNull("precio") Then
                            .precio = R("precio")
                            If CBool(modEntities.parametro.GetValor("PRECIO_REDONDO", "0", "Indica si los precios seran redondeados 1=SI 0=NO")) Then
                                .precio = Math.Round(.precio, 0)
                            End If
                        End If
                        .descripcion = .TrabajoPrecio.observacion
                        lstPreciosGenericos.Add(PrecioGenerico)
                    Else
                        ' If the sheet has codigo but no id column, BuscarTrabajo finds nothing
                        ' and every row ends here, labelled by its codigo.
                        Dim codigo As String = "Código: " & If(R.Table.Columns.Contains("codigo"), R("codigo"), R("id")) & " --> Precio: " & String.Format("{0:C2}", R("precio"))
                        lstCodigosNoEncontrados.Add(codigo)
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Tries the barcode in the codigo column first and falls back to the supplier code only when
    ''' that finds nothing. The producto is assigned in every case, so the caller decides from its
    ''' id whether a match was found.
    ''' </summary>
    Private Sub BuscarProducto(ByVal F As DataRow, ByVal R As RegistroGenerico)
        Dim Producto As New modEntities.producto
        With R
            If F.Table.Columns.Cast(Of DataColumn).Where(Function(c) modFunciones.FuncUtiles.Sin_Acentos(c.ColumnName.ToLower.Trim) = "codigo").Any Then
                If Not F.IsNull("codigo") Then
                    .codigo = F("codigo")
                    Producto.FillproductoByCodBar(.codigo, modEntities.ClsVariablesSesion.Instancia.getConn)
                End If
            End If
            'solo buscamos por codigo proveedoe si no encontro de precio;
            If Producto.id = 0 Then
                If F.Table.Columns.Cast(Of DataColumn).Where(Function(c) modFunciones.FuncUtiles.Sin_Acentos(c.ColumnName.ToLower.Trim) = "cod_prov").Any Then
                    If Not F.IsNull("cod_prov") Then
                        .cod_prov = F("cod_prov")
                        Producto.FillproductoByCodProveedor(.cod_prov, modEntities.ClsVariablesSesion.Instancia.getConn)
                    End If
                End If
            End If
            .Producto = Producto
        End With
    End Sub
    ''' <summary>
    ''' Only the id column is used: its value is stored in .id, the record is filled from it, and
    ''' codigo takes the record's nro_trabajo. A missing or empty id still assigns the unfilled
    ''' trabajo_precio, whose id the caller then tests.
    ''' </summary>
    Private Sub BuscarTrabajo(ByVal F As DataRow, ByVal R As RegistroGenerico)
        Dim Trabajo As New modEntities.trabajo_precio
        With R
            If F.Table.Columns.Contains("id") AndAlso Not F.IsNull("id") Then
                .id = F("id")
                Trabajo.FillBytrabajo_precio(.id, modEntities.ClsVariablesSesion.Instancia.getConn)
                .codigo = Trabajo.nro_trabajo
            End If
            .TrabajoPrecio = Trabajo
        End With
    End Sub
    ''' <summary>
    ''' Renames recognised header aliases in place to codigo, cod_prov, id and precio, then returns
    ''' the first missing requirement as text for the error message, or "" when the sheet is usable.
    ''' For "P" a sheet needs codigo or cod_prov plus precio; otherwise it needs id or codigo plus
    ''' precio.
    ''' </summary>
    Private Function ControlarColumnasGenericos(ByVal Ta As DataTable, ByVal TipoArchivo As Char) As String
        Dim C As DataColumn
        For Each C In Ta.Columns
            If TipoArchivo = "P" Then
                ' Each alias is compared after ToLower, Trim and Sin_Acentos, and "Código" is also
                ' matched exactly as written. Renaming a column to a name another column already
                ' has, as with headers "codigo" and "cod_bar" together, makes DataTable throw
                ' DuplicateNameException.
                If StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "codigo") = 0 OrElse
                StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "cod.bar.") = 0 OrElse
                StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "cod_bar") = 0 OrElse
                StrComp(C.ColumnName, "Código") = 0 Then
                    C.ColumnName = "codigo"
                End If
                ' The last alias in this test is compared after ToLower only, without Trim or
                ' Sin_Acentos.
                If StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "cod.prov.") = 0 OrElse
                StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "codigo_prov") = 0 OrElse
                StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "cod_prov") = 0 OrElse
                StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "cod_proveedor") = 0 OrElse
                StrComp(C.ColumnName.ToLower, "cod#prov#") = 0 Then
                    C.ColumnName = "cod_prov"
                End If
            Else 'T.PRECIOS
                If StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "codigo") = 0 OrElse
                StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "nro_trabajo") = 0 OrElse
                StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "nro.trabajo") = 0 Then
                    C.ColumnName = "codigo"
                End If
            End If
            ' These checks run on the name as already renamed above, so a column renamed to codigo
            ' or cod_prov is tested again here without effect.
            If StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "id") = 0 OrElse
               StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "i.d.") = 0 Then
                C.ColumnName = "id"
            End If
            If StrComp(modFunciones.FuncUtiles.Sin_Acentos(C.ColumnName.ToLower.Trim), "precio") = 0 Then
                C.ColumnName = "precio"
            End If
        Next

        ' The checks run in order, so a sheet that lacks both a code column and precio reports
        ' only the code column.
        With Ta
            If TipoArchivo = "P" Then 'PRODUCTO
                If Not .Columns.Contains("codigo") AndAlso Not .Columns.Contains("cod_prov") Then
                    Return "codigo o sino cod.prov."
                End If
                If Not .Columns.Contains("precio") Then
                    Return "precio"
                End If
            Else ' T.PRECIOS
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
    ''' <summary>
    ''' Must follow ImportarExcel with the same TipoArchivo, because for "P" the records carry
    ''' Producto and otherwise TrabajoPrecio. The loop stops at the first failing record, and the
    ''' records before it have already been written.
    ''' </summary>
    Public Sub ActualiarPrecios(ByVal TipoArchivo As Char, ByVal listaPrecioId As Integer)
        Dim PF As New Windows.Forms.Form
        Dim PB As New Windows.Forms.ProgressBar
        Dim LB As New Windows.Forms.Label
        Try
            ' FormularioProgreso returns the form that is shown; the Form created on the
            ' declaration line is replaced by it.
            PF = modFunciones.FuncUtiles.FormularioProgreso(PB, LB)
            PB.Value = 0
            ' With an empty list the loop never runs, so the percentage is never computed with a
            ' Maximum of zero.
            PB.Maximum = lstPreciosGenericos.Count
            PF.Show()
            For Each registro In lstPreciosGenericos
                If Not registro Is Nothing Then
                    Try
                        If TipoArchivo = "P" Then
                            Me.ActualizarPrecioVenta(registro.Producto, registro.precio, registro.costo, listaPrecioId)
                        Else
                            ActualizarTrabajoPrecio(registro.TrabajoPrecio, registro.precio)
                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
                PB.Value += 1
                ' Progress is a percentage of Maximum; for example, the first of 3 records gives
                ' 100 / 3, shown as 33.33%. DoEvents lets the form repaint while this loop runs.
                LB.Text = "Actualizando Precios " & Math.Round(((PB.Value * 100) / PB.Maximum), 2) & "%"
                Windows.Forms.Application.DoEvents()
            Next
            PF.Close()
        Catch ex As Exception
            ' The form is also closed on failure before the message is rethrown.
            PF.Close()
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only one calculation row is written per record: a costo above 0 targets the "COSTO BRUTO"
    ''' row with costo, and otherwise the "PRECIO VENTA" row with precio, so a row with both values
    ''' updates only the cost. A row whose precio cell was empty arrives with precio 0 and, without
    ''' a cost, writes 0 as the sale price.
    ''' </summary>
    Private Sub ActualizarPrecioVenta(ByVal Producto As modEntities.producto, ByVal precio As Decimal, costo As Decimal, ByVal listaPrecio As Integer)
        Dim pc As New modEntities.producto_calculo

        Dim precioFinal As Decimal
        If costo > 0 Then
            pc = Producto.lstProductoCalculo.Find(Function(x As modEntities.producto_calculo) x.Tipo_producto_calculo.tipo = "COSTO BRUTO")
            precioFinal = costo
        Else
            pc = Producto.lstProductoCalculo.Find(Function(x As modEntities.producto_calculo) x.Tipo_producto_calculo.tipo = "PRECIO VENTA")
            precioFinal = precio
        End If
        If Not pc Is Nothing Then
            ' An equal amount writes nothing. A changed amount first stores the old importe in
            ' producto_calculo_historico with the session user and FechaHora, then overwrites the
            ' row; both writes use the same getConn and gettrn.
            If pc.importe <> precioFinal Then
                Dim pc_historico As New modEntities.producto_calculo_historico
                With pc_historico
                    .empresa_id = pc.empresa_id
                    .moneda_id = pc.moneda_id
                    .producto_id = pc.producto_id
                    .tipo_producto_calculo_id = pc.tipo_producto_calculo_id
                    .usuario_id = CType(modEntities.ClsVariablesSesion.Instancia.Usuario, modEntities.entidad).id
                    .fechahora = FechaHora
                    .importe = pc.importe
                    .Insert(getConn, gettrn)
                End With
                pc.fechahora = FechaHora
                pc.importe = precioFinal
                pc.Update(getConn, gettrn)
            End If
        Else
            ' A product without a row of the searched type gets a new row of that type, with the
            ' new amount.
            With New modEntities.producto_calculo
                .empresa_id = modEntities.ClsVariablesSesion.Instancia.Empresa.id
                ' The currency is the first entry of lst_Moneda, and the type id is looked up by
                ' the same name used in the search above.
                .moneda_id = modEntities.ClsEnumerados.Instancia.lst_Moneda.First.id
                .producto_id = Producto.id
                .tipo_producto_calculo_id = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x As modEntities.tipo_producto_calculo) x.tipo = If(costo > 0, "COSTO BRUTO", "PRECIO VENTA")).id
                .fechahora = FechaHora
                .importe = precioFinal
                .Insert(getConn, gettrn)
            End With
        End If
    End Sub
    ''' <summary>
    ''' The sheet value is taken as cost plus the utilidad margin, and the cost is derived back from
    ''' it: with valor 121 and utilidad 21, costo = 121 / 1.21 = 100.
    ''' </summary>
    Private Sub ActualizarTrabajoPrecio(ByVal trabajoPrecio As modEntities.trabajo_precio, ByVal valor As Decimal)
        With trabajoPrecio
            .costo = valor / (1 + (.utilidad / 100))
            .Update(getConn, gettrn)
        End With
    End Sub

End Class
