' FrmFacturaCompraCantidad: accept/cancel/partial save, the discount/subtotal pair, the
' cost-update permission, the pending-remito notice, the imports from a PDF and the small
' key/validation handlers.
Imports System.IO
Imports modEntities
Imports modWebServices
Imports modPermisos
Imports modFunciones.FuncUtiles

Partial Public Class FrmFacturaCompraCantidad

    ''' <summary>A test voucher has no letter of its own ("X"); a conciliated one has the letter given to the supplier's voucher.</summary>
    Private Function GetLetraTipoFactura(conciliado As Boolean) As String
        If Not conciliado Then Return "X"
        Return Cls.Factura.tipo
    End Function

#Region "Bonificación / subtotal"

    Private Function ImporteBrutoLinea() As Decimal
        If Not IsNumeric(txtCostoProducto.Text) Then Return 0
        Return CDec(txtCostoProducto.Text) * numCant.Value
    End Function

    ''' <summary>Subtotal = cost x quantity less the discount (percentage or amount, as cbxBonif says).</summary>
    Private Sub CalcularSubtotalDeBonificacion()
        If rbtnSubTotal.Checked Then
            ' The subtotal is the typed value: the discount follows it instead.
            CalcularBonificacionDeSubtotal()
            Return
        End If
        Dim bruto = ImporteBrutoLinea()
        Dim bonif As Decimal = 0
        If IsNumeric(txtBonifProd.Text) Then
            If cbxBonif.SelectedValue = "Porcentaje" Then
                bonif = bruto * CDec(txtBonifProd.Text) / 100
            Else
                bonif = CDec(txtBonifProd.Text)
            End If
        End If
        txtSubTotal.Text = If(IsNumeric(txtCostoProducto.Text), FormatNumber(bruto - bonif, decPrecio), "")
    End Sub

    ''' <summary>Discount = cost x quantity less the typed subtotal, shown as a percentage or an amount.</summary>
    Private Sub CalcularBonificacionDeSubtotal()
        Dim bruto = ImporteBrutoLinea()
        If Not IsNumeric(txtSubTotal.Text) OrElse bruto = 0 Then
            txtBonifProd.Text = ""
            Return
        End If
        Dim bonif = bruto - CDec(txtSubTotal.Text)
        If cbxBonif.SelectedValue = "Porcentaje" Then
            txtBonifProd.Text = FormatNumber(bonif * 100 / bruto, decBonif)
        Else
            txtBonifProd.Text = FormatNumber(bonif, decBonif)
        End If
    End Sub

#End Region

#Region "Costos"

    ''' <summary>The cost-update box is usable only by an authorised user; otherwise the lock picture offers an authorisation.</summary>
    Private Sub HabilitarActualizarCostos(autorizado As Boolean)
        chkActualizarCosto.Enabled = chkActualizarCosto.Visible AndAlso autorizado
        If Not chkActualizarCosto.Enabled Then chkActualizarCosto.Checked = False
        pbxAutorizarActualizarCostos.Visible = chkActualizarCosto.Visible AndAlso Not autorizado
    End Sub

    Private Sub pbxAutorizarActualizarCostos_Click(sender As Object, e As EventArgs) Handles pbxAutorizarActualizarCostos.Click
        Using frm As New FrmAutorizar(ClsVariablesSesion.Instancia, "ACTUALIZAR COSTOS DESDE FACTURA COMPRA", "")
            HabilitarActualizarCostos(frm.ShowDialog(Me) = DialogResult.OK)
        End Using
    End Sub

    ''' <summary>
    ''' Lines already in the invoice (from remitos, orders or a partial save) get the net cost that a
    ''' cost update writes, taken from their VAT-inclusive price, when they do not carry one.
    ''' </summary>
    Private Sub actualizarCostosAnteriores()
        For Each fl As factura_linea In Cls.Factura.lst_FacturaLinea
            If fl.producto_id > 0 AndAlso fl.EstadoFila <> "D" AndAlso fl.vCostoBrutoAct = 0 AndAlso fl.cantidad <> 0 Then
                fl.vCostoBrutoAct = Math.Round(fl.precio / (1 + fl.iva / 100), decPrecio)
                fl.vCostoBrutoSinBonifAct = fl.vCostoBrutoAct
            End If
        Next
    End Sub

    Private Sub chkActualizarCosto_CheckedChanged(sender As Object, e As EventArgs) Handles chkActualizarCosto.CheckedChanged
        If chkActualizarCosto.Checked Then actualizarCostosAnteriores()
    End Sub

    Private Sub chkConIva_CheckedChanged(sender As Object, e As EventArgs) Handles chkConIva.CheckedChanged
        AdecuarTextoCostos()
    End Sub

