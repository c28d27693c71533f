' FrmRegistracionProv_2015: handlers of the screen's events: taxes and
' extras of the voucher, the lines' menu, the header fields, and the searches of remitos,
' cheques and repair orders. FrmRegistracionProv and FrmRegistracionProv_2015 are the same
' screen; each carries this same piece.
Imports modEntities
Imports modFunciones.FuncUtiles

Partial Public Class FrmRegistracionProv_2015

    Private Sub RefrescarGrillas()
        bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
        Cls.AgragarFilaTotales(dgvLineas)
        bgsFacturaExtra.DataSource = Cls.Factura.lst_FacturaExtra.FindAll(Function(x) x.EstadoFila <> "D")
        bgsFacturaImpueso.DataSource = Cls.Factura.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
        ActualizarTotales()
    End Sub

    ''' <summary>The totals box follows the voucher, as in FrmFacturaCompraCantidad.</summary>
    Private Sub ActualizarTotales()
        With Cls.Factura
            lblTotalBruto.Text = .v_TotalFacturaBruto.ToString("C2")
            lblTotIva.Text = .v_TotalIva.ToString("C2")
            lblTotImpuestos.Text = (.v_TotalImpuestosCredito - .v_TotalImpuestosDebito + .v_TotalImpuestosOtro).ToString("C2")
            lblTotalFactura.Text = .v_TotalFactura.ToString("C2")
        End With
    End Sub

#Region "Impuestos"

    Private Function DatosImpuesto() As ClsVarios
        Return New ClsVarios With {
            .parNombreTxt = "Importe", .parNombreCbx = "Impuesto", .parMensaje = "Indique el impuesto o la bonificación",
            .parLst = (From im In ClsEnumerados.Instancia.lst_impuesto Where im.grupo <> "IVA" AndAlso im.tipo = "CREDITO" Order By im.orden).ToList,
            .parCbxDisplayMember = "v_nombre", .parCbxValueMember = "id", .parQueMostrar = 3, .parTipoDato = "D"c}
    End Function

    ''' <summary>
    ''' The taxes offered exclude the IVA group and keep only CREDITO entries, ordered by orden; add
    ''' and modify share these parameters, so both show the same list.
    ''' </summary>
    Private Sub btnAgregarImpuesto_Click(sender As Object, e As EventArgs) Handles btnAgregarImpuesto.Click
        Dim datos = DatosImpuesto()
        ' FrmIngresar returns its answers in the same datos object, whose salCbxSelectedValue and
        ' salTxtText are read once the dialog returns OK.
        If New FrmIngresar(datos).ShowDialog() <> DialogResult.OK Then Return
        ' A new tax is marked "N" and takes its Impuesto object from the catalogue by id, so the
        ' grid can show its name before it is saved.
        Dim fi As New factura_impuesto With {.impuesto_id = CInt(datos.salCbxSelectedValue), .importe = CDec(datos.salTxtText), .EstadoFila = "N"c}
        fi.Impuesto = ClsEnumerados.Instancia.lst_impuesto.Find(Function(x) x.id = fi.impuesto_id)
        Cls.Factura.lst_FacturaImpuesto.Add(fi)
        RefrescarGrillas()
    End Sub

    Private Sub btnModificarImpuesto_Click(sender As Object, e As EventArgs) Handles btnModificarImpuesto.Click
        ' Cls.FacturaImpuesto follows the grid's selection (dgvFacturaImpuesto_SelectionChanged),
        ' so nothing selected means nothing to edit.
        If Cls.FacturaImpuesto Is Nothing Then Return
        Dim datos = DatosImpuesto()
        ' The dialog opens showing the tax and amount already on the row.
        datos.parCbxDefaultValue = Cls.FacturaImpuesto.impuesto_id
        datos.parDatoDefectoTxt = CStr(Cls.FacturaImpuesto.importe)
        If New FrmIngresar(datos).ShowDialog() <> DialogResult.OK Then Return
        With Cls.FacturaImpuesto
            .impuesto_id = CInt(datos.salCbxSelectedValue)
            .Impuesto = ClsEnumerados.Instancia.lst_impuesto.Find(Function(x) x.id = CInt(datos.salCbxSelectedValue))
            .importe = CDec(datos.salTxtText)
            ' Only a saved row (id > 0) becomes "U"; an unsaved one keeps "N" so the save still
            ' inserts it.
            If .id > 0 Then .EstadoFila = "U"c
        End With
        RefrescarGrillas()
    End Sub

    Private Sub btnQuitarImpuesto_Click(sender As Object, e As EventArgs) Handles btnQuitarImpuesto.Click
        If Cls.FacturaImpuesto Is Nothing Then Return
        ' Saved taxes stay marked "D" so the save deletes them; unsaved ones are dropped.
        If Cls.FacturaImpuesto.id > 0 Then Cls.FacturaImpuesto.EstadoFila = "D"c Else Cls.Factura.lst_FacturaImpuesto.Remove(Cls.FacturaImpuesto)
        ' The rebuild hides rows marked "D", which stay in the list for the save.
        RefrescarGrillas()
    End Sub

    Private Sub cmsFacturaImpuesto_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsFacturaImpuesto.Opening
        ' Position is -1 when the binding source is empty, so edit and remove need a row.
        btnModificarImpuesto.Enabled = bgsFacturaImpueso.Position > -1
        btnQuitarImpuesto.Enabled = bgsFacturaImpueso.Position > -1
        ' A supplier whose VAT condition contains "MONOTRIBUTISTA", in any case, cannot receive
        ' new taxes; existing ones can still be edited or removed.
        btnAgregarImpuesto.Enabled = Not Cls.Proveedor.condicioniva.ToUpper.Contains("MONOTRIBUTISTA")
    End Sub

    Private Sub dgvFacturaImpuesto_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFacturaImpuesto.SelectionChanged
        ' Keeps Cls.FacturaImpuesto in step with the grid so the menu's handlers act on the row
        ' under the cursor.
        Cls.FacturaImpuesto = If(bgsFacturaImpueso.Position > -1, CType(bgsFacturaImpueso.Current, factura_impuesto), Nothing)
    End Sub

    Private Sub dgvFacturaImpuesto_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturaImpuesto.DataBindingComplete
        ' After each rebind the grid shows no highlighted row.
        dgvFacturaImpuesto.ClearSelection()
    End Sub

    ''' <summary>The tax box grows upward to max and shrinks back to min.</summary>
    Private Sub btnFacturaImpuesto_Click(sender As Object, e As EventArgs) Handles btnFacturaImpuesto.Click
        ExpandirCaja(gbxFacturaImpuesto, dgvFacturaImpuesto)
    End Sub

    ''' <summary>
    ''' Toggles between the form's max and min heights while the bottom edge stays put: Top 400 and
    ''' Height 100 with max 250 gives Top 250 and Height 250, bottom still 500; collapsing moves Top
    ''' down by Height minus min.
    ''' </summary>
    Private Sub ExpandirCaja(gbx As GroupBox, dgv As DataGridView)
        If gbx.Height < max Then
            gbx.Top -= (max - gbx.Height)
            gbx.Height = max
        Else
            gbx.Top += (gbx.Height - min)
            gbx.Height = min
        End If
        ' The grid fills the box below its own top, less its bottom margin, and never gets a
        ' negative height.
        dgv.Height = Math.Max(0, gbx.Height - dgv.Top - dgv.Margin.Bottom)
    End Sub

#End Region

#Region "Extras"

    Private Sub btnAgregarExtra_Click(sender As Object, e As EventArgs) Handles btnAgregarExtra.Click
        ' FrmFacturaExtra hands the extra back in Tag; the Contains check keeps an extra that is
        ' already in the list from being added twice.
        Using frm As New FrmFacturaExtra(Cls.Factura)
            If frm.ShowDialog() = DialogResult.OK AndAlso frm.Tag IsNot Nothing Then
                Dim fe As factura_extra = frm.Tag
                If Not Cls.Factura.lst_FacturaExtra.Contains(fe) Then Cls.Factura.lst_FacturaExtra.Add(fe)
                RefrescarGrillas()
            End If
        End Using
    End Sub

    Private Sub btnModificarExtra_Click(sender As Object, e As EventArgs) Handles btnModificarExtra.Click
        If Cls.FacturaExtra Is Nothing Then Return
        ' The chosen extra is passed to the dialog; after OK the only change made here is marking
        ' a saved one "U".
        Using frm As New FrmFacturaExtra(Cls.Factura, Cls.FacturaExtra)
            If frm.ShowDialog() = DialogResult.OK Then
                If Cls.FacturaExtra.id > 0 Then Cls.FacturaExtra.EstadoFila = "U"c
                RefrescarGrillas()
            End If
        End Using
    End Sub

    Private Sub btnQuitarExtra_Click(sender As Object, e As EventArgs) Handles btnQuitarExtra.Click
        If Cls.FacturaExtra Is Nothing Then Return
        ' Same rule as for taxes: saved extras are marked "D" for the save, unsaved ones leave the
        ' list.
        If Cls.FacturaExtra.id > 0 Then Cls.FacturaExtra.EstadoFila = "D"c Else Cls.Factura.lst_FacturaExtra.Remove(Cls.FacturaExtra)
        RefrescarGrillas()
    End Sub

    Private Sub cmsFacturaExtra_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsFacturaExtra.Opening
        ' Edit and remove need a row in the binding source.
        btnModificarExtra.Enabled = bgsFacturaExtra.Position > -1
        btnQuitarExtra.Enabled = bgsFacturaExtra.Position > -1
        ' A voucher without debt has no extras.
        btnAgregarExtra.Enabled = Not chkSinDeuda.Checked
    End Sub

    Private Sub dgvFacturaExtra_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFacturaExtra.SelectionChanged
        ' Keeps Cls.FacturaExtra in step with the grid's current row.
        Cls.FacturaExtra = If(bgsFacturaExtra.Position > -1, CType(bgsFacturaExtra.Current, factura_extra), Nothing)
    End Sub

    Private Sub dgvFacturaExtra_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturaExtra.DataBindingComplete
        dgvFacturaExtra.ClearSelection()
    End Sub

    Private Sub btnFacturaExtra_Click(sender As Object, e As EventArgs) Handles btnFacturaExtra.Click
        ' The extras box uses the same max/min toggle as the taxes box.
        ExpandirCaja(gbxFacturaExtra, dgvFacturaExtra)
    End Sub

    ''' <summary>Without debt the extras go: the voucher is settled at once.</summary>
    Private Sub chkSinDeuda_CheckedChanged(sender As Object, e As EventArgs) Handles chkSinDeuda.CheckedChanged
        If chkSinDeuda.Checked Then
            ' Iterates over a copy because Remove changes lst_FacturaExtra, and changing a List
            ' inside its own For Each throws. Unchecking the box does not bring the extras back.
            For Each fe In Cls.Factura.lst_FacturaExtra.ToList
                If fe.id > 0 Then fe.EstadoFila = "D"c Else Cls.Factura.lst_FacturaExtra.Remove(fe)
            Next
            RefrescarGrillas()
        End If
    End Sub

