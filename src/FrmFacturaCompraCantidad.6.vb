' Handles the service, product, expense and extra-tax tabs of a purchase invoice form. Each tab
' turns its input controls into a line or tax entry on Cls.Factura, then rebinds the grid and
' recalculates totals through ActualizarTotalesFactura. A shared flag, modificar, chooses between
' appending a new line and updating the line selected in dgvLineas, which stays disabled while
' that edit is open. The Limpiar and Cargar routines move one line between the controls and
' Cls.FacturaLinea, so a line must be loaded before an edit and cleared after it.
Imports System.ComponentModel
Imports modEntities
Imports modFunciones
Imports modTesoreria
Imports modStock
Imports modPermisos.ClsPermisos

Partial Public Class FrmFacturaCompraCantidad
    Inherits Form

#Region "Tab Servicio"

    ''' <summary>
    ''' Builds or updates a service line. When not editing, Cls.FacturaLinea is cleared first, and
    ''' the With block below then reads that property again, so it relies on getting a fresh line
    ''' rather than the one last edited.
    ''' </summary>
    Private Sub btnAgregarConcepto_Click(sender As Object, e As EventArgs) Handles btnAgregarConcepto.Click

        If ValidarConcepto() Then

            If Not (modificar) Then
                Cls.FacturaLinea = Nothing
            End If

            With Cls.FacturaLinea

                .Servicio = cbxServicio.SelectedItem
                .servicio_id = .Servicio.id
                .descripcion = txtServicio.Text
                ' A service line always counts as one unit; the price typed in is the whole
                ' amount.
                .cantidad = 1
                .iva = 0

                'si posee IVA
                If Cls.Factura.conciliado Then
                    ' IVA is only taken from the combo for A or B invoices under conciliado. In
                    ' every other case the line keeps the zero set just above and its vTipoIvaAdic
                    ' is not touched.
                    If CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" OrElse
                        CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "B" Then

                        .iva = CType(cbxIvaConcepto.SelectedItem, impuesto).valor

                        ' A tax with a blank vTipoIvaAdic falls back to "G".
                        If Not String.IsNullOrWhiteSpace(CType(cbxIvaConcepto.SelectedItem, impuesto).vTipoIvaAdic) Then
                            .vTipoIvaAdic = CType(cbxIvaConcepto.SelectedItem, impuesto).vTipoIvaAdic
                        Else
                            .vTipoIvaAdic = "G"
                        End If

                    End If

                End If

                .precio = getCostoCotizacionUsuario(txtCostoConcepto.Text)

                ' When the with-IVA box is shown but unchecked, the typed cost is grossed up by
                ' the rate. For example, 100 at 21 becomes 100 × 1.21 = 121, and bonificacion gets
                ' the same factor.
                If chkConIva.Visible And Not (chkConIva.Checked) Then
                    .precio = .precio * (1 + (.iva / 100))
                    .bonificacion = .bonificacion * (1 + (.iva / 100))
                End If

                .EstadoFila = "N"

                'moneda
                .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First().id
                .Moneda = ClsEnumerados.Instancia.lst_Moneda.First()

                .Factura = Cls.Factura

            End With

            If Not (modificar) Then
                Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
                ' -1 is passed together with the new line, and the grid's binding handler is then
                ' run by hand so its formatting is applied to the rebuilt source.
                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea, -1)
                dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                Me.ActualizarTotalesFactura()
                ' The cancel handler re-enables the grid, rebuilds the tabs if only one is
                ' showing, and resets the inputs.
                btnCancelarConcepto_Click(Nothing, Nothing)
                ErrorProvider1.SetError(btnAgregarConcepto, Nothing)

            Else

                ' In edit mode the line being changed is the grid's current row, so its quantity
                ' error is cleared there before the source is rebuilt at the same position.
                dgvLineas.CurrentRow.Cells(cantidad.Name).ErrorText = Nothing

                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, bgsLineas.Position)
                modificar = False
                dgvLineas.Enabled = True
                Me.ActualizarTotalesFactura()
                btnCancelarConcepto_Click(Nothing, Nothing)

            End If

            Me.LimpiarServicio()

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when a service is selected and a cost is typed. With no service selected
    ''' it returns False without showing any error. The cost is not checked to be numeric here.
    ''' </summary>
    Private Function ValidarConcepto() As Boolean
        ErrorProvider1.SetError(txtCostoConcepto, "")

        If cbxServicio.SelectedItem IsNot Nothing Then

            If txtCostoConcepto.Text.Trim = "" Then
                ErrorProvider1.SetError(txtCostoConcepto, "Ingrese valor.")
                Return False
            Else
                Return True
            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' Puts the service tab back in add mode: clears the cost and the current line, reruns the
    ''' service combo's selection handler with no sender, and restores the add tooltip and icon.
    ''' </summary>
    Private Sub LimpiarServicio()
        txtCostoConcepto.Text = ""
        Cls.FacturaLinea = Nothing
        modificar = False

        cbxServicio_SelectedIndexChanged(Nothing, Nothing)

        ToolTip1.SetToolTip(btnAgregarConcepto, "Agregar Concepto")
        btnAgregarConcepto.Image = My.Resources.add
    End Sub

    ''' <summary>
    ''' Loads the current line into the service controls for editing. The IVA combo is preselected
    ''' from the line, and the cost is shown with two decimals.
    ''' </summary>
    Private Sub CargarConcepto()
        With Cls.FacturaLinea
            cbxServicio.SelectedValue = .servicio_id
            PrecargarComboBoxIva(Cls.FacturaLinea, cbxIvaConcepto)
            txtCostoConcepto.Text = FormatNumber(getCostoParaModificar(Cls.FacturaLinea), 2)
        End With
    End Sub

    Private Sub btnCancelarConcepto_Click(sender As Object, e As EventArgs) Handles btnCancelarConcepto.Click
        Me.dgvLineas.Enabled = True

        ' A single visible tab page means editing was limited to this tab. The other tabs' Tags
        ' are rebuilt from their EstadoInicial, ArmarTabs restores the set, and the service tab is
        ' reselected.
        If Me.tabOpciones.TabPages.Count = 1 Then
            Me.tabGasto.Tag = Cls(Me.tabGasto.Tag.EstadoInicial, True)
            Me.tabProducto.Tag = Cls(Me.tabProducto.Tag.EstadoInicial, True)
            Me.tabCheque.Tag = Cls(Me.tabCheque.Tag.EstadoInicial, True)
            ArmarTabs(Me.tabProducto.Tag, Me.tabServicio.Tag, Me.tabGasto.Tag, Me.tabCheque.Tag, Me.tabRemito.Tag)
            Me.tabOpciones.SelectedTab = Me.tabServicio
        End If

        Me.LimpiarServicio()

    End Sub

    Private Sub btnBuscarCheque_Click(sender As Object, e As EventArgs) Handles btnBuscarCheque.Click

        ' Cheques already on the invoice, meaning lines whose cheque id is above zero, are passed
        ' to the dialog. This reads Cheque_Movimiento.Cheque on every line.
        Dim dlgForm As Form = loadMForm(New DlgCheque(Cls.Proveedor, (From x In Cls.Factura.lst_FacturaLinea
                                                                      Where x.Cheque_Movimiento.Cheque.id > 0
                                                                      Select x.Cheque_Movimiento.Cheque).ToList,
                                                      False, False, False, ClsVariablesSesion.Instancia, False))
        ' A form with an MDI parent cannot be shown modally, so the parent is removed before
        ' ShowDialog.
        dlgForm.MdiParent = Nothing

        If (dlgForm.ShowDialog() = Windows.Forms.DialogResult.OK) Then

            Dim lstChqs As New List(Of cheque)

            ' The dialog's Tag holds either one cheque or a collection of them, so both shapes are
            ' turned into a list.
            If TypeOf (dlgForm.Tag) Is cheque Then
                lstChqs.Add(dlgForm.Tag)
            Else
                lstChqs.AddRange(dlgForm.Tag)
            End If

            Cls.AgregarLineas(lstChqs)

            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
            dgvLineas_DataBindingComplete(dgvLineas, Nothing)
            ActualizarTotalesFactura()

        End If

    End Sub

#End Region

#Region "Tab Producto"

    Private Sub btnBuscarRemito_Click(sender As Object, e As EventArgs) Handles btnBuscarRemito.Click

        Dim dlgForm As Form = loadForm(New modStock.DlgRemito("no", "recibidos", True, Nothing, Nothing), True)

        If (dlgForm.ShowDialog = Windows.Forms.DialogResult.OK) Then

            ' The remito list is cleared and then added to, so the invoice is loaded from exactly
            ' the one remito picked. Totals are not recalculated here.
            Cls.lstRemito = Nothing
            Cls.lstRemito.Add(dlgForm.Tag)
            Cls.CargarRemitoEnFactura(False, False, False)
            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
            dgvLineas_DataBindingComplete(dgvLineas, Nothing)

        End If

    End Sub

#End Region

#Region "Tab Gasto"

    ''' <summary>
    ''' Copies the chosen expense type's text into the description, which the user may then edit.
    ''' </summary>
    Private Sub cbxGasto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxGasto.SelectedIndexChanged

        txtGasto.Text = cbxGasto.Text

    End Sub

    ''' <summary>
    ''' Works like the service handler but for expense lines, which also carry a quantity, due date,
    ''' branch and cost centre.
    ''' </summary>
    Private Sub btnAgregarGasto_Click(sender As Object, e As EventArgs) Handles btnAgregarGasto.Click

        If ValidarGasto() Then

            If Not (modificar) Then
                Cls.FacturaLinea = Nothing
            End If

            With Cls.FacturaLinea
                .Gasto_tipo = cbxGasto.SelectedItem
                .gasto_tipo_id = .Gasto_tipo.id
                .descripcion = txtGasto.Text
                .cantidad = nudCantGasto.Value
                .iva = 0

                'si posee IVA
                If Cls.Factura.conciliado Then
                    If CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" OrElse
                        CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "B" Then

                        .iva = CType(cbxIvaGasto.SelectedItem, impuesto).valor

                        If Not String.IsNullOrWhiteSpace(CType(cbxIvaGasto.SelectedItem, impuesto).vTipoIvaAdic) Then
                            .vTipoIvaAdic = CType(cbxIvaGasto.SelectedItem, impuesto).vTipoIvaAdic
                        Else
                            .vTipoIvaAdic = "G"
                        End If

                    End If
                End If

                'Si estoy en modo conciliado y tipo de la factura es "Extranjera"
                If Cls.Factura.conciliado Then
                    ' A foreign ("E") invoice under conciliado always ends with zero IVA and type
                    ' "NG".
                    If CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "E" Then
                        .iva = 0
                        .vTipoIvaAdic = "NG"
                    End If
                End If

                .precio = getCostoCotizacionUsuario(txtCostoGasto.Text)

                .vencimiento = dtpVencimientoGastos.Value

                ' Only the branch id is stored; the Sucursal object is cleared.
                .Sucursal = Nothing
                .sucursal_id = cbxSucursalGasto.SelectedValue

                If chkConIva.Visible And Not (chkConIva.Checked) Then
                    .precio = .precio * (1 + (.iva / 100))
                    .bonificacion = .bonificacion * (1 + (.iva / 100))
                End If

                .entidad_id = cbxCentroCosto.SelectedValue
                .EstadoFila = "N"
                .Factura = Cls.Factura

                .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First().id
                .Moneda = ClsEnumerados.Instancia.lst_Moneda.First()

            End With

            If Not (modificar) Then
                Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea, -1)
                dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                Me.ActualizarTotalesFactura()
                btnCancelarGasto_Click(Nothing, Nothing)
                ErrorProvider1.SetError(btnAgregarGasto, Nothing)
            Else

                ' The edited row is the grid's current row, which cannot change while the grid is
                ' disabled during the edit.
                dgvLineas.CurrentRow.Cells(cantidad.Name).ErrorText = Nothing

                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, bgsLineas.Position)
                modificar = False
                dgvLineas.Enabled = True
                Me.ActualizarTotalesFactura()
                btnCancelarGasto_Click(Nothing, Nothing)

            End If

            Me.LimpiarGasto()

        End If

    End Sub

    ''' <summary>
    ''' Checks every field before returning, so all the errors show at once. ErrorProvider1.Clear
    ''' removes the errors of all controls, including ones set on other tabs.
    ''' </summary>
    Private Function ValidarGasto() As Boolean

        ErrorProvider1.Clear()

        Dim retorno As Boolean = True

        If cbxCentroCosto.SelectedValue = 0 Then
            ErrorProvider1.SetError(cbxCentroCosto, "Indique el dato.")
            retorno = False
        End If

        If cbxGasto.SelectedValue = 0 Then
            ErrorProvider1.SetError(cbxGasto, "Indique el dato.")
            retorno = False
        End If

        ' OrElse means CDec runs only on numeric text. A cost of zero is rejected.
        If Not (IsNumeric(txtCostoGasto.Text)) OrElse CDec(txtCostoGasto.Text) = 0 Then
            ErrorProvider1.SetError(txtCostoGasto, "Ingrese el valor.")
            retorno = False
        End If

        ' The placeholder "(Tipo de Gasto)" counts as empty, whatever its case.
        If txtGasto.Text.Trim = "" OrElse txtGasto.Text.Trim.ToLower = "(Tipo de Gasto)".ToLower Then
            ErrorProvider1.SetError(txtGasto, "Ingrese el dato.")
            retorno = False
        End If

        Return retorno

    End Function

    ''' <summary>
    ''' Resets the expense tab to add mode. Rerunning the combo handler puts the selected type's
    ''' text back into the description.
    ''' </summary>
    Private Sub LimpiarGasto()
        txtCostoGasto.Text = ""

        Cls.FacturaLinea = Nothing
        cbxGasto_SelectedIndexChanged(Nothing, Nothing)
        modificar = False

        ToolTip1.SetToolTip(btnAgregarGasto, "Agregar Gasto")
        btnAgregarGasto.Image = My.Resources.add
    End Sub

    Private Sub CargarGasto()
        With Cls.FacturaLinea

            txtGasto.Text = .descripcion
            nudCantGasto.Value = .cantidad
            cbxGasto.SelectedValue = .gasto_tipo_id
            PrecargarComboBoxIva(Cls.FacturaLinea, cbxIvaGasto)
            dtpVencimientoGastos.Value = .vencimiento

            ' Cost centre and branch are only selected when the line has an id above zero;
            ' otherwise those combos keep their current selection.
            If .entidad_id > 0 Then
                cbxCentroCosto.SelectedValue = .entidad_id
            End If

            If .sucursal_id > 0 Then
                cbxSucursalGasto.SelectedValue = .sucursal_id
            End If

            txtCostoGasto.Text = FormatNumber(getCostoParaModificar(Cls.FacturaLinea), 2)

        End With
    End Sub

    Private Sub btnCancelarGasto_Click(sender As Object, e As EventArgs) Handles btnCancelarGasto.Click
        Me.dgvLineas.Enabled = True

        ' Same single-tab restore as the service cancel, except that here the service tab's Tag is
        ' rebuilt and the expense tab is reselected.
        If Me.tabOpciones.TabPages.Count = 1 Then
            Me.tabServicio.Tag = Cls(Me.tabServicio.Tag.EstadoInicial, True)
            Me.tabProducto.Tag = Cls(Me.tabProducto.Tag.EstadoInicial, True)
            Me.tabCheque.Tag = Cls(Me.tabCheque.Tag.EstadoInicial, True)
            ArmarTabs(Me.tabProducto.Tag, Me.tabServicio.Tag, Me.tabGasto.Tag, Me.tabCheque.Tag, Me.tabRemito.Tag)
            Me.tabOpciones.SelectedTab = Me.tabGasto
        End If

        Me.LimpiarGasto()

    End Sub

