' Drives the line-entry side of a purchase invoice form. Grid row events lock or unlock the
' invoice type, and the type selection builds the voucher number and shows or hides the VAT
' controls. Validating handlers block focus changes on bad quantity, date, discount and cost
' values. The context menu loads the clicked line into the shared `Cls.FacturaLinea`, which the
' modify and load routines then copy into the editors while hiding the other tabs.
' `ControlarImportes` checks the lines and the invoice sign before saving.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports modComunicacion
Imports modEntities
Imports modFunciones
Imports modCuentas
Imports modStock

Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the tab strip in a fixed order (product, service, expense, cheque, delivery note)
    ''' from late-bound tab descriptors, keeping only those whose `Visible` and `EstadoInicial` are
    ''' both true.
    ''' </summary>
    Private Sub ArmarTabs(tProd As Object, tServ As Object, tGasto As Object, tCheque As Object, tRemito As Object)
        tabOpciones.TabPages.Clear()
        If tProd.Visible And tProd.EstadoInicial Then tabOpciones.TabPages.Add(tabProducto)
        If tServ.Visible And tServ.EstadoInicial Then tabOpciones.TabPages.Add(tabServicio)
        If tGasto.Visible And tGasto.EstadoInicial Then tabOpciones.TabPages.Add(tabGasto)
        If tCheque.Visible And tCheque.EstadoInicial Then tabOpciones.TabPages.Add(tabCheque)
        If tRemito.Visible And tRemito.EstadoInicial Then tabOpciones.TabPages.Add(tabRemito)
    End Sub

    ''' <summary>
    ''' Once the grid has any line, the invoice type is locked, unless
    ''' `CargarServiocCompraMercaderia` is set, which keeps it editable regardless of row count.
    ''' </summary>
    Private Sub dgvLineas_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvLineas.RowsAdded
        If CargarServiocCompraMercaderia Then
            cbxTipo.Enabled = 1
            Exit Sub
        End If
        If dgvLineas.RowCount <> 0 Then
            cbxTipo.Enabled = 0
        Else
            cbxTipo.Enabled = 1
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the RowsAdded logic so removing the last line unlocks the invoice type again.
    ''' </summary>
    Private Sub dgvLineas_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvLineas.RowsRemoved
        If CargarServiocCompraMercaderia Then
            cbxTipo.Enabled = 1
            Exit Sub
        End If
        If dgvLineas.RowCount <> 0 Then
            cbxTipo.Enabled = 0
        Else
            cbxTipo.Enabled = 1
        End If
    End Sub


    ''' <summary>
    ''' This pair of radio buttons keeps itself exclusive: each handler sets the other to the
    ''' opposite state and enables only its own input box.
    ''' </summary>
    Private Sub rbtnBonif_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnBonif.CheckedChanged
        cbxBonif.Enabled = rbtnBonif.Checked
        txtBonifProd.Enabled = rbtnBonif.Checked
        rbtnSubTotal.Checked = Not rbtnBonif.Checked
    End Sub

    Private Sub txtBonifProd_TextChanged(sender As Object, e As EventArgs) Handles txtBonifProd.TextChanged
        ' The `Enabled` check means only the active box drives a recalculation, so a value written
        ' into the disabled box does not trigger the reverse calculation.
        If txtBonifProd.Enabled Then CalcularSubtotalDeBonificacion()
    End Sub

    Private Sub rbtnSubTotal_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSubTotal.CheckedChanged
        txtSubTotal.Enabled = rbtnSubTotal.Checked
        rbtnBonif.Checked = Not rbtnSubTotal.Checked
    End Sub

    Private Sub txtSubTotal_TextChanged(sender As Object, e As EventArgs) Handles txtSubTotal.TextChanged
        If txtSubTotal.Enabled Then CalcularBonificacionDeSubtotal()
    End Sub

    Private Sub txtCostoProducto_TextChanged(sender As Object, e As EventArgs) Handles txtCostoProducto.TextChanged
        ' Cost and quantity changes recompute from the discount side. Quantity does this on Leave
        ' rather than on every value step.
        CalcularSubtotalDeBonificacion()
    End Sub
    Private Sub numCant_Leave(sender As Object, e As EventArgs) Handles numCant.Leave
        CalcularSubtotalDeBonificacion()
    End Sub
    Private Sub cbxTipo_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxTipo.SelectedValueChanged
        ' The voucher number is only rebuilt for invoices that are not reconciled. It is only
        ' generated for new records (`id = 0`); existing ones just redisplay their stored number.
        If Not Cls.Factura.conciliado Then
            With Cls.Factura
                .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                If .id = 0 Then
                    .tipo = cbxTipo.SelectedItem
                    ' Inside this branch `.conciliado` is false, so the prefix digit is always
                    ' "2". The point of sale is padded to three digits and the next entity number
                    ' to eight.
                    .nro_factura = IIf(.conciliado, "0", "2") & FuncUtiles.CerosAIzq(ClsVariablesSesion.Instancia.Sucursal.nro, 3, "0", True) _
                                        & "-" & FuncUtiles.CerosAIzq(.ReturnLastNroEntidad, 8, "0", True)
                End If
                ' The split expects a four-character prefix, a separator at index 4, and the
                ' number after it, e.g. "2005-00000123" gives "2005" and "00000123".
                txtComprobante1.Text = .nro_factura.Substring(0, 4)
                txtComprobante2.Text = .nro_factura.Substring(5)
            End With
        End If
        Dim tipoFact As String = ""
        ' The letter type comes from the "TIPO" extra of an `afip_tablas` item. Any other item
        ' leaves it empty and falls to the last branch.
        If cbxTipo.SelectedItem IsNot Nothing AndAlso cbxTipo.SelectedItem.GetType = GetType(afip_tablas) Then
            tipoFact = CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO")
        End If
        ' A and B show every VAT selector and the "with VAT" check.
        If tipoFact = "A" OrElse tipoFact = "B" Then
            cbxIvaProducto.Visible = 1
            cbxIvaConcepto.Visible = 1
            cbxIvaGasto.Visible = 1
            lblIvaProducto.Visible = 1
            lblIvaConcepto.Visible = 1
            lblIvaGasto.Visible = 1
            chkConIva.Visible = 1
        ElseIf tipoFact = "E" Then
            cbxIvaProducto.Visible = 0
            cbxIvaConcepto.Visible = 0
            cbxIvaGasto.Visible = 0
            lblIvaProducto.Visible = 0
            lblIvaConcepto.Visible = 0
            lblIvaGasto.Visible = 0
            chkConIva.Visible = 0
            cbxIvaProducto.SelectedValue = 0
        Else
            cbxIvaProducto.Visible = 0
            cbxIvaConcepto.Visible = 0
            cbxIvaGasto.Visible = 0
            lblIvaConcepto.Visible = 0
            lblIvaGasto.Visible = 0
            lblIvaProducto.Visible = 0
            ' Any other type hides VAT, but the "with VAT" check stays visible when the type text
            ' is "X".
            chkConIva.Visible = cbxTipo.Text = "X"
        End If
    End Sub

    Private Sub txtComprobante1_Enter(sender As Object, e As EventArgs) Handles txtComprobante1.Enter
        txtComprobante1.SelectAll()
    End Sub

    Private Sub txtComprobante2_Enter(sender As Object, e As EventArgs) Handles txtComprobante2.Enter
        txtComprobante2.SelectAll()
    End Sub

    Private Sub txtComprobante1_Leave(sender As Object, e As EventArgs) Handles txtComprobante1.Leave
        ' On leaving, the point of sale box is padded to 4 characters and the number box to 8,
        ' matching the lengths used when the number was built.
        txtComprobante1.Text = FuncUtiles.CerosAIzq(txtComprobante1.Text, 4, "0", True)
    End Sub

    Private Sub txtComprobante2_Leave(sender As Object, e As EventArgs) Handles txtComprobante2.Leave
        txtComprobante2.Text = FuncUtiles.CerosAIzq(txtComprobante2.Text, 8, "0", True)
    End Sub

    Private Sub txtComprobante_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtComprobante2.KeyPress, txtComprobante1.KeyPress
        e.KeyChar = FuncUtiles.contDecimal(sender, e.KeyChar, True, 2)
    End Sub

    Private Sub numCant_Validating(sender As Object, e As CancelEventArgs) Handles numCant.Validating
        ' Zero is rejected outright. Negative quantities pass, since they fall into the last
        ' branch.
        If numCant.Value = 0 Then
            ErrorProvider1.SetError(numCant, "La cantidad debe ser mayor que cero.")
            e.Cancel = True
        ElseIf numCant.Value > 0 AndAlso Cls.Producto.id > 0 AndAlso Cls.Producto.es_producto_stk Then
            If Decimal.Remainder(numCant.Value, 1) > 0 Then
                'No acepta decimales!
                ErrorProvider1.SetError(numCant, "El producto no admite decimales")
                e.Cancel = True
            Else
                ErrorProvider1.SetError(numCant, Nothing)
            End If
        Else
            ErrorProvider1.SetError(numCant, Nothing)
        End If
    End Sub

    Private Sub txtDescProd_Validating(sender As Object, e As CancelEventArgs) Handles txtDescProd.Validating
        If txtDescProd.Text.Length = 0 Then
            ErrorProvider1.SetError(txtDescProd, "Ingrese la descripción del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtDescProd, Nothing)
        End If
    End Sub

    Private Sub dtpFecha_Validating(sender As Object, e As CancelEventArgs) Handles dtpFecha.Validating
        ' Only the date parts are compared, so any time today is allowed.
        If dtpFecha.Value.Date > ClsMain.FechaHoy.Date Then
            ErrorProvider1.SetError(dtpFecha, "La fecha del comprobante no puede ser superior a hoy.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(dtpFecha, Nothing)
        End If
    End Sub
    Private Sub dtpVencimiento_Validating(sender As Object, e As CancelEventArgs) Handles dtpVencimiento.Validating
        If chkVencimiento.Checked Then
            ' Checked only when a due date is enabled. This comparison uses the full date and time
            ' values.
            If dtpVencimiento.Value < dtpFecha.Value Then
                ErrorProvider1.SetError(dtpVencimiento, "El vencimiento debe ser porsterior a la fecha de la factura.")
                e.Cancel = True
            Else
                ErrorProvider1.SetError(dtpVencimiento, Nothing)
            End If
        Else
            ErrorProvider1.SetError(dtpVencimiento, Nothing)
        End If
    End Sub
    Private Sub txtBonifProd_Validating(sender As Object, e As CancelEventArgs) Handles txtBonifProd.Validating
        ' The error is cleared first so each validation starts fresh. Non-numeric text raises no
        ' error here.
        ErrorProvider1.SetError(txtBonifProd, Nothing)
        If cbxBonif.Text = "%" Then
            'ES PORCENTAJE
            If IsNumeric(txtBonifProd.Text) AndAlso CDec(txtBonifProd.Text) >= 100 Then
                ErrorProvider1.SetError(txtBonifProd, "La bonificacion debe ser menor al 99,99%.")
                e.Cancel = True
            End If
        Else
            'ES IMPORTE
            If IsNumeric(txtBonifProd.Text) AndAlso IsNumeric(txtCostoProducto.Text) Then
                Dim bonif As Decimal = CType(txtBonifProd.Text, Decimal)
                ' In amount mode the limit is the whole line cost, unit cost times quantity.
                Dim costal As Decimal = CType(txtCostoProducto.Text, Decimal) * numCant.Value
                ' The product is positive only when both values share a sign, so a discount
                ' opposite in sign to the cost is never capped. For example, cost 10 and quantity
                ' 3 give 30: a discount of 40 is refused, -40 passes.
                Dim importesIguales As Boolean = bonif * costal > 0
                If bonif <> 0 AndAlso costal <> 0 Then
                    If importesIguales AndAlso Math.Abs(bonif) > Math.Abs(costal) Then
                        ErrorProvider1.SetError(txtBonifProd, "La bonificacion debe ser al costo de la línea.")
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One key filter serves four numeric boxes. Enter only acts in the cost box, where it adds the
    ''' product line; every other key is passed through `contDecimal`.
    ''' </summary>
    Private Sub txtCostoProducto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBonifProd.KeyPress, txtCostoProducto.KeyPress, txtSubTotal.KeyPress, txtUtilidadProducto.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            If sender.name = "txtCostoProducto" Then
                btnAgregarProducto_Click(Nothing, Nothing)
            End If
        Else
            e.KeyChar = FuncUtiles.contDecimal(sender, e.KeyChar, False, 4)
        End If
    End Sub

    Private Sub txtCostoProducto_Validating(sender As Object, e As CancelEventArgs) Handles txtCostoProducto.Validating
        ' Only emptiness is checked here; numeric format is left to the key filter.
        If txtCostoProducto.Text.Length = 0 Then
            ErrorProvider1.SetError(txtCostoProducto, "Ingrese el costo del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtCostoProducto, Nothing)
        End If
    End Sub

    Private Sub ActualizarTotalesFactura()
        lblTotalBruto.Text = String.Format(strFormatDec, Cls.Factura.v_TotalFacturaBruto)
        lblTotIva.Text = String.Format(strFormatDecIva, Cls.Factura.v_TotalIva)
        ' The shown tax figure nets credit taxes against debit taxes plus other taxes, e.g. 100 −
        ' 30 + 5 = 75.
        lblTotImpuestos.Text = String.Format(strFormatDecImpuesto, Cls.Factura.v_TotalImpuestosCredito - Cls.Factura.v_TotalImpuestosDebito + Cls.Factura.v_TotalImpuestosOtro)
        lblTotalFactura.Text = String.Format(strFormatDec, Cls.Factura.v_TotalFactura)
    End Sub

    Private Sub cmsLineas_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsLineas.Opening
        ' Opening the menu on a non-empty list sets `Cls.FacturaLinea` to the current row's line.
        ' The modify handler relies on this, so the menu is disabled when there are no lines.
        If bgsLineas.Count > 0 Then
            Cls.FacturaLinea = dgvLineas.CurrentRow.DataBoundItem("factura_linea")
            cmsLineas.Enabled = True
        Else
            cmsLineas.Enabled = False
        End If
    End Sub

    Private Sub btnModificarLinea_Click(sender As Object, e As EventArgs) Handles btnModificarLinea.Click
        ' The line kind is chosen by which foreign key is set: service first, then expense type,
        ' otherwise product. Each branch loads its editor and turns its add button into a confirm
        ' button.
        modificar = True
        'Es un producto o un servicio o gasto?
        If Cls.FacturaLinea.servicio_id > 0 Then
            CargarConcepto()
            ToolTip1.SetToolTip(btnAgregarConcepto, "Confirmar")
            btnAgregarConcepto.Image = My.Resources.predeterminado
            ' The other tabs are replaced with descriptors built from their initial state and
            ' `False`, so `ArmarTabs` leaves them out while the line is being edited.
            tabProducto.Tag = Cls.ListaTabOpciones(tabProducto.Tag.EstadoInicial, False)
            tabGasto.Tag = Cls.ListaTabOpciones(tabGasto.Tag.EstadoInicial, False)
            tabCheque.Tag = Cls.ListaTabOpciones(tabCheque.Tag.EstadoInicial, False)
            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)
        ElseIf Cls.FacturaLinea.gasto_tipo_id > 0 Then
            CargarGasto()
            ToolTip1.SetToolTip(btnAgregarGasto, "Confirmar")
            btnAgregarGasto.Image = My.Resources.predeterminado
            tabProducto.Tag = Cls.ListaTabOpciones(tabProducto.Tag.EstadoInicial, False)
            tabServicio.Tag = Cls.ListaTabOpciones(tabServicio.Tag.EstadoInicial, False)
            tabCheque.Tag = Cls.ListaTabOpciones(tabCheque.Tag.EstadoInicial, False)
            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)
        Else
            CargarProducto()
            ToolTip1.SetToolTip(btnAgregarProducto, "Confirmar")
            btnAgregarProducto.Image = My.Resources.predeterminado
            tabGasto.Tag = Cls.ListaTabOpciones(tabGasto.Tag.EstadoInicial, False)
            tabServicio.Tag = Cls.ListaTabOpciones(tabServicio.Tag.EstadoInicial, False)
            tabCheque.Tag = Cls.ListaTabOpciones(tabCheque.Tag.EstadoInicial, False)
            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)
        End If
        ' The grid is disabled so the current line cannot change until the edit is confirmed.
        dgvLineas.Enabled = 0
    End Sub

    Private Sub QuitarToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles btnQuitarProducto.Click
        ' The default button is No, so pressing Enter does not delete.
        If MessageBox.Show("¿Está seguro que desea eliminar la línea seleccionada?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            For Each row As DataGridViewRow In dgvLineas.SelectedRows
                Dim el_obj = row.DataBoundItem("factura_linea")
                If el_obj IsNot Nothing AndAlso el_obj.GetType = GetType(factura_linea) Then
                    Cls.FacturaLinea = CType(el_obj, factura_linea)
                    ' Saved lines are only marked with state "D" and stay in the invoice list so
                    ' the deletion can be applied later. Unsaved lines are simply dropped from the
                    ' list.
                    If Cls.FacturaLinea.id > 0 Then
                        Cls.FacturaLinea.EstadoFila = "D"c
                    Else
                        Cls.Factura.lst_FacturaLinea.Remove(Cls.FacturaLinea)
                    End If
                    txtCostoProducto.Text = ""
                    ' Removal uses the row's current index through the binding source, which also
                    ' raises the grid's RowsRemoved handling.
                    bgsLineas.RemoveAt(row.Index)
                End If
            Next
            ' The pending delivery-note notice and the totals are refreshed once, after all
            ' selected rows are handled.
            MensajeAvisoRemitoPendiente()
            ActualizarTotalesFactura()
        End If

    End Sub

    Private Sub CargarProducto()
        Dim dgw = Cls.FacturaLinea
        Cls.Producto = dgw.Producto
        ' The product id is set again from the line's own `producto_id` after taking the line's
        ' product object.
        Cls.Producto.id = dgw.producto_id
        txtCodigoProducto.Text = dgw.cod_bar
        txtDescProd.Text = dgw.descripcion
        txtCostoProducto.Text = FormatNumber(getCostoParaModificar(Cls.FacturaLinea), decPrecio)
        ' `NumericUpDown` throws if `Value` is below `Minimum`, so stored quantities under the
        ' minimum are raised to it.
        numCant.Value = Math.Max(dgw.cantidad, numCant.Minimum)
        txtUtilidadProducto.Text = dgw.vAdicUtilidad
        ' Percent discounts are shown rounded to `decBonif` places; amount discounts are shown
        ' without VAT.
        If dgw.vTipoBonif = "%" Then
            txtBonifProd.Text = Math.Round(dgw.v_BonificacionPorcentaje, decBonif)
            cbxBonif.SelectedValue = "Porcentaje"
        Else
            txtBonifProd.Text = dgw.v_BonificacionSinIva
            cbxBonif.SelectedValue = "Importe"
        End If
        PrecargarComboBoxIva(Cls.FacturaLinea, cbxIvaProducto)
    End Sub

    Private Sub PrecargarComboBoxIva(ByVal fl As factura_linea, ByRef cbxIva As ComboBox)
        Dim dgw = fl
        Dim iva As Object
        ' `vImporteIva` may hold either a rate or a description; a numeric value is matched by
        ' rate, anything else by description.
        If IsNumeric(dgw.vImporteIva) Then
            iva = Cls.ListaIvaCompra(True).Find(Function(x) x.v_ImporteSinIva = dgw.vImporteIva)
        Else
            iva = Cls.ListaIvaCompra(True).Find(Function(x) x.descripcion = dgw.vImporteIva)
        End If
        If iva IsNot Nothing Then
            ' A match with id 0 rebinds the list instead of selecting it. No match leaves the
            ' combo unchanged.
            If iva.id = 0 Then
                cbxIva.DataSource = Cls.ListaIvaCompra(True)
            Else
                cbxIva.SelectedItem = iva
            End If
        End If
    End Sub

    Private Function ControlarImportes() As Boolean

        'Controla el tema del +/- importe vs tipo factura
        If dgvLineas.RowCount = 0 Then
            ErrorProvider1.SetError(btnAgregarProducto, "Ingrese al menos una línea")
            ControlarImportes = False
        Else
            For Each fila As DataGridViewRow In dgvLineas.Rows
                ' The new-row placeholder, if any, is left out. Each other row must have no
                ' description error and a non-zero quantity.
                If Not fila.IsNewRow Then
                    If fila.Cells(descripcion.Name).ErrorText <> "" Then
                        ControlarImportes = False
                        Exit Function
                    ElseIf fila.Cells(cantidad.Name).Value = 0 Then
                        fila.Cells(cantidad.Name).ErrorText = "Indique la cantidad"
                        ControlarImportes = False
                        Exit Function
                    End If
                End If
            Next
            ' Credit notes must total zero or less, and every other type zero or more, so a zero
            ' total passes both checks.
            If Cls.Factura.tipo_factura = "NC COMPRA" Then
                If Cls.Factura.v_TotalFactura > 0 Then
                    ErrorProvider1.SetError(lblTotalFactura, "La Nota de Crédito debe tener importe negativo")
                    ControlarImportes = False
                    Exit Function
                End If
            ElseIf Cls.Factura.v_TotalFactura < 0 Then
                ErrorProvider1.SetError(lblTotalFactura, "La " & IIf(Cls.Factura.tipo_factura = "ND COMPRA", "Nota de Débito", "Factura") & " debe tener importe positivo")
                ControlarImportes = False
                Exit Function
            End If

            ControlarImportes = True
        End If
    End Function

    Private Sub cbxServicio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxServicio.SelectedIndexChanged
        ' Copies the chosen service's text into the free-text service box, where it can still be
        ' edited.
        txtServicio.Text = cbxServicio.Text
    End Sub
End Class