#End Region

#Region "Líneas"

    Private Sub cmsLineas_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsLineas.Opening
        ' The last row is the totals row.
        Dim hayLinea = dgvLineas.CurrentCell IsNot Nothing AndAlso bgsLineas.Position < bgsLineas.Count - 1 AndAlso Cls.FacturaLinea IsNot Nothing
        ' Edit and remove need a current cell, a position before the totals row and a line picked
        ' by selection.
        btnModificarLinea.Enabled = hayLinea
        btnQuitarLinea.Enabled = hayLinea
    End Sub

    ''' <summary>The line goes back to its tab (goods, concept or expense) to be edited.</summary>
    Private Sub btnModificarLinea_Click(sender As Object, e As EventArgs) Handles btnModificarLinea.Click
        If Cls.FacturaLinea Is Nothing Then Return
        ' modificar blocks the other tabs (tbcLineas_Selecting) and, with the grid disabled, holds
        ' the screen on this line until it is added or cancelled.
        modificar = True
        dgvLineas.Enabled = False
        ' An expense type wins over a product, and a line with neither is treated as a concept.
        If Cls.FacturaLinea.gasto_tipo_id > 0 Then
            tbcLineas.SelectedTab = tbpGasto
            CargarGasto()
        ElseIf Cls.FacturaLinea.producto_id > 0 OrElse Cls.FacturaLinea.producto_stk_id > 0 Then
            tbcLineas.SelectedTab = tbpMercaderia
            CargarProducto()
        Else
            tbcLineas.SelectedTab = tbpConcepto
            CargarConcepto()
        End If
    End Sub

    Private Sub btnQuitarLinea_Click(sender As Object, e As EventArgs) Handles btnQuitarLinea.Click
        ' The default button is No, so Enter alone deletes nothing.
        If MessageBox.Show("¿Está seguro que desea eliminar las líneas seleccionadas?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
        For Each row In dgvLineas_SelectedRows()
            ' Rows come once each from the selected cells; the last index is the totals row and is
            ' skipped.
            If row.Index < bgsLineas.Count - 1 Then
                ' The colFacturaLinea column carries the factura_linea object behind each row.
                Dim fl As factura_linea = row.Cells(colFacturaLinea.Index).Value
                If fl IsNot Nothing Then
                    If fl.id > 0 Then fl.EstadoFila = "D"c Else Cls.Factura.lst_FacturaLinea.Remove(fl)
                End If
            End If
        Next
        ' The edited line is cleared because it may be one of those just removed.
        Cls.FacturaLinea = Nothing
        RefrescarGrillas()
    End Sub

    Private Sub dgvLineas_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvLineas.DataBindingComplete
        ' The totals row closes the grid.
        If dgvLineas.RowCount > 0 Then dgvLineas.Rows(dgvLineas.RowCount - 1).DefaultCellStyle.Font = New Font(dgvLineas.Font, FontStyle.Bold)
        ' The totals box is refreshed on every rebind of the lines grid, including the direct
        ' calls made after changing the source.
        ActualizarTotales()
    End Sub

    ''' <summary>While a line is being edited the other tabs cannot be chosen.</summary>
    Private Sub tbcLineas_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles tbcLineas.Selecting
        ' Cancelling the Selecting event keeps the current tab while a line is being edited.
        If modificar Then e.Cancel = True
    End Sub

    Private Sub tbcLineas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcLineas.SelectedIndexChanged
        ' Focus goes to the first field of the tab just shown.
        If tbcLineas.SelectedTab Is tbpMercaderia Then
            txtCodigoProducto.Select()
        ElseIf tbcLineas.SelectedTab Is tbpConcepto Then
            cbxServicio.Select()
        ElseIf tbcLineas.SelectedTab Is tbpGasto Then
            cbxGasto.Select()
        End If
    End Sub

    Private Sub cbxCentroCostos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxCentroCostos.SelectedIndexChanged
        ' While an expense is edited the cost centre goes straight to it.
        If modificar AndAlso Cls.FacturaLinea IsNot Nothing AndAlso Cls.FacturaLinea.gasto_tipo_id > 0 AndAlso IsNumeric(cbxCentroCostos.SelectedValue) Then
            Cls.FacturaLinea.entidad_id = CInt(cbxCentroCostos.SelectedValue)
        End If
    End Sub

    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporteConcepto.KeyPress, txtImporteGasto.KeyPress, txtImporteMercaderia.KeyPress
        ' contDecimal returns the character to keep; its third argument is False only for a credit
        ' note, and 2 is passed for every amount box.
        e.KeyChar = contDecimal(sender, e.KeyChar, Cls.Factura.tipo_factura <> "NC COMPRA", 2)
    End Sub

    Private Sub txtImporteGasto_KeyDown(sender As Object, e As KeyEventArgs) Handles txtImporteGasto.KeyDown
        ' Enter in the expense amount adds the expense as the add button would.
        If e.KeyCode = Keys.Enter Then btnAgregarGasto_Click(Nothing, Nothing)
    End Sub

    Private Sub txtImporteMercaderia_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtImporteMercaderia.Validating
        ErrorProvider1.SetError(txtImporteMercaderia, Nothing)
        ' An empty box passes here; ProductoValido rejects an empty or zero amount when the line
        ' is added.
        If txtImporteMercaderia.Text <> "" AndAlso Not IsNumeric(txtImporteMercaderia.Text) Then
            ErrorProvider1.SetError(txtImporteMercaderia, "Importe inválido")
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Encabezado"

    ''' <summary>The letter of the chosen type goes to the invoice; VAT is asked only for A and M.</summary>
    Private Sub cbxTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTipo.SelectedIndexChanged
        ' SelectedItem is Nothing while the DataSource is being replaced, and then nothing
        ' changes.
        If cbxTipo.SelectedItem Is Nothing Then Return
        If TypeOf cbxTipo.SelectedItem Is afip_tablas Then
            ' AFIP entries carry the letter in their "TIPO" extra; test types are plain text,
            ' whose Text is the letter itself.
            Cls.Factura.tipo = CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO")
        Else
            Cls.Factura.tipo = cbxTipo.Text
        End If
        ' This narrows what AdecuarFacturaConciliado enables: a conciliated B or C leaves the VAT
        ' boxes off, and only A or M turns them on.
        Dim conIva = Cls.Factura.conciliado AndAlso (Cls.Factura.tipo = "A" OrElse Cls.Factura.tipo = "M")
        cbxIva.Enabled = conIva
        cbxIvaConcepto.Enabled = conIva
        cbxIvaGasto.Enabled = conIva
    End Sub

    Private Sub cbxTipo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbxTipo.Validating
        ErrorProvider1.SetError(cbxTipo, Nothing)
        ' Typed text with no list item chosen still passes, since a test type may be written by
        ' hand.
        If cbxTipo.SelectedIndex = -1 AndAlso cbxTipo.Text.Trim = "" Then
            ErrorProvider1.SetError(cbxTipo, "Indique el tipo de comprobante")
            e.Cancel = True
        End If
    End Sub

    Private Sub chkVencimiento_CheckedChanged(sender As Object, e As EventArgs) Handles chkVencimiento.CheckedChanged
        dtpVencimiento.Enabled = chkVencimiento.Checked
    End Sub

    Private Sub dtpFecha_ValueChanged(sender As Object, e As EventArgs) Handles dtpFecha.ValueChanged
        ' The due date never precedes the voucher date.
        If dtpVencimiento.Value < dtpFecha.Value Then dtpVencimiento.Value = dtpFecha.Value
    End Sub

    Private Sub dtpFecha_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles dtpFecha.Validating
        ErrorProvider1.SetError(dtpFecha, Nothing)
        ' Only the date part is compared with ClsMain.FechaHoy, so any hour of today is accepted.
        If dtpFecha.Value.Date > ClsMain.FechaHoy Then
            ErrorProvider1.SetError(dtpFecha, "La fecha no puede ser posterior a hoy")
            e.Cancel = True
        End If
    End Sub

    Private Sub txtComprobante_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtComprobante1.KeyPress, txtComprobante2.KeyPress, txtNroCompostura.KeyPress, txtNroRecepcion.KeyPress
        ' Enter is swallowed in all four boxes; in the repair and remito boxes it also starts
        ' their search.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            If sender Is txtNroCompostura Then btnBuscarCompostura_Click(Nothing, Nothing)
            If sender Is txtNroRecepcion Then btnBuscarRemito_Click(Nothing, Nothing)
        ElseIf Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>Point of sale to 4 digits and number to 8; the voucher must not be registered already.</summary>
    Private Sub txtComprobante_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtComprobante1.Validating, txtComprobante2.Validating
        ' Both number boxes share this handler, and the error always shows on txtComprobante2.
        Dim txt As TextBox = sender
        ErrorProvider1.SetError(txtComprobante2, Nothing)
        If txt.Text = "" Then Return
        ' Pads with zeros: "12" in the point of sale becomes "0012", and "345" in the number
        ' becomes "00000345".
        txt.Text = txt.Text.PadLeft(If(txt Is txtComprobante1, 4, 8), "0"c)
        If txtComprobante1.Text <> "" AndAlso txtComprobante2.Text <> "" Then
            ' The number is written into the invoice before the duplicate check, so a rejected
            ' number stays in Cls.Factura until it is changed.
            Cls.Factura.nro_factura = txtComprobante1.Text & "-" & txtComprobante2.Text
            If Not Cls.NroFacturaValido() Then
                ErrorProvider1.SetError(txtComprobante2, "El comprobante ya está registrado para este proveedor")
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>A test voucher gets the next internal number of the branch.</summary>
    Private Sub btnAutocompletarNro_Click(sender As Object, e As EventArgs) Handles btnAutocompletarNro.Click
        With Cls.Factura
            ' Built as "2", then the branch number filled by CerosAIzq to 3 characters, a dash and
            ' the value of ReturnLastNroEntidad filled to 8; the split below relies on that shape,
            ' taking four characters before the dash and everything after it.
            .nro_factura = "2" & CerosAIzq(ClsVariablesSesion.Instancia.Sucursal.nro, 3, "0", True) & "-" & CerosAIzq(.ReturnLastNroEntidad(), 8, "0", True)
            txtComprobante1.Text = .nro_factura.Substring(0, 4)
            txtComprobante2.Text = .nro_factura.Substring(5)
        End With
    End Sub

    ''' <summary>Due dates: instalments "date;amount" separated by "|"; the whole total at the due date by default.</summary>
    Private Sub lklDetallarPago_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklDetallarPago.LinkClicked
        ' FindAll returns a separate list, so removing from lst_PagoDetalle inside the later loop
        ' is allowed.
        Dim cuotas = Cls.Factura.lst_PagoDetalle.FindAll(Function(p) p.EstadoFila <> "D")
        Dim texto = String.Join("|", cuotas.Select(Function(p) p.vencimiento.ToShortDateString & ";" & p.importe.ToString))
        ' With no instalments the box proposes one instalment for the whole total, at the due date
        ' when it is checked and at the voucher date otherwise.
        If texto = "" Then texto = If(chkVencimiento.Checked, dtpVencimiento.Value, dtpFecha.Value).ToShortDateString & ";" & Cls.Factura.v_TotalFactura.ToString
        Dim resp = InputBox("Vencimientos (fecha;importe), separados por '|':", "Vencimientos", texto)
        ' An empty answer, which is also what Cancel returns, leaves the instalments as they were.
        If resp = "" Then Return
        For Each p In cuotas
            ' Every current instalment is replaced: saved ones are marked "D", unsaved ones are
            ' dropped.
            If p.id > 0 Then p.EstadoFila = "D"c Else Cls.Factura.lst_PagoDetalle.Remove(p)
        Next
        Dim nro = 0
        For Each parte In resp.Split("|"c)
            Dim d = parte.Split(";"c)
            ' Malformed parts are skipped without a warning, and instalment numbers count only
            ' accepted parts: "d1;500|x|d2;300" gives instalments 1 and 2.
            If d.Length = 2 AndAlso IsDate(d(0)) AndAlso IsNumeric(d(1)) Then
                nro += 1
                Cls.Factura.lst_PagoDetalle.Add(New pago_detalle With {.vencimiento = CDate(d(0)), .importe = CDec(d(1)), .cuota = nro, .EstadoFila = "N"c})
            End If
        Next
    End Sub