#End Region

    ''' <summary>Shows the notice that the saved voucher stays pending for its remito while any goods line has none.</summary>
    Private Sub MensajeAvisoRemitoPendiente()
        If Cls.Factura.tipo_factura <> "COMPRA" AndAlso Cls.Factura.tipo_factura <> "NC COMPRA" Then
            lblInfo.Visible = False
            Return
        End If
        lblInfo.Visible = Cls.Factura.lst_FacturaLinea.Exists(Function(fl) fl.EstadoFila <> "D" AndAlso fl.producto_id > 0 AndAlso fl.lst_Remito_Linea.Count = 0)
    End Sub

    ''' <summary>The due-date instalments, when there are any, must add up to the invoice total.</summary>
    Private Function ValidarDetallePagos() As Boolean
        ErrorProvider1.SetError(lklDetallarPago, Nothing)
        Dim cuotas = Cls.Factura.lst_PagoDetalle.FindAll(Function(p) p.EstadoFila <> "D")
        If cuotas.Count = 0 Then Return True
        If Math.Round(cuotas.Sum(Function(p) p.importe), 2) <> Math.Round(Cls.Factura.v_TotalFactura, 2) Then
            ErrorProvider1.SetError(lklDetallarPago, "Los vencimientos no suman el total del comprobante")
            Return False
        End If
        Return True
    End Function

    ''' <summary>Due dates: the whole total in one instalment at the chosen due date, editable as a list.</summary>
    Private Sub lklDetallarPago_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklDetallarPago.LinkClicked
        Dim cuotas = Cls.Factura.lst_PagoDetalle.FindAll(Function(p) p.EstadoFila <> "D")
        Dim texto = String.Join(vbNewLine, cuotas.Select(Function(p) p.vencimiento.ToShortDateString & ";" & p.importe.ToString))
        If texto = "" Then texto = If(chkVencimiento.Checked, dtpVencimiento.Value, dtpFecha.Value).ToShortDateString & ";" & Cls.Factura.v_TotalFactura.ToString
        Dim resp = InputBox("Vencimientos (fecha;importe), separados por '|':", "Vencimientos", texto.Replace(vbNewLine, "|"))
        If resp = "" Then Return
        For Each p In cuotas
            If p.id > 0 Then p.EstadoFila = "D"c Else Cls.Factura.lst_PagoDetalle.Remove(p)
        Next
        Dim nro = 0
        For Each parte In resp.Split("|"c)
            Dim d = parte.Split(";"c)
            If d.Length = 2 AndAlso IsDate(d(0)) AndAlso IsNumeric(d(1)) Then
                nro += 1
                Cls.Factura.lst_PagoDetalle.Add(New pago_detalle With {.vencimiento = CDate(d(0)), .importe = CDec(d(1)), .cuota = nro, .EstadoFila = "N"c})
            End If
        Next
        ValidarDetallePagos()
    End Sub

#Region "Guardar / cancelar"

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.ButtonClick
        Guardar(False)
    End Sub

    Private Sub btnGuardarParcial_Click(sender As Object, e As EventArgs) Handles btnGuardarParcial.Click
        Guardar(True)
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        If Cls.Factura.lst_FacturaLinea.Exists(Function(fl) fl.EstadoFila = "N") AndAlso
           MessageBox.Show("Se perderán las líneas cargadas. ¿Desea salir?", "Cancelar", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            Return
        End If
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Takes the header from the controls and saves the voucher in one transaction. A partial save
    ''' keeps it open for later (no accounting entries); a final one also checks the amounts.
    ''' </summary>
    Private Sub Guardar(parcial As Boolean)
        ErrorProvider1.Clear()
        ' Only the header's dates are checked here: the product entry fields are validated when a
        ' line is added, and stay empty once the lines are loaded.
        Dim ce As New System.ComponentModel.CancelEventArgs
        dtpFecha_Validating(dtpFecha, ce)
        dtpVencimiento_Validating(dtpVencimiento, ce)
        If ce.Cancel Then Exit Sub
        If txtComprobante1.Text.Trim = "" OrElse txtComprobante2.Text.Trim = "" Then
            ErrorProvider1.SetError(txtComprobante2, "Ingrese el número de comprobante")
            Exit Sub
        End If
        If Not parcial AndAlso Not ControlarImportes() Then Exit Sub
        If Not ValidarDetallePagos() Then Exit Sub

        With Cls.Factura
            .nro_factura = txtComprobante1.Text.Trim & "-" & txtComprobante2.Text.Trim
            .fecha = dtpFecha.Value.Date
            .vCheckVencimientoAdic = chkVencimiento.Checked
            .vencimiento = If(chkVencimiento.Checked, dtpVencimiento.Value.Date, CDate("1900-01-01 00:00:00"))
            .observacion = txtObservaciones.Text
            .vFacturaParcialAdic = If(parcial, 1, 0)
            .vFacturaConIVAAdic = chkConIva.Checked
            .vMonedaCargaIdAdic = MonedaCarga.id
            If IsNumeric(txtCotizacion.Text) Then .vCotizacionAdic = CDec(txtCotizacion.Text)
        End With

        Dim lstFlAct As List(Of factura_linea) = Nothing
        If chkActualizarCosto.Visible AndAlso chkActualizarCosto.Checked Then
            ' The products to update, and what to update in them, are chosen in DlgProductosDetalle.
            Using dlg As New DlgProductosDetalle(Cls, MonedaCarga)
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            End Using
            lstFlAct = Cls.Factura.lst_FacturaLinea.FindAll(Function(fl) fl.producto_id > 0 AndAlso fl.EstadoFila <> "D" AndAlso fl.vSeleccionadoAct)
        End If

        Cls.IniciarTrn()
        Try
            If Cls.Factura.tipo_factura = "NC COMPRA" OrElse Cls.Factura.tipo_factura = "ND COMPRA" Then
                Cls.PersistirNotaCredDebCantidad()
            Else
                Cls.PersistirFacturaCompra(lstFlAct IsNot Nothing, cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id, lstFlAct, parcial, If(MonedaCarga.id = 0, 1, MonedaCarga.id))
            End If
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("No se pudo guardar el comprobante: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        MessageBox.Show(If(parcial, "Comprobante guardado como parcial.", "Comprobante guardado."), "Guardar", MessageBoxButtons.OK, MessageBoxIcon.Information)
        DialogResult = DialogResult.OK
        Close()
    End Sub

#End Region

#Region "Importar"

    Private Sub ImportarFacturaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportarFacturaToolStripMenuItem.Click
        Using dlg As New OpenFileDialog With {.Filter = "PDF (*.pdf)|*.pdf", .Title = "Importar factura"}
            If dlg.ShowDialog() <> DialogResult.OK Then Return
            Dim r = ClsLectorFacturaMichelin.Leer(dlg.FileName)
            If Not r.vEsValido Then
                MessageBox.Show("No se pudo leer la factura:" & vbNewLine & String.Join(vbNewLine, r.errores), "Importar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            CargarFacturaImportada(ClsLectorFacturaMichelin.ToFcCompraJson(r))
        End Using
    End Sub

    Private Sub btnImportarFacturaIA_Click(sender As Object, e As EventArgs) Handles btnImportarFacturaIA.Click
        Using dlg As New OpenFileDialog With {.Filter = "PDF o imagen|*.pdf;*.jpg;*.jpeg;*.png", .Multiselect = True, .Title = "Importar factura"}
            If dlg.ShowDialog() <> DialogResult.OK Then Return
            Dim lstBase64 = dlg.FileNames.Select(Function(f) Convert.ToBase64String(File.ReadAllBytes(f))).ToList
            Dim imp As New ClsImportarFacturaCompra With {.Proveedor = Cls.Proveedor}
            Dim strError As String = ""
            Dim json = imp.GetDataFacturaCompraAsync(lstBase64, Cls.Proveedor, Cls.Factura.conciliado, strError)
            If Not String.IsNullOrWhiteSpace(strError) OrElse json Is Nothing Then
                MessageBox.Show("No se pudo importar la factura: " & strError, "Importar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            If imp.strAdvertencia <> "" Then MessageBox.Show(imp.strAdvertencia, "Importar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            CargarFacturaImportada(json)
        End Using
    End Sub

    ''' <summary>Number, dates and lines of an imported invoice go into the invoice being loaded.</summary>
    Private Sub CargarFacturaImportada(json As fc_compra_json)
        Dim fac = Cls.CargarFacturaFromImportFcCompraJson(json)
        If fac.nro_factura.Contains("-") Then
            txtComprobante1.Text = fac.nro_factura.Split("-"c)(0)
            txtComprobante2.Text = fac.nro_factura.Split("-"c)(1)
        End If
        If fac.fecha >= dtpFecha.MinDate AndAlso fac.fecha <= dtpFecha.MaxDate Then dtpFecha.Value = fac.fecha
        If fac.vencimiento > CDate("1900-01-01") AndAlso fac.vencimiento >= dtpVencimiento.MinDate Then
            chkVencimiento.Checked = True
            dtpVencimiento.Value = fac.vencimiento
        End If
        For Each fl In fac.lst_FacturaLinea
            ' An A (or M) invoice writes its prices without VAT; the line keeps them VAT-inclusive.
            If fac.tipo = "A" OrElse fac.tipo = "M" Then
                fl.precio = fl.precio * (1 + fl.iva / 100)
                fl.bonificacion = fl.bonificacion * (1 + fl.iva / 100)
            End If
            fl.EstadoFila = "N"c
            fl.Factura = Cls.Factura
            Cls.Factura.lst_FacturaLinea.Add(fl)
        Next
        bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
        dgvLineas_DataBindingComplete(dgvLineas, Nothing)
        ActualizarTotalesFactura()
        MensajeAvisoRemitoPendiente()
    End Sub