#End Region

#Region "Tab Extra"

    ''' <summary>
    ''' Toggles the extra-tax box between min and max height. Top moves by the same max − min, so
    ''' the bottom edge stays put. For example, with min 30 and max 200 the box grows by 170 and
    ''' moves up 170. The tax grid is only resized when the box expands.
    ''' </summary>
    Private Sub btnFacturaImpuesto_Click(sender As Object, e As EventArgs) Handles btnFacturaImpuesto.Click
        If Me.gbxFacturaExtra.Height < max Then
            Me.gbxFacturaExtra.Height = max
            Me.gbxFacturaExtra.Top -= (max - min)
            Me.btnFacturaImpuesto.Image = My.Resources.down
            Me.dgvFacturaImpuesto.Height = Me.gbxFacturaExtra.Height - Me.dgvFacturaImpuesto.Top - Me.dgvFacturaImpuesto.Margin.Bottom
        Else
            Me.gbxFacturaExtra.Height = min
            Me.gbxFacturaExtra.Top += (max - min)
            Me.btnFacturaImpuesto.Image = My.Resources.up
        End If
    End Sub

    ''' <summary>
    ''' Keeps Cls.FacturaImpuesto pointing at the selected tax row, or at Nothing when the list is
    ''' empty (Position is -1).
    ''' </summary>
    Private Sub dgvFacturaImpuesto_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFacturaImpuesto.SelectionChanged
        If Me.bgsFacturaImpuesto.Position > -1 Then
            Cls.FacturaImpuesto = Me.bgsFacturaImpuesto(Me.bgsFacturaImpuesto.Position)
        Else
            Cls.FacturaImpuesto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Modify and remove are only offered when a row is selected. Adding is blocked for a supplier
    ''' whose IVA condition contains MONOTRIBUTISTA, in any case.
    ''' </summary>
    Private Sub cmsFacturaImpuesto_Opening(sender As Object, e As CancelEventArgs) Handles cmsFacturaImpuesto.Opening
        If bgsFacturaImpuesto.Position > -1 Then
            btnModificarImpuesto.Enabled = True
            btnQuitarImpuesto.Enabled = True
        Else
            btnModificarImpuesto.Enabled = False
            btnQuitarImpuesto.Enabled = False
        End If

        If Cls.Proveedor.condicioniva.ToUpper.Contains("MONOTRIBUTISTA") Then
            btnAgregarImpuesto.Enabled = False
        Else
            btnAgregarImpuesto.Enabled = True
        End If
    End Sub

    Private Sub btnAgregarImpuesto_Click(sender As Object, e As EventArgs) Handles btnAgregarImpuesto.Click

        Cls.FacturaImpuesto = Nothing

        With ClsV
            .parNombreTxt = "Importe"
            .parNombreCbx = "Impuesto"
            .parMensaje = "Indique el impuesto o la bonificación"
            ' The dialog offers only non-IVA taxes of type CREDITO, sorted by orden as a number,
            ' so "10" comes after "2".
            .parLst = (From im In ClsEnumerados.Instancia.lst_impuesto
                       Where im.grupo <> "IVA" AndAlso im.tipo = "CREDITO"
                       Order By CInt(im.orden)).ToList
            .parCbxDisplayMember = "v_nombre"
            .parCbxValueMember = "id"
            .parQueMostrar = 3 'mostramos solo el combo.
            .parTipoDato = "D"
        End With

        Dim dlg As New FrmIngresar(ClsV)
        If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' A new tax entry is started after OK. Both the Impuesto object and its id are set,
            ' and the amount comes from the dialog's text box.
            Cls.FacturaImpuesto = Nothing
            Cls.FacturaImpuesto.Impuesto = ClsEnumerados.Instancia.lst_impuesto.Find(Function(x) x.id = ClsV.salCbxSelectedValue)
            Cls.FacturaImpuesto.impuesto_id = ClsV.salCbxSelectedValue
            Cls.FacturaImpuesto.importe = ClsV.salTxtText

            Cls.Factura.lst_FacturaImpuesto.Add(Cls.FacturaImpuesto)
            ' The grid is bound to a filtered copy that leaves out entries marked "D", so it has
            ' to be rebuilt and reset after every change to the list.
            Me.bgsFacturaImpuesto.DataSource = (From fi In Cls.Factura.lst_FacturaImpuesto
                                                Where fi.EstadoFila <> "D").ToList

            Me.bgsFacturaImpuesto.ResetBindings(False)
            ErrorProvider1.SetError(gbxFacturaExtra, Nothing)
            ActualizarTotalesFactura()
        End If
    End Sub

    Private Sub btnModificarExtra_Click(sender As Object, e As EventArgs) Handles btnModificarImpuesto.Click

        With ClsV
            .parNombreTxt = "Importe"
            .parNombreCbx = "Impuesto"
            .parMensaje = "Indique el impuesto o la bonificacion"
            .parLst = (From im In ClsEnumerados.Instancia.lst_impuesto
                       Where im.grupo <> "IVA" AndAlso im.tipo = "CREDITO"
                       Order By CInt(im.orden)).ToList

            .parCbxDisplayMember = "v_nombre"
            .parCbxValueMember = "id"
            .parQueMostrar = 3 'mostramos solo el combo.
            .parTipoDato = "D"
            ' The dialog opens with the selected entry's tax and amount already filled in.
            .parCbxDefaultValue = Cls.FacturaImpuesto.impuesto_id
            .parDatoDefectoTxt = Cls.FacturaImpuesto.importe
        End With

        Dim dlg As New FrmIngresar(ClsV)
        If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' On OK only the id and amount are updated, and the Impuesto object is set to Nothing.
            Cls.FacturaImpuesto.Impuesto = Nothing
            Cls.FacturaImpuesto.impuesto_id = ClsV.salCbxSelectedValue
            Cls.FacturaImpuesto.importe = ClsV.salTxtText

            Me.bgsFacturaImpuesto.DataSource = (From fi In Cls.Factura.lst_FacturaImpuesto
                                                Where fi.EstadoFila <> "D").ToList

            Me.bgsFacturaImpuesto.ResetBindings(False)
            ActualizarTotalesFactura()
        End If
    End Sub

    Private Sub btnQuitarExtra_Click(sender As Object, e As EventArgs) Handles btnQuitarImpuesto.Click

        ' Removal is soft: the entry stays in lst_FacturaImpuesto marked "D" and is only hidden
        ' from the grid. This relies on the selection handler having set Cls.FacturaImpuesto,
        ' which the menu ensures by disabling this item when nothing is selected.
        Cls.FacturaImpuesto.EstadoFila = "D"

        Me.bgsFacturaImpuesto.DataSource = (From fi In Cls.Factura.lst_FacturaImpuesto
                                            Where fi.EstadoFila <> "D").ToList

        Me.bgsFacturaImpuesto.ResetBindings(False)
        ActualizarTotalesFactura()
    End Sub

#End Region

End Class