#End Region

#Region "Búsquedas"

    ''' <summary>Pending received remitos of the supplier (or the one numbered in txtNroRecepcion) become lines.</summary>
    Private Sub btnBuscarRemito_Click(sender As Object, e As EventArgs) Handles btnBuscarRemito.Click
        Using dlg As New DlgRemito("no", "recibidos", Cls.Proveedor.Entidad, Cls.lstRemitos)
            ' The dialog returns in Tag either one remito or a collection of them.
            If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.Tag Is Nothing Then Return
            If TypeOf dlg.Tag Is remito Then
                Cls.lstRemitos.Add(dlg.Tag)
            Else
                Cls.lstRemitos.AddRange(dlg.Tag)
            End If
        End Using
        ' Lines are built from the collected remitos only after the dialog closes, and the grids
        ' are then rebuilt.
        Cls.CargarRemitoEnFactura(False)
        RefrescarGrillas()
    End Sub

    ''' <summary>Rejected cheques of the supplier become lines (debit notes).</summary>
    Private Sub btnBuscarCheque_Click(sender As Object, e As EventArgs) Handles btnBuscarCheque.Click
        Using dlg As New modTesoreria.DlgCheque(Cls.Proveedor, Nothing, False, True, True, ClsVariablesSesion.Instancia, True)
            If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.Tag Is Nothing Then Return
            Dim lst As New List(Of cheque)
            ' A single cheque or a collection in Tag becomes one list before lines are added.
            If TypeOf dlg.Tag Is cheque Then lst.Add(dlg.Tag) Else lst.AddRange(dlg.Tag)
            Cls.AgregarLineas(lst)
        End Using
        ' Reached only when the dialog returns OK with something in Tag; an earlier Return skips
        ' the refresh.
        RefrescarGrillas()
    End Sub

    ''' <summary>The repair order numbered in txtNroCompostura becomes lines of the voucher.</summary>
    Private Sub btnBuscarCompostura_Click(sender As Object, e As EventArgs) Handles btnBuscarCompostura.Click
        ErrorProvider1.SetError(txtNroCompostura, Nothing)
        ' An empty or non-numeric number does nothing and shows no error.
        If Not IsNumeric(txtNroCompostura.Text) Then Return
        Dim o As New orden
        ' Cargar returns False when no order has that number, and nothing is added then.
        If Not o.Cargar(CInt(txtNroCompostura.Text), ClsVariablesSesion.Instancia.getConn) Then
            ErrorProvider1.SetError(txtNroCompostura, "No existe la orden")
            Return
        End If
        Cls.AgregarLineas(New List(Of orden) From {o})
        ' The box is cleared only on success, so a wrong number stays there to be corrected.
        txtNroCompostura.Text = ""
        RefrescarGrillas()
    End Sub

#End Region

End Class
