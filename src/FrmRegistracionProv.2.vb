' Edits the lines of a supplier invoice form: merchandise, concept and expense lines are
' validated, written into Cls.FacturaLinea and shown in dgvLineas through bgsLineas and
' Cls.ActualizarSource. Each kind of line has a check, an add handler, a Cargar method that fills
' the editor from the selected line, and a Limpiar method that resets it. The shared flag
' modificar decides whether an add handler updates the selected line or appends a new one. A price
' is either typed in a visible importe box and built by AgregarPrecio, or entered in
' FrmFacturaLineaPrecio, in which case the line is added only when that dialog returns OK. The
' last grid row is treated as a totals row, and dgvLineas_DataBindingComplete is called by hand
' after each change of the data source.
Imports modEntities
Imports modFunciones
Imports modPermisos
Imports modCompras.ClsFacturas
Imports modStock
Imports modRecursos

Partial Public Class FrmRegistracionProv
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for a VAT rate from the list in ClsEnumerados, with the current line's rate
    ''' preselected, and stores the dialog's Tag as the line's iva on OK. The grid source is rebuilt
    ''' even when the dialog is cancelled.
    ''' </summary>
    Private Sub btnModificarIva_Click(sender As System.Object, e As System.EventArgs) Handles btnModificarIva.Click
        'abro ventana para ingresar el porcentaje de iva
        Dim frm As Form

        Dim strLabel As String = "Porcentaje de IVA:"
        Dim strTitulo As String = "IVA"
        Dim lstVal = ClsEnumerados.Instancia.lst_iva(True)
        frm = ClsPermisos.loadForm(New FrmIngresar(strLabel, strTitulo, lstVal.Select(Function(s) s).ToList, "", "", CStr(Cls.FacturaLinea.iva)), True)
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Cls.FacturaLinea.iva = frm.Tag
        End If
        bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea)
        dgvLineas_DataBindingComplete(dgvLineas, Nothing) ' Mono raises none when the source's list changes

    End Sub
    ''' <summary>
    ''' Repaints every row except the last (totals) one: the current row gets the selection colours
    ''' and the others the normal ones. For example, with RowCount 5 only rows 0 to 3 are styled,
    ''' because 4 + 1 &lt; 5 fails. Selected cells in importe columns get the two selection colours
    ''' swapped so they stand out within the current row.
    ''' </summary>
    Private Sub dgvLineas_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvLineas.SelectionChanged
        Dim oCell As Object
        Dim oRow As DataGridViewRow
        For Each oRow In dgvLineas.Rows
            If oRow.Index + 1 < dgvLineas.RowCount Then
                For Each oCell In oRow.Cells
                    If dgvLineas.CurrentRow IsNot Nothing AndAlso oRow.Index = dgvLineas.CurrentRow.Index Then
                        oCell.Style.BackColor = colSelBack
                        oCell.Style.ForeColor = colorSelFactura

                        oCell.Style.SelectionBackColor = colSelBack
                        oCell.Style.SelectionForeColor = colorSelFactura
                    Else
                        oCell.Style.BackColor = colBack
                        oCell.Style.ForeColor = colFore

                        oCell.Style.SelectionBackColor = colBack
                        oCell.Style.SelectionForeColor = colFore
                    End If

                    If oCell.OwningColumn.Name.ToLower.Contains("colimporte_") AndAlso oCell.selected Then
                        oCell.Style.SelectionBackColor = colorSelFactura
                        oCell.Style.SelectionForeColor = colSelBack
                    End If
                Next
            End If
        Next

        ' Cls.FacturaLinea follows the grid: it takes the line object held in the hidden
        ' colFacturaLinea cell of the current row, or Nothing when there is no current cell or the
        ' position is on the totals row (Position = Count - 1).
        If dgvLineas.CurrentCell Is Nothing Then
        Else
            If Not dgvLineas.CurrentCell Is Nothing AndAlso bgsLineas.Position < bgsLineas.Count - 1 Then
                Cls.FacturaLinea = dgvLineas_CurrentRow().Cells(colFacturaLinea.Index).Value
                Exit Sub
            End If
        End If
        Cls.FacturaLinea = Nothing
    End Sub
    ''' <summary>
    ''' Collects the distinct rows touched by the selected cells, in the order their first selected
    ''' cell is met. Several selected cells in one row yield that row once.
    ''' </summary>
    Protected Function dgvLineas_SelectedRows() As List(Of DataGridViewRow)
        Dim oDataGridViewCell As DataGridViewCell

        Dim lstRows As New List(Of DataGridViewRow)
        For Each oDataGridViewCell In dgvLineas.SelectedCells
            If Not lstRows.Contains(oDataGridViewCell.OwningRow) Then
                lstRows.Add(oDataGridViewCell.OwningRow)
            End If
        Next
        Return lstRows
    End Function
    ''' <summary>
    ''' Returns Nothing rather than throwing when no cell is current. The callers in the modify
    ''' branches use the result without checking it.
    ''' </summary>
    Protected Function dgvLineas_CurrentRow() As DataGridViewRow
        If dgvLineas.CurrentCell Is Nothing Then
            Return Nothing
        Else
            Return dgvLineas.CurrentCell.OwningRow
        End If
    End Function
    ''' <summary>
    ''' Only acts on a non-totals row and on an importe column whose Tag holds a moneda. It looks up
    ''' the line's price in that currency. When there is none, it builds a new factura_linea_precio
    ''' linked to the line and currency but does not add it to lst_Factura_Linea_Precio. The price
    ''' is handed to ModificarImporte through the grid's Tag.
    ''' </summary>
    Private Sub dgvLineas_CellMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvLineas.CellMouseDoubleClick
        If Not dgvLineas.CurrentCell Is Nothing AndAlso bgsLineas.Position < bgsLineas.Count - 1 Then
            With dgvLineas.CurrentCell
                If .OwningColumn.Name.ToLower.Contains("colimporte_") AndAlso Not .OwningColumn.Tag Is Nothing _
                    AndAlso .OwningColumn.Tag.GetType Is GetType(moneda) Then

                    Dim eg As moneda
                    eg = .OwningColumn.Tag

                    Dim fp As factura_linea_precio
                    fp = Cls.FacturaLinea.lst_Factura_Linea_Precio.Find(Function(f) f.moneda_id = eg.id)
                    If fp Is Nothing Then
                        fp = New factura_linea_precio
                        fp.Factura_linea = Cls.FacturaLinea
                        fp.conciliado = Cls.Factura.conciliado
                        fp.moneda_id = eg.id
                        fp.Moneda = eg
                    End If
                    sender.tag = fp
                    ModificarImporte(sender, Nothing)
                End If
            End With

        End If
    End Sub
    ''' <summary>
    ''' Saves the merchandise editor into a line. It updates the selected line when modificar is
    ''' set, and otherwise starts a new one.
    ''' </summary>
    Private Sub btnAgregarLinea_Click(sender As System.Object, e As System.EventArgs) Handles btnAgregarLinea.Click
        If Not ProductoValido() Then Exit Sub
        If Not modificar Then Cls.FacturaLinea = Nothing

        ' The old VAT and suntuario rates are captured before they are overwritten, so
        ' AdecuarImportesSegunImpuestos can rework the existing prices from the old rates to the
        ' new ones in modify mode.
        Dim IvaOld = Cls.FacturaLinea.iva
        Dim SuntuarioOld = Cls.FacturaLinea.suntuario

        With Cls.FacturaLinea
            .descripcion = txtDescProd.Text
            .cod_bar = txtCodigoProducto.Text
            .cantidad = numCant.Value
            .producto_id = Cls.Producto.id
            .Producto = Cls.Producto

            ' A chosen product overrides the typed code with its own cod_bar, and also takes its
            ' supplier code when a supplier is set.
            If .producto_id > 0 Then
                .cod_bar = .Producto.cod_bar
                If Cls.Proveedor.id > 0 Then
                    .vCodProvAdic = .Producto.get_vCodBarProv(Cls.Proveedor)
                End If
            End If

            If chkSuntuario.Checked Then
                .suntuario = ClsEnumerados.Instancia.lst_suntuario.Last
            Else
                .suntuario = 0
            End If

            ' VAT applies only to conciliado invoices whose selected AFIP type has the TIPO value
            ' "A". Otherwise the line is stored with iva 0, whatever cbxIva shows.
            .iva = 0
            If Cls.Factura.conciliado AndAlso Not cbxTipo.SelectedItem Is Nothing AndAlso CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" Then
                .iva = CDec(cbxIva.Text)
            End If
            .Servicio = Nothing
            .servicio_id = cbxServicioMerc.SelectedValue
            .EstadoFila = "N"c
            .Factura = Cls.Factura

        End With
        ' With the inline importe box visible, the price is built here from the typed amount, and
        ' in add mode AgregarPrecio also appends the line to the invoice.
        If txtImporteMercaderia.Visible Then
            AgregarPrecio(txtImporteMercaderia)
        End If

        ' In modify mode the line is already in the invoice, so only its prices are adjusted and
        ' its grid row refreshed. The quantity error on the current row is cleared and the editor
        ' is reset.
        If modificar Then
            Cls.AdecuarImportesSegunImpuestos(Cls.FacturaLinea, IvaOld, SuntuarioOld)

            dgvLineas_CurrentRow().Cells(colCantidad.Name).ErrorText = Nothing
            bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea)
            dgvLineas_DataBindingComplete(dgvLineas, Nothing)
            modificar = False
            dgvLineas.Enabled = True
            btnCancelarLinea_Click(Nothing, Nothing)
        Else
            ' Without an inline importe, the price comes from FrmFacturaLineaPrecio. The line and
            ' its price are added to the invoice only on OK, so a cancelled dialog leaves the
            ' invoice unchanged and keeps the editor filled.
            If Not txtImporteMercaderia.Visible Then
                Dim frm As Form
                frm = ClsPermisos.loadForm(New FrmFacturaLineaPrecio(Cls.FacturaLinea, Nothing, Cls.Proveedor), True)
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
                    Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(frm.Tag)
                    CType(frm.Tag, factura_linea_precio).Factura_linea = Cls.FacturaLinea
                    bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, frm.Tag)
                    dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                    btnCancelarLinea_Click(Nothing, Nothing)
                    Me.ErrorProvider1.SetError(Me.btnAgregarLinea, Nothing)
                End If
            Else
                ' The inline path rebuilds the whole line source and appends the totals row again.
                ' It does not update a single row.
                bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas, True)
                Cls.AgragarFilaTotales(dgvLineas)
                dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                btnCancelarLinea_Click(Nothing, Nothing)
                Me.ErrorProvider1.SetError(Me.btnAgregarLinea, Nothing)
            End If
        End If
        ' Leaves the binding position on the last row after any add or edit.
        bgsLineas.MoveLast()
    End Sub
    ''' <summary>
    ''' Builds or updates the single price of Cls.FacturaLinea from an importe box, which is taken
    ''' as an amount before tax. It then refreshes the line's grid row. It does nothing when the box
    ''' is hidden.
    ''' </summary>
    Private Sub AgregarPrecio(ByRef txtImporte As TextBox)
        If txtImporte.Visible Then
            ' In modify mode the line is already in lst_FacturaLinea, so it is appended only for a
            ' new line.
            If Not modificar Then Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
            Dim fp As New factura_linea_precio
            ' An existing line reuses its first price and only that one is edited. A line without
            ' prices gets the new fp added.
            If Cls.FacturaLinea.lst_Factura_Linea_Precio.Count > 0 Then
                fp = Cls.FacturaLinea.lst_Factura_Linea_Precio.First
            Else
                Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(fp)
                fp.Factura_linea = Cls.FacturaLinea
            End If
            fp.Factura_linea = Cls.FacturaLinea
            With fp
                .moneda_id = 1
                .conciliado = Cls.Factura.conciliado
                ' Converts the typed amount to an amount with taxes. For example, 100 with iva 21
                ' and suntuario 0 gives 100 * 121 / 100 = 121. Non-numeric text gives 0. The
                ' inline price is always written with moneda_id 1.
                .importe = IIf(IsNumeric(txtImporte.Text), CDbl(txtImporte.Text) * CDbl(100 + .Factura_linea.iva + .Factura_linea.suntuario) / 100, 0)
            End With
            fp.Factura_linea = Cls.FacturaLinea

            ' -1 (a row of its own) is passed for a new line or when the position is on the totals
            ' row, otherwise the current position.
            bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, fp, IIf(Not modificar OrElse bgsLineas.Position = bgsLineas.Count - 1, -1, bgsLineas.Position))
            dgvLineas_DataBindingComplete(dgvLineas, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Checks run in order and stop at the first failure, so only one error mark is set per call. A
    ''' department is required only when its combo is visible and no product is chosen, and an
    ''' inline importe must be numeric and non-zero.
    ''' </summary>
    Private Function ProductoValido() As Boolean
        If txtDescProd.Text.Trim.Length = 0 Then
            Me.ErrorProvider1.SetError(Me.txtDescProd, "Indique la descripción")
            Return False
        Else
            Me.ErrorProvider1.SetError(Me.txtDescProd, Nothing)
        End If
        If cbxServicioMerc.Visible AndAlso Cls.Producto.id = 0 AndAlso (cbxServicioMerc.SelectedItem Is Nothing OrElse cbxServicioMerc.SelectedValue = 0) Then
            Me.ErrorProvider1.SetError(Me.cbxServicioMerc, "Indique el departamento")
            Return False
        End If
        If txtImporteMercaderia.Visible And (Not IsNumeric(txtImporteMercaderia.Text) OrElse CDbl(txtImporteMercaderia.Text) = 0) Then
            Me.ErrorProvider1.SetError(Me.txtImporteMercaderia, "Indique el importe")
            Return False
        End If
        Me.ErrorProvider1.SetError(Me.cbxServicioMerc, Nothing)
        Return True
    End Function
    Private Sub btnCancelarLinea_Click(sender As System.Object, e As System.EventArgs) Handles btnCancelarLinea.Click
        dgvLineas.Enabled = True
        LimpiarProducto()
    End Sub
    ''' <summary>
    ''' Resets the merchandise editor to quantity 1 and importe "0", leaves modify mode and switches
    ''' the add button back to "Agregar". Emptying a non-empty code fires
    ''' txtCodigoProducto_TextChanged, which also drops the chosen product.
    ''' </summary>
    Private Sub LimpiarProducto()
        txtDescProd.Text = ""
        txtCodigoProducto.Text = ""
        numCant.Value = 1
        txtImporteMercaderia.Text = "0"
        Cls.FacturaLinea = Nothing

        modificar = False

        txtDescProd.Select()
        ToolTip1.SetToolTip(btnAgregarLinea, "Agregar")
        btnAgregarLinea.Image = My.Resources.add
        Me.ErrorProvider1.SetError(Me.txtDescProd, Nothing)
    End Sub
    ''' <summary>
    ''' Works as a toggle. With no product chosen it opens the product search seeded with the typed
    ''' code. With a product chosen it removes it. MostrarProducto then updates the button for the
    ''' new state.
    ''' </summary>
    Private Sub btnBuscarProducto_Click(sender As System.Object, e As System.EventArgs) Handles btnBuscarProducto.Click
        If Cls.Producto.id = 0 Then
            Dim frm As Form = New Form
            frm = ClsPermisos.loadForm(New DlgProducto(ClsVariablesSesion.Instancia, txtCodigoProducto.Text, "", Nothing, "", Nothing), False)
            frm.MdiParent = Nothing
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                With CType(frm.Tag, producto)
                    txtDescProd.Text = .descripcion
                    txtCodigoProducto.Text = .cod_bar_proveedor
                End With
                ' The product is assigned after the text boxes because writing txtCodigoProducto
                ' fires TextChanged, which clears Cls.Producto.
                Cls.Producto = CType(frm.Tag, producto)
                numCant.Select()
            End If
        Else
            Cls.Producto = Nothing
            txtCodigoProducto.Select()
        End If

        MostrarProducto()
    End Sub
    ''' <summary>
    ''' Any edit of the code unlinks the chosen product, so a line is never saved with a code that
    ''' does not match its product.
    ''' </summary>
    Private Sub txtCodigoProducto_TextChanged(sender As Object, e As EventArgs) Handles txtCodigoProducto.TextChanged
        Cls.Producto = Nothing
        MostrarProducto()
    End Sub
    ''' <summary>
    ''' The button shows "Quitar producto" with a cross while a product is chosen, and "Buscar
    ''' producto" otherwise. The department combo is re-enabled only when no product is chosen.
    ''' </summary>
    Private Sub MostrarProducto()
        If Cls.Producto.id > 0 Then
            btnBuscarProducto.Image = My.Resources.cross
            ToolTip1.SetToolTip(btnBuscarProducto, "Quitar producto")
            ' A chosen product takes the first department and locks the combo (an empty, hidden
            ' combo has none to take).
            If cbxServicioMerc.Items.Count > 0 Then cbxServicioMerc.SelectedIndex = 0
            cbxServicioMerc.Enabled = False
        Else
            btnBuscarProducto.Image = My.Resources.buscar
            ToolTip1.SetToolTip(btnBuscarProducto, "Buscar producto")
            cbxServicioMerc.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' On Enter, an exact single match fills the editor directly. No match or several matches open
    ''' the search dialog instead.
    ''' </summary>
    Private Sub txtCodigoProducto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigoProducto.KeyPress
        If e.KeyChar = ChrW(13) Then
            'intento buscar el producto
            Dim Clp As New modStock.ClsProducto
            Clp.FindProductosFiltros("", txtCodigoProducto.Text, "", Nothing)
            If Clp.lst_Producto.Count = 1 Then
                With Clp.lst_Producto(0)
                    txtCodigoProducto.Text = .cod_bar
                    txtDescProd.Text = .descripcion
                End With
                ' Writing the code clears the product (TextChanged), so the product found is kept after it.
                Cls.Producto = Clp.lst_Producto(0)
                MostrarProducto()
            Else
                btnBuscarProducto_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the merchandise editor from Cls.FacturaLinea for editing. The code is written before
    ''' Cls.Producto is set because that write clears the product. Controls that are disabled, and a
    ''' zero department or quantity, leave the editor's current values.
    ''' </summary>
    Private Sub CargarProducto()
        With Cls.FacturaLinea
            txtCodigoProducto.Text = .cod_bar
            Cls.Producto = .Producto
            txtDescProd.Text = .descripcion
            If cbxIva.Enabled Then
                ' Shows the line's rate only if it is among the credit VAT rates returned by
                ' ClsEnumerados.
                cbxIva.Text = CStr(ClsEnumerados.Instancia.lst_iva_credito(True).Find(Function(s) s = .iva))
            End If

            If chkSuntuario.Enabled Then chkSuntuario.Checked = .suntuario > 0
            If .servicio_id > 0 Then
                cbxServicioMerc.SelectedValue = .servicio_id
            End If

            If .cantidad > 0 Then
                numCant.Value = .cantidad
            End If
            If txtImporteMercaderia.Visible AndAlso .lst_Factura_Linea_Precio.Count > 0 Then
                ' Shows the first price without tax rounded to two decimals, for example 82.645
                ' becomes 82.65, so the box holds the amount AgregarPrecio expects before tax.
                txtImporteMercaderia.Text = Math.Round(CDec(.lst_Factura_Linea_Precio.First.vImporteSinIva), 2)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Copies the chosen concept's text into the free-text description and focuses it for editing.
    ''' </summary>
    Private Sub cbxServicio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxServicio.SelectedIndexChanged
        txtServicio.Text = cbxServicio.Text
        txtServicio.Select()
    End Sub
    ''' <summary>
    ''' Saves the concept editor into a line with quantity 1, following the same update-or-append
    ''' rules as the merchandise handler.
    ''' </summary>
    Private Sub btnAgregarConcepto_Click(sender As Object, e As EventArgs) Handles btnAgregarConcepto.Click
        If ConceptoValido() Then
            If Not modificar Then Cls.FacturaLinea = Nothing
            With Cls.FacturaLinea
                .Servicio = cbxServicio.SelectedItem
                .servicio_id = Cls.FacturaLinea.Servicio.id
                .descripcion = txtServicio.Text
                .cantidad = 1

                .iva = 0
                ' Unlike merchandise lines, VAT on a concept does not depend on the invoice being
                ' conciliado, only on an AFIP type A (a test invoice lists its types as plain text).
                If TypeOf cbxTipo.SelectedItem Is afip_tablas AndAlso CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" Then
                    .iva = CDec(cbxIvaConcepto.Text)
                End If
                .EstadoFila = "N"c
                .Factura = Cls.Factura
            End With

            ' An inline importe sets the price here. Otherwise a new line gets its price from
            ' FrmFacturaLineaPrecio and is added only on OK.
            If txtImporteConcepto.Visible Then AgregarPrecio(txtImporteConcepto)

            If modificar Then
                dgvLineas_CurrentRow().Cells(colCantidad.Name).ErrorText = Nothing
                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea)
                dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                modificar = False
                dgvLineas.Enabled = True
                btnCancelarConcepto_Click(Nothing, Nothing)
            ElseIf Not txtImporteConcepto.Visible Then
                'cargo el importe
                Dim frmPre As Form
                frmPre = ClsPermisos.loadForm(New FrmFacturaLineaPrecio(Cls.FacturaLinea, Nothing, Cls.Proveedor), True)
                If frmPre.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
                    Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(frmPre.Tag)
                    CType(frmPre.Tag, factura_linea_precio).Factura_linea = Cls.FacturaLinea
                    bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, frmPre.Tag)
                    dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                    btnCancelarConcepto_Click(Nothing, Nothing)
                    Me.ErrorProvider1.SetError(Me.btnAgregarConcepto, Nothing)
                End If
            End If
        End If
        bgsLineas.MoveLast()
    End Sub
    ''' <summary>
    ''' A concept must be chosen first, and an inline importe must be numeric and non-zero.
    ''' </summary>
    Private Function ConceptoValido() As Boolean

        If cbxServicio.SelectedItem Is Nothing Then
            Me.ErrorProvider1.SetError(Me.cbxServicio, "Indique el concepto")
            Return False
        ElseIf txtImporteConcepto.Visible And (Not IsNumeric(txtImporteConcepto.Text) OrElse CDbl(txtImporteConcepto.Text) = 0) Then
            Me.ErrorProvider1.SetError(Me.txtImporteConcepto, "Indique el importe")
            Return False
        Else
            Me.ErrorProvider1.SetError(Me.cbxServicio, Nothing)
            Return True
        End If

    End Function
    ''' <summary>
    ''' Resets the concept editor. Re-running the combo handler fills the description with the
    ''' selected concept's text instead of leaving it empty.
    ''' </summary>
    Private Sub LimpiarConcepto()

        txtImporteConcepto.Text = "0"
        Cls.FacturaLinea = Nothing
        modificar = False
        cbxServicio_SelectedIndexChanged(Nothing, Nothing)

        ToolTip1.SetToolTip(btnAgregarConcepto, "Agregar Concepto")
        btnAgregarConcepto.Image = My.Resources.add
    End Sub
    ''' <summary>
    ''' Fills the concept editor from the selected line. The VAT box is written only when enabled,
    ''' and the importe only when visible and a price exists.
    ''' </summary>
    Private Sub CargarConcepto()
        With Cls.FacturaLinea
            cbxServicio.SelectedValue = .servicio_id
            If cbxIvaConcepto.Enabled Then cbxIvaConcepto.Text = CStr(.iva)
            If txtImporteConcepto.Visible AndAlso .lst_Factura_Linea_Precio.Count > 0 Then
                txtImporteConcepto.Text = Math.Round(CDec(.lst_Factura_Linea_Precio.First.vImporteSinIva), 2)
            End If
        End With
    End Sub
    Private Sub btnCancelarConcepto_Click(sender As Object, e As EventArgs) Handles btnCancelarConcepto.Click
        dgvLineas.Enabled = True
        LimpiarConcepto()
    End Sub

    Private Sub cbxGasto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxGasto.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Saves the expense editor into a line with its type, cost centre entity, due date, branch and
    ''' quantity. VAT is applied as for merchandise: only on conciliado invoices of AFIP type A.
    ''' </summary>
    Private Sub btnAgregarGasto_Click(sender As Object, e As EventArgs) Handles btnAgregarGasto.Click
        If GastoValido() Then
            If Not modificar Then
                Cls.FacturaLinea = Nothing
            End If
            With Cls.FacturaLinea
                .Gasto_tipo = cbxGasto.SelectedItem
                .gasto_tipo_id = .Gasto_tipo.id
                .descripcion = txtGasto.Text

                .entidad_id = cbxCentroCostos.SelectedValue
                ' The line's entity is taken from the selected centro_costo, while entidad_id
                ' comes from the combo's value.
                .Entidad = CType(cbxCentroCostos.SelectedItem, centro_costo).Entidad
                .vencimiento = dtpVencimientoGastos.Value
                .Sucursal = Nothing
                .sucursal_id = cbxSucursalGasto.SelectedValue
                .cantidad = nudCantGasto.Value
                .iva = 0
                If Cls.Factura.conciliado Then
                    If CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" Then
                        .iva = cbxIvaGasto.Text
                    End If
                End If
                .EstadoFila = "N"
                .Factura = Cls.Factura
            End With

            ' An inline importe sets the price through AgregarPrecio. Otherwise a new line is
            ' added only when FrmFacturaLineaPrecio returns OK.
            If txtImporteGasto.Visible Then
                AgregarPrecio(txtImporteGasto)
            End If
            If modificar Then
                dgvLineas_CurrentRow().Cells(colCantidad.Name).ErrorText = Nothing
                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea)
                dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                modificar = False
                dgvLineas.Enabled = True
                btnCancelarGasto_Click(Nothing, Nothing)
            Else
                'Sucede cuando no hay valor en el ultimo Iva
                If Not txtImporteGasto.Visible Then
                    Dim frm As Form = ClsPermisos.loadForm(New FrmFacturaLineaPrecio(Cls.FacturaLinea, Nothing, Cls.Proveedor), True)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
                        Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(frm.Tag)
                        CType(frm.Tag, factura_linea_precio).Factura_linea = Cls.FacturaLinea
                        bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, frm.Tag)
                        dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                    End If
                End If
                btnCancelarGasto_Click(Nothing, Nothing)
                ErrorProvider1.SetError(btnAgregarGasto, Nothing)
            End If
            ' Resets the expense editor and leaves modify mode once the line is saved, whichever
            ' branch ran.
            LimpiarGasto()
        End If
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order (importe, expense type, cost centre, branch), and the first
    ''' failure returns False. A cost centre value of 0 counts as none chosen.
    ''' </summary>
    Private Function GastoValido() As Boolean
        If txtImporteGasto.Visible And (Not IsNumeric(txtImporteGasto.Text) OrElse CDbl(txtImporteGasto.Text) = 0) Then
            ErrorProvider1.SetError(txtImporteGasto, "Indique el importe")
            Return False
        Else
            If cbxGasto.SelectedItem Is Nothing Then
                ErrorProvider1.SetError(cbxGasto, "Indique el gasto")
                Return False
            Else
                ErrorProvider1.SetError(cbxGasto, Nothing)
                If cbxCentroCostos.SelectedItem Is Nothing OrElse cbxCentroCostos.SelectedValue = 0 Then
                    ErrorProvider1.SetError(cbxCentroCostos, "Indique el centro de costos")
                    Return False
                Else
                    ErrorProvider1.SetError(cbxCentroCostos, Nothing)
                    If cbxSucursalGasto.SelectedItem Is Nothing Then
                        ErrorProvider1.SetError(cbxSucursalGasto, "Indique la sucursal")
                        Return False
                    Else
                        ErrorProvider1.SetError(cbxSucursalGasto, Nothing)
                        Return True
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Resets the expense editor to an importe of "0" and an empty description, leaves modify mode
    ''' and restores the add button's tooltip and icon.
    ''' </summary>
    Private Sub LimpiarGasto()
        txtImporteGasto.Text = "0"
        txtGasto.Text = ""
        Cls.FacturaLinea = Nothing
        cbxGasto_SelectedIndexChanged(Nothing, Nothing)
        modificar = False
        ToolTip1.SetToolTip(btnAgregarGasto, "Agregar Gasto")
        btnAgregarGasto.Image = My.Resources.add
    End Sub
    ''' <summary>
    ''' Fills the expense editor from the selected line. Zero ids leave their combos on the current
    ''' choice, and the importe is shown rounded to two decimals without tax.
    ''' </summary>
    Private Sub CargarGasto()
        With Cls.FacturaLinea
            txtGasto.Text = .descripcion
            nudCantGasto.Value = .cantidad
            If .gasto_tipo_id > 0 Then
                cbxGasto.SelectedValue = .gasto_tipo_id
            End If
            If .entidad_id > 0 Then
                cbxCentroCostos.SelectedValue = .entidad_id
            End If
            If cbxIvaGasto.Enabled Then
                cbxIvaGasto.Text = .iva
            End If
            dtpVencimientoGastos.Value = .vencimiento
            If .sucursal_id > 0 Then
                cbxSucursalGasto.SelectedValue = .sucursal_id
            End If
            If txtImporteGasto.Visible Then
                If .lst_Factura_Linea_Precio.Count > 0 Then
                    txtImporteGasto.Text = Math.Round(.lst_Factura_Linea_Precio.First.vImporteSinIva, 2)
                End If
            End If
        End With
    End Sub
    Private Sub btnCancelarGasto_Click(sender As Object, e As EventArgs) Handles btnCancelarGasto.Click
        dgvLineas.Enabled = True
        LimpiarGasto()
    End Sub
    ''' <summary>
    ''' Suggests an expense type while typing. It takes the type of the first line in
    ''' Cls.lstFacturaLinea whose description ContienePalabras matches the text, and keeps the
    ''' current choice when no line matches.
    ''' </summary>
    Private Sub txtGasto_TextChanged(sender As Object, e As EventArgs) Handles txtGasto.TextChanged
        If txtGasto.Text.Length > 0 Then
            Dim lst As IEnumerable(Of factura_linea) = Cls.lstFacturaLinea.Where(Function(fl) ContienePalabras(fl.descripcion, txtGasto.Text))
            If lst.Count > 0 Then
                cbxGasto.SelectedValue = lst.First.gasto_tipo_id
            End If
        End If
    End Sub

End Class