#End Region

#Region "Eventos de la pantalla"

    Private Sub btnModificarPrecio_Click(sender As Object, e As EventArgs) Handles btnModificarPrecio.Click
        btnModificarLinea_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The expense types offered are those related to the chosen cost centre (or to none), after the
    ''' "(Tipo de Gasto)" placeholder that ValidarGasto rejects; the "(Centro de Costos)" placeholder
    ''' offers none.
    ''' </summary>
    Private Sub cbxCentroCosto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxCentroCosto.SelectedIndexChanged
        Dim cc = TryCast(cbxCentroCosto.SelectedItem, centro_costo)
        Dim lista As New List(Of gasto_tipo) From {New gasto_tipo With {.id = 0, .descripcion = "(Tipo de Gasto)"}}
        If cc IsNot Nothing AndAlso cc.entidad_id > 0 Then
            lista.AddRange(ClsEnumerados.Instancia.lst_Gasto_tipo.Where(Function(g) Not g.baja AndAlso (g.centro_costo_id = cc.id OrElse g.centro_costo_id = 0)))
        End If
        With cbxGasto
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            .DataSource = lista
        End With
    End Sub

    Private Sub cmsAccionesFactura_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsAccionesFactura.Opening
        ' Importing only makes sense on a voucher being loaded, not on a saved one.
        ImportarFacturaToolStripMenuItem.Enabled = Cls.Factura.id = 0
        btnImportarFacturaIA.Enabled = Cls.Factura.id = 0
    End Sub

    Private Sub dgvLineas_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvLineas.DataBindingComplete
        dgvLineas.ClearSelection()
        btnAceptar.Enabled = dgvLineas.RowCount > 0
    End Sub

    Private Sub dgvFacturaImpuesto_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturaImpuesto.DataBindingComplete
        dgvFacturaImpuesto.ClearSelection()
    End Sub

    Private Sub tabOpciones_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabOpciones.SelectedIndexChanged
        If tabOpciones.SelectedTab Is tabProducto Then
            txtDescProd.Select()
        ElseIf tabOpciones.SelectedTab Is tabServicio Then
            cbxServicio.Select()
        ElseIf tabOpciones.SelectedTab Is tabGasto Then
            cbxGasto.Select()
        End If
    End Sub

    Private Sub numCant_Enter(sender As Object, e As EventArgs) Handles numCant.Enter
        numCant.Select(0, numCant.Text.Length)
    End Sub

    ''' <summary>Enter moves on to the next field; on the last field of a tab it adds the line.</summary>
    Private Sub Enter_Siguiente(sender As Object, e As KeyPressEventArgs) Handles numCant.KeyPress, cbxIvaProducto.KeyPress, txtDescProd.KeyPress, txtObservaciones.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            SelectNextControl(CType(sender, Control), True, True, True, True)
        End If
    End Sub

    Private Sub txtCostoConcepto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCostoConcepto.KeyPress, txtCostoGasto.KeyPress
        e.KeyChar = contDecimal(sender, e.KeyChar, True, decPrecio)
    End Sub

    Private Sub txtCostoConcepto_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCostoConcepto.KeyDown
        If e.KeyCode = Keys.Enter Then btnAgregarConcepto_Click(Nothing, Nothing)
    End Sub

    Private Sub txtCostoGasto_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCostoGasto.KeyDown
        If e.KeyCode = Keys.Enter Then btnAgregarGasto_Click(Nothing, Nothing)
    End Sub

    Private Sub txtCodigoProducto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtCodigoProducto.Validating
        ' A code typed without a product found for it is an error.
        ErrorProvider1.SetError(txtCodigoProducto, Nothing)
        If txtCodigoProducto.Text.Trim <> "" AndAlso Cls.Producto.id = 0 Then
            ErrorProvider1.SetError(txtCodigoProducto, "Producto inexistente")
        End If
    End Sub

    Private Sub txtNroRemito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNroRemito1.KeyPress, txtNroRemito2.KeyPress
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    ''' <summary>Point of sale to 4 digits and number to 8, padded with zeros.</summary>
    Private Sub txtNroRemito1_Leave(sender As Object, e As EventArgs) Handles txtNroRemito1.Leave
        If txtNroRemito1.Text <> "" Then txtNroRemito1.Text = txtNroRemito1.Text.PadLeft(4, "0"c)
    End Sub

    Private Sub txtNroRemito2_Leave(sender As Object, e As EventArgs) Handles txtNroRemito2.Leave
        If txtNroRemito2.Text <> "" Then txtNroRemito2.Text = txtNroRemito2.Text.PadLeft(8, "0"c)
    End Sub

#End Region

End Class
