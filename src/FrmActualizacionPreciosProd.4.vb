' Handles the product price update screen: searching products, marking rows whose prices or cost
' groups need attention, and configuring the controls used to modify prices in bulk. A search
' fills Cls with products, binds its calculated source to dgvProductos, and DataBindingComplete
' then colours rows and flags cost-group differences. Cls.lstProdDelGrupoDifCostos and
' Cls.npLstGrupoProdConDifCostos are shared state: they are reset before each pass and then filled
' row by row through VerificarDifCostoEnGrilla. Changes to the calculation type, operation and
' date filter decide which controls are visible, and the search reads that visibility to build its
' filters.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Telerik.WinControls.UI
Imports modEntities
Imports modFunciones
Imports Newtonsoft.Json
Imports modEstilos
Imports modStock
Imports System.Data.OleDb
Imports modServicios

Partial Public Class FrmActualizacionPreciosProd
    Inherits Form

    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporte.KeyPress

        Dim TipoCalculoSelect As New tipo_producto_calculo
        TipoCalculoSelect = cbxTipoCalculo.SelectedItem

        ' Keys go through FuncUtiles.contDecimal only when the selected calculation type is not
        ' text-based; for a "Texto" calculation type the typed character is kept unchanged.
        If TipoCalculoSelect.formacalculo.ToUpper <> "Texto".ToUpper Then e.KeyChar = FuncUtiles.contDecimal(txtImporte, e.KeyChar, False, 4)

    End Sub

    Private Sub cbxListaPrecio_Validating(sender As Object, e As CancelEventArgs) Handles cbxListaPrecio.Validating

    End Sub

    Private Sub cmsProductos_Opening(sender As Object, e As CancelEventArgs) Handles cmsProductos.Opening
        If dgvProductos.SelectedRows.Count > 0 Then
            btnBuscarDescripcion.Enabled = True
            btnModificarProducto.Enabled = True
            btnCopiarCod.Enabled = True
            btnCopiarCodProv.Enabled = True
            ' Price history and revert to the previous price act on one product, so they appear
            ' only when exactly one row is selected.
            btnVerHistorialPrecios.Visible = (dgvProductos.SelectedRows.Count = 1)
            btnVolverPrecioAnt.Visible = (dgvProductos.SelectedRows.Count = 1)
            btnAgregarProdGrupo.Visible = MostrarBtnAgregarProdDelGrupo()
            btnQuitarGrupro.Visible = MostrarBtnAgregarProdDelGrupo()

        Else
            btnBuscarDescripcion.Enabled = False
            btnModificarProducto.Enabled = False
            btnCopiarCod.Enabled = False
            btnCopiarCodProv.Enabled = True
            btnVerHistorialPrecios.Visible = False
            btnVolverPrecioAnt.Visible = False
        End If
    End Sub

    Private Sub dgvProductos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvProductos.SelectionChanged
        'cuando cambia la seleccion se modifica la cantidad de productos q se va a modificar
        lblCantidadProdSeleccionados.Text = "Seleccionados " & vbNewLine & "# " & CStr(dgvProductos.SelectedRows.Count)
        flpModificarPrecios.Text = "Modificar Precios de " & CStr(dgvProductos.SelectedRows.Count) & " Productos "

        ' Group marks only matter when a loaded product belongs to a cost group (id > 0). They are
        ' refreshed on selection only while flag_calcular is set and the operation is INCREMENTAR
        ' or DISMINUIR, because only those operations apply one value to the whole group.
        If Cls.lstProducto.Exists(Function(x) x.vGrupoComponenteCosto.id > 0) Then
            If flag_calcular Then
                If Me.cbxOperacion.Text.ToUpper = "INCREMENTAR" OrElse Me.cbxOperacion.Text.ToUpper = "DISMINUIR" Then
                    ' Resets the group-difference state so that the marks are rebuilt only from
                    ' the rows selected now.
                    Cls.lstProdDelGrupoDifCostos = Nothing
                    Cls.npLstGrupoProdConDifCostos = Nothing
                    ' Selected rows in grid order; the first one is handed on as the first
                    ' selected row.
                    Dim rowFoco = From fila As DataGridViewRow In dgvProductos.Rows Where fila.Selected Select fila
                    For Each row As DataGridViewRow In dgvProductos.Rows
                        If row.Selected Then
                            Dim Producto = Cls.lstProducto.Find(Function(x) x.id = dgvProductos.Rows(row.Index).Cells("producto_id").Value)
                            If Producto IsNot Nothing Then VerificarDifCostoEnGrilla(row, Producto, rowFoco(0))
                        Else
                            'ponerla en tamaño del resto
                            row.DefaultCellStyle.Font = New Font(
                            dgvProductos.DefaultCellStyle.Font.FontFamily,
                            dgvProductos.DefaultCellStyle.Font.Size,
                            FontStyle.Regular)
                        End If
                    Next
                End If
            End If
        End If


    End Sub

    Private Sub dgvProductos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvProductos.DataBindingComplete

        Me.lblCantidadProductos.Text = "Productos" & vbNewLine & "# " & CStr(dgvProductos.RowCount)

        Cls.OrdenarColumnas(dgvProductos)
        'Sprint 63 - Tarea 100 - chequear si hay productos con un mismo grupo de costos y diferentes comp y hasta el porcentaje de ganancia

        Cls.lstProdDelGrupoDifCostos = Nothing
        Cls.npLstGrupoProdConDifCostos = Nothing

        'Tarea 126-Area: Actualización precios - no agrupar por grupo de prod
        Dim MostrarColumnaGrupo = False
        Dim listaPrecio As Object = Nothing
        If cbxListaPrecio.Visible AndAlso cbxListaPrecio.SelectedItem IsNot Nothing Then listaPrecio = DirectCast(cbxListaPrecio.SelectedItem, lista_precio)

        For Each row As DataGridViewRow In dgvProductos.Rows

            ' Rows are matched to products by producto_id; Cls.Producto is left pointing at the
            ' last row's product when the loop ends.
            Cls.Producto = Cls.lstProducto.Find(Function(x) x.id = row.Cells("producto_id").Value)

            'Tarea 751: poner en rojo el precio si la utilidad está por debajo del mínimo
            If Cls.Producto.v_EsPrecioCalculado(CInt(Me.cbxListaPrecio.SelectedValue)) = False Then
                Dim PrecioVenta = Cls.Producto.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "PRECIO VENTA").importe
                If PrecioVenta < Cls.Producto.vPrecioCalculado(0, CInt(Me.cbxListaPrecio.SelectedValue)) Then
                    row.DefaultCellStyle.BackColor = Me.colorPrecioVtaMenor
                End If
            End If

            ' Cost-group differences are checked when the price list combo is hidden, has no
            ' selection, or the selected list does not depend on another list
            ' (lista_precio_depende_id = 0).
            If listaPrecio Is Nothing OrElse listaPrecio.lista_precio_depende_id = 0 Then VerificarDifCostoEnGrilla(row, Cls.Producto)
            If Not MostrarColumnaGrupo AndAlso Cls.Producto.vTieneGrupoAsignado Then MostrarColumnaGrupo = True

        Next
        ' The group column stays hidden unless at least one listed product has a group assigned.
        vGrupo.Visible = MostrarColumnaGrupo

        'Fin-Tarea 126
    End Sub

    ''' <summary>
    ''' Marks a row whose product belongs to a cost group whose members differ in cost components.
    ''' The row gets an error text on the vGrupo cell and a font style on the selected calculation
    ''' column. The first row of a group to arrive computes the differences for the whole group;
    ''' later rows of that group only read the result.
    ''' </summary>
    Private Sub VerificarDifCostoEnGrilla(row As DataGridViewRow, Producto As producto, Optional ByRef PrimeraFilaSelec As DataGridViewRow = Nothing, Optional listaPrecio As lista_precio = Nothing)

        Dim pRowProductoID = CInt(row.Cells(Me.producto_id.Index).Value)
        Dim fontStyleDefault As FontStyle = FontStyle.Regular

        ' Skips the computation when the product is already listed, which happens after an earlier
        ' row of the same group found differences, because AddRange then listed every member.
        If Not Cls.lstProdDelGrupoDifCostos.Exists(Function(p) p.id = pRowProductoID) AndAlso
            Producto.vGrupoComponenteCosto.id > 0 Then
            Dim lstProdDelGrupo = Cls.lstProducto.FindAll(Function(p) p.vGrupoComponenteCosto.id = Producto.vGrupoComponenteCosto.id)

            If lstProdDelGrupo IsNot Nothing Then
                ' Compares the product with all loaded products of its group; the result is the
                ' list of calculation names that differ.
                Dim lstDifserencias = ClsProducto.BuscarDiferenciasEnCostoEnGrupoProd(Producto, lstProdDelGrupo, listaPrecio)
                If lstDifserencias.Count > 0 Then
                    ' The product is added here and again through AddRange, since it is a member
                    ' of its own group; only membership is checked later, so the duplicate has no
                    ' effect.
                    Cls.lstProdDelGrupoDifCostos.Add(Producto)
                    ' The line holding the difference names is keyed to the product that triggered
                    ' the computation, not to each group member.
                    Dim npLinea As New modEntities.producto_grupo_linea With
                        {
                            .producto_id = Producto.id,
                            .producto_grupo_id = Producto.vGrupoComponenteCosto.id,
                            .npDifEnComponetesCostos = lstDifserencias
                        }
                    Cls.npLstGrupoProdConDifCostos.Add(npLinea)
                    Cls.lstProdDelGrupoDifCostos.AddRange(lstProdDelGrupo)
                End If
            End If
        End If

        If Cls.lstProdDelGrupoDifCostos.Exists(Function(p) p.id = pRowProductoID) Then
            Dim msgs As String = ""
            Dim difProdCosto As New List(Of String)
            Dim operacion = Me.cbxOperacion.Text.ToUpper()
            Dim objProdPrimeroDelGrupo As Object = Nothing
            Dim tipoCalculoFiltro As tipo_producto_calculo = cbxTipoCalculo.SelectedItem
            ' Only the triggering product has a line. For a row such as B, in a group computed
            ' from row A, this Find returns Nothing and the message lists no calculation names.
            Dim grupoProdDifCosto = Cls.npLstGrupoProdConDifCostos.Find(Function(itm) itm.producto_id = Producto.id)
            If grupoProdDifCosto IsNot Nothing Then
                difProdCosto = grupoProdDifCosto.npDifEnComponetesCostos
            End If
            msgs = String.Format("Hay productos del grupo {0} con {1} diferente.", Producto.vNombreGrupoComponenteCosto, String.Join("|", difProdCosto))

            ' The stronger warning applies only while calculating an INCREMENTAR or DISMINUIR
            ' operation whose selected calculation type is one of the differing names, since that
            ' value will be unified across the group.
            If flag_calcular AndAlso (operacion = "INCREMENTAR" OrElse operacion = "DISMINUIR") AndAlso difProdCosto.Exists(Function(itm) itm = tipoCalculoFiltro.tipo) Then
                Dim tipoCalculoPrimerProd = "primer producto"
                objProdPrimeroDelGrupo = Cls.lstProdDelGrupoDifCostos.Find(Function(itm) itm.id = Producto.id)
                If objProdPrimeroDelGrupo IsNot Nothing Then
                    tipoCalculoPrimerProd = String.Format("prod.: {0}", objProdPrimeroDelGrupo.descripcion)
                End If
                msgs = String.Format("Hay productos del grupo {0} con {1} diferente." & vbNewLine & "Se tomara el valor del {2} para todos los productos del grupo.", Producto.vNombreGrupoComponenteCosto, tipoCalculoFiltro.tipo, tipoCalculoPrimerProd)
            End If

            row.Cells(Me.vGrupo.Index).ErrorText = msgs
            ' Strikeout marks a calculation that will be replaced by another product's value. It
            ' applies only when the product found differs from the row's own product.
            If objProdPrimeroDelGrupo IsNot Nothing AndAlso objProdPrimeroDelGrupo.id <> row.Cells(producto_id.Index).Value Then
                'Ponerle en strikeo a los cálculos
                fontStyleDefault = FontStyle.Strikeout
            End If

            If Me.cbxTipoCalculo.SelectedItem IsNot Nothing Then
                Dim TipoCalculoSelect As tipo_producto_calculo = Me.cbxTipoCalculo.SelectedItem
                Dim coldgvDescripcionCompleteTipo = CStr(TipoCalculoSelect.vDescripcionCompletaColumna)
                ' The temporary column exists only to build the name "colCalculo_" plus the type's
                ' column description, which is how calculation columns are named in the grid.
                Dim colDgv As New DataGridViewColumn With {.Name = "colCalculo_" & coldgvDescripcionCompleteTipo}
                If dgvProductos.Columns.Contains(colDgv.Name) Then
                    ' Setting the font each time also turns strikeout back to Regular when a row
                    ' no longer qualifies.
                    row.Cells(colDgv.Name).Style.Font = New Font(
                                    dgvProductos.DefaultCellStyle.Font.FontFamily,
                                    dgvProductos.DefaultCellStyle.Font.Size,
                                    fontStyleDefault)
                End If
            End If

        Else
            ' Rows outside any differing group lose any earlier warning.
            row.Cells(Me.vGrupo.Index).ErrorText = ""
        End If

    End Sub

    ''' <summary>
    ''' Runs the main search and rebinding. The optional list lets callers refresh the grid with
    ''' products that were just updated.
    ''' </summary>
    Private Sub btnBuscar_Click(sender As Object, e As EventArgs, Optional ByRef lstProductosActualizados As List(Of producto) = Nothing) Handles btnBuscar.Click
        'MASTER CARGA
        Me.Enabled = False

        ' Clears pending edits and calculation state before the grid is replaced.
        tsbCancelar_Click(Nothing, Nothing)
        If lstProductosActualizados IsNot Nothing Then
            ' The two calls differ only in whether the updated-products list is passed. The date
            ' is sent only when the picker is visible, that is when the date filter is not "NO
            ' FILTRAR", and "ANTERIOR" turns the before-date flag on.
            Cls.FindProductos(Me.txtBuscar.Text.Trim, "", "", cbxRubPadres.SelectedItem, True, cbxMarca.SelectedValue, cbxListaPrecio.SelectedValue, lstProductosActualizados, Cls.ProveedorBuscar.id, IIf(Me.dtpFechaActualizacion.Visible, Me.dtpFechaActualizacion.Value, Nothing), IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False))
        Else
            Cls.FindProductos(Me.txtBuscar.Text.Trim, "", "", cbxRubPadres.SelectedItem, True, cbxMarca.SelectedValue, cbxListaPrecio.SelectedValue, Nothing, Cls.ProveedorBuscar.id, IIf(Me.dtpFechaActualizacion.Visible, Me.dtpFechaActualizacion.Value, Nothing), IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False))
        End If

        Me.bgsProducto.DataSource = Cls.ProductoCalculosSource(dgvProductos, IIf(Me.dtpFechaActualizacion.Visible, Me.dtpFechaActualizacion.Value, Nothing), Me.cbxListaPrecio.SelectedValue, IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False), False, Nothing)
        Me.bgsProducto.ResetBindings(False)
        Me.dgvProductos.DataSource = Me.bgsProducto

        ' The edit panels are enabled only when the search returned rows; an empty result disables
        ' them and selects the search text for retyping.
        If bgsProducto.List.Count > 0 Then
            spcTodo.Panel2.Enabled = True
            flpModificarPrecios.Enabled = True
            bgsProducto.ResetBindings(False)
            flpModificarPrecios.Text = "Modificar Precios de " & CStr(dgvProductos.SelectedRows.Count) & " Productos "
            lblListaSeleccionada.Text = cbxListaPrecio.Text
        Else
            MessageBox.Show("No se encontraron resultados para la busqueda", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
            spcTodo.Panel2.Enabled = False
            flpModificarPrecios.Enabled = False
            txtBuscar.SelectAll()
            lblListaSeleccionada.Text = ""
        End If

        Me.Enabled = True
        ' Re-applies the type-dependent control setup for the new result.
        cbxTipo_SelectedIndexChanged(Nothing, Nothing)

        Me.BringToFront()
    End Sub

    Private Sub txtDetalleTxtCodigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBuscar.KeyPress

        'valida que se ingrese la tecla enter
        If e.KeyChar = ChrW(Keys.Enter) Then
            btnBuscar_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub btnBuscarDescripcion_Click(sender As Object, e As EventArgs) Handles btnBuscarDescripcion.Click
        ' Uses the current row's description as the new search text.
        txtBuscar.Text = CStr(dgvProductos.CurrentRow.Cells("descripcion").Value)
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    Private Sub btnModificarProducto_Click(sender As Object, e As EventArgs) Handles btnModificarProducto.Click

        Cls.Producto = Cls.lstProducto.Find(Function(x) x.id = CInt(dgvProductos.CurrentRow.Cells("producto_id").Value))

        Dim frmNew As New FrmProducto(ClsVariablesSesion.Instancia, Cls.Producto, False, True, True, "", Nothing, False)
        frmNew.MdiParent = Nothing

        ' The grid is reloaded only when the product dialog confirms changes.
        If frmNew.ShowDialog() = DialogResult.OK Then
            btnBuscar_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnCopiarCod_Click(sender As Object, e As EventArgs) Handles btnCopiarCod.Click
        Clipboard.SetDataObject(dgvProductos.CurrentRow.Cells("cod_bar").Value)
    End Sub


    Private Sub btnBuscarRubro_Click(sender As Object, e As EventArgs) Handles btnBuscarRubro.Click
        Dim frm As New DlgRubro(modEntities.ClsVariablesSesion.Instancia, modEntities.ClsEnumerados.Instancia.TreeRubros, "", False)
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' A rubro is applied only when the dialog returns one with a positive id.
            If CType(frm.Tag, rubro).id > 0 Then
                cbxRubPadres.SelectedItem = frm.Tag
            End If
        End If

    End Sub

    Private Sub btnExportar_Click(sender As Object, e As EventArgs) Handles btnExportar.Click

        If dgvProductos.RowCount > 0 Then

            'Tarea 611: Agregar, en excel generalmente, una tabla resumiendo el costo total de cada producto y agruparlos por categoría si tienen.
            Dim TipoCalculoSelect = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo = "COSTO BRUTO")
            ' Before exporting, adds a "colCostoBruto" column filled with 0 when the grid has no
            ' "COSTO BRUTO" calculation column. The name check stops a second export from adding
            ' it again, and the column stays in the grid afterwards.
            If TipoCalculoSelect IsNot Nothing AndAlso
                Not Me.dgvProductos.Columns.Contains(String.Format("colCalculo_{0}", TipoCalculoSelect.vDescripcionCompletaColumna)) AndAlso
                Not Me.dgvProductos.Columns.Contains("colCostoBruto") Then
                Dim colCalculoPva As New DataGridViewTextBoxCell
                Dim colDgv As New DataGridViewColumn
                colDgv.CellTemplate = colCalculoPva
                colDgv.Name = "colCostoBruto"
                colDgv.HeaderText = TipoCalculoSelect.vDescripcionCompleta
                dgvProductos.Columns.Add(colDgv)
                For Each row As DataGridViewRow In Me.dgvProductos.Rows()
                    row.Cells(colDgv.Index).Value = 0
                Next
            End If
            'Fin Tarea 611 :)
            FuncUtiles.DataGridView2Excel(dgvProductos)
        End If

    End Sub

    Private Sub btnExportarTodosProductos_Click(sender As Object, e As EventArgs)

        ' Searches by text, rubro and brand alone, passing zero or Nothing for list, supplier and
        ' date, and exports through a grid that is built here and never shown.
        Cls.FindProductos(Me.txtBuscar.Text.Trim, "", "", cbxRubPadres.SelectedItem, True, CInt(cbxMarca.SelectedValue), 0, Nothing, 0, Nothing, False)

        Dim dgvAllProductos As New DataGridView
        dgvAllProductos.DataSource = Cls.ProductoCalculosSource(Me.dgvProductos, IIf(Me.dtpFechaActualizacion.Visible, Me.dtpFechaActualizacion.Value, Nothing), Me.cbxListaPrecio.SelectedValue, IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False), False, Nothing)

        FuncUtiles.DataGridView2Excel(dgvAllProductos)

    End Sub

    Private Sub btnExportarFormato_Click(sender As Object, e As EventArgs) Handles btnExportarFormatoCSV.Click
        Dim dgvFormatoExcel As New DataGridView

        ' The format grid is derived from the first column's cell template; nothing is exported
        ' when it yields no columns.
        dgvFormatoExcel = Cls.ArmarGrillaFormatos(dgvProductos.Columns(0).CellTemplate)

        If dgvFormatoExcel.Columns.Count <> 0 Then
            FuncUtiles.DataGridView2Excel(dgvFormatoExcel)
        End If

    End Sub

    Private Sub btnImportarPrecios_Click(sender As Object, e As EventArgs)
        Dim tbImpor As New DataTable
        Dim dtsImport As New DataSet
        Dim doFilter As String = ""

        ' Reads a workbook through FuncUtiles.Imports4Excel; only its first table is imported.
        dtsImport = FuncUtiles.Imports4Excel(doFilter)

        Try
            If dtsImport IsNot Nothing Then
                tbImpor = dtsImport.Tables(0)
                Cls.ImportarExcel(tbImpor)

                Me.bgsProducto.DataSource = Cls.ProductoCalculosSource(Me.dgvProductos, IIf(Me.dtpFechaActualizacion.Visible, Me.dtpFechaActualizacion.Value, Nothing), Me.cbxListaPrecio.SelectedValue, IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False), False, Nothing)
                Cls.OrdenarColumnas(Me.dgvProductos)
                Me.bgsProducto.ResetBindings(False)

                ' After an import the filters are disabled, so the grid keeps the imported
                ' products while update and calculate are enabled for them.
                If dgvProductos.RowCount > 0 Then
                    spcTodo.Panel2.Enabled = True
                    flpModificarPrecios.Enabled = True
                    flpFiltros.Enabled = False
                    bgsProducto.ResetBindings(False) ' Bug 6818: Afecta el calculo de porcent de utilidad.
                    tsbActualizar.Enabled = True
                    tsbCalcular.Enabled = True
                End If
            End If
        Catch ex As Exception
            ' Any error from importing or rebinding is reported in a dialog rather than
            ' propagated.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub cbxTipoCalculo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTipoCalculo.SelectedIndexChanged
        'Tarea 749 - Modificar visualización de cbxImporte según cbxTipoCalculo
        'Tarea 1049 - Si cbxTipoCalculo es IVA, ocultar cbxImporteTipo y txtImporte.
        Dim selectTipoCalculo As New tipo_producto_calculo
        selectTipoCalculo = cbxTipoCalculo.SelectedItem
        ' IVA is chosen from cbxIva instead of typed, so the amount box is hidden and set to 0 to
        ' keep no stale value.
        If rbtnProducoCalculo.Checked AndAlso selectTipoCalculo.tipo = "IVA" Then
            cbxIva.Visible = True
            txtImporte.Visible = False
            cbxImporteTipo.Visible = False
            txtImporte.Text = 0
        Else
            cbxIva.Visible = False
            txtImporte.Visible = True
            ' The amount type combo only makes sense for numeric calculation types, so it is
            ' hidden for "Texto".
            cbxImporteTipo.Visible = (selectTipoCalculo.formacalculo.ToUpper <> "Texto".ToUpper)
        End If
        'Fin Tarea 1049

        'fin tarea 749

        'Tarea 1011 - se pone stick un aviso importante para tener en cuenta a la hora de modificar precios de costos brutos que afecta a grupos.
        If rbtnProducoCalculo.Visible AndAlso selectTipoCalculo.tipo = "COSTO BRUTO" Then
            lblAlertaCostoBruto.Visible = True
        Else
            lblAlertaCostoBruto.Visible = False

        End If

        ' The list panel is only configured when more than one active price list exists.
        If ClsEnumerados.Instancia.lstListaPrecioActivas.Count > 1 Then
            ConfigurarComboLista(True)
        End If
    End Sub

    ''' <summary>
    ''' Shows the price list panel only when the selected calculation type, or the selected
    ''' operation when tipoPC is False, appears in the configured value. By default that value names
    ''' UTILIDAD, FLETE, PRECIO VENTA, FIJAR PRECIO VTA and CALCULAR PRECIO VTA.
    ''' </summary>
    Private Sub ConfigurarComboLista(Optional tipoPC As Boolean = True)


        If tipoPC Then
            Dim selectTipoCalculo As New tipo_producto_calculo
            selectTipoCalculo = cbxTipoCalculo.SelectedItem
            Dim lstPcPermitidosActLp = modEntities.parametro.GetValor("TIPO CALCULO OPERACION ACTUALIZA LISTA PRECIO", "UTILIDAD, FLETE, PRECIO VENTA, FIJAR PRECIO VTA, CALCULAR PRECIO VTA", "Define para que tipo de producto calculo u operación se puede actualizar de manera masiva listas de precios")
            If lstPcPermitidosActLp.Contains(selectTipoCalculo.tipo) Then
                Me.pnlListasPrecios.Visible = True
            Else
                Me.pnlListasPrecios.Visible = False
            End If
        Else
            Dim lstPcPermitidosActLp = modEntities.parametro.GetValor("TIPO CALCULO OPERACION ACTUALIZA LISTA PRECIO", "UTILIDAD, FLETE, PRECIO VENTA, FIJAR PRECIO VTA, CALCULAR PRECIO VTA", "Define para que tipo de producto calculo u operación se puede actualizar de manera masiva listas de precios")
            If lstPcPermitidosActLp.Contains(CStr(cbxOperacion.SelectedItem)) Then
                Me.pnlListasPrecios.Visible = True
            Else
                Me.pnlListasPrecios.Visible = False
            End If
        End If

        ' The panel's visibility changes the layout, so controls are resized afterwards.
        redimensionarControles()

    End Sub

    Private Sub cbxFechaActualizacion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxFechaActualizacion.SelectedIndexChanged
        ' The picker's visibility is what the search checks to decide whether to send a date at
        ' all.
        If cbxFechaActualizacion.Text = "NO FILTRAR" Then
            dtpFechaActualizacion.Visible = False
        Else
            dtpFechaActualizacion.Visible = True
        End If
    End Sub

    Private Sub lklTodos_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklTodos.LinkClicked
        ' Selecting all rows raises SelectionChanged, which refreshes the selected-count labels
        ' and the group marks.
        Me.dgvProductos.SelectAll()
    End Sub
End Class
