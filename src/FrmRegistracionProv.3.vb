' Handles entry of invoice lines of three kinds (products, concepts and expenses) into the
' supplier invoice held by Cls, and shows them in the dgvLineas grid through bgsLineas. For each
' kind, a validator checks the inputs, then the add handler fills Cls.FacturaLinea from the
' controls. It then attaches a price either from the visible amount textbox through AgregarPrecio
' or from a FrmFacturaLineaPrecio dialog, rebuilds the grid source and clears the inputs. The
' shared flag modificar tells editing an existing line apart from adding a new one, and the Cargar
' methods copy a line back into the controls for editing.
Imports modEntities
Imports modFunciones
Imports modStock
Imports modPermisos
Imports modRecursos
Imports modWebServices
Imports modEstilos
Imports System.Drawing
Imports modEntidad
Imports Telerik.WinControls.UI

Partial Public Class FrmRegistracionProv
    Inherits Form

#Region "Lineas"
    ''' <summary>
    ''' Builds the list of distinct rows that own any selected cell, in the order the cells are
    ''' enumerated, so partial-row selections still count as selected rows.
    ''' </summary>
    Protected Function dgvLineas_SelectedRows() As List(Of DataGridViewRow)
        Dim lst As New List(Of DataGridViewRow)
        For Each dgc As DataGridViewCell In dgvLineas.SelectedCells
            If Not lst.Contains(dgc.OwningRow) Then
                lst.Add(dgc.OwningRow)
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Returns Nothing when the grid has no current cell, so callers that index the result depend
    ''' on a current cell existing.
    ''' </summary>
    Protected Function dgvLineas_CurrentRow() As DataGridViewRow
        If dgvLineas.CurrentCell IsNot Nothing Then
            Return dgvLineas.CurrentCell.OwningRow
        End If
        Return Nothing
    End Function
    Private Sub dgvLineas_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvLineas.CellMouseDoubleClick
        ' The last binding position is excluded, so a double click on the final row (where the
        ' totals row from AgragarFilaTotales sits after a full rebuild) does not open a price
        ' edit.
        If dgvLineas.CurrentCell IsNot Nothing AndAlso bgsLineas.Position < bgsLineas.Count - 1 Then
            With dgvLineas.CurrentCell
                ' Only amount columns whose Tag carries a moneda are editable here; the price for
                ' that currency is found on the current line, or a new one is built and linked to
                ' it but not yet added to its price list.
                If .OwningColumn.Name.ToLower.Contains("colimporte_") Then
                    If .OwningColumn.Tag IsNot Nothing AndAlso .OwningColumn.Tag.GetType Is GetType(moneda) Then
                        Dim moneda As moneda = .OwningColumn.Tag
                        Dim flp As factura_linea_precio = Cls.FacturaLinea.lst_Factura_Linea_Precio.Find(Function(iflp) iflp.moneda_id = moneda.id)
                        If flp Is Nothing Then
                            flp = New factura_linea_precio
                            flp.Factura_linea = Cls.FacturaLinea
                            flp.conciliado = Cls.Factura.conciliado
                            flp.moneda_id = moneda.id
                            flp.Moneda = moneda
                        End If
                        ' The price is handed to ModificarImporte through the sender's Tag rather
                        ' than as an argument.
                        sender.tag = flp
                        ModificarImporte(sender, Nothing)
                    End If
                Else

                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Adds a product line, or saves the line being edited when modificar is set; nothing happens
    ''' unless ProductoValido passes, but the grid still moves to its last row.
    ''' </summary>
    Private Sub btnAgregarLinea_Click(sender As Object, e As EventArgs) Handles btnAgregarLinea.Click

        If ProductoValido() Then
            ' Outside edit mode the current line is reset before its fields are filled; in edit
            ' mode the line loaded by CargarProducto is updated in place.
            If Not modificar Then
                Cls.FacturaLinea = Nothing
            End If
            ' Captured before the With block overwrites iva and suntuario, so the edit branch can
            ' adjust amounts from the old tax rates to the new ones.
            Dim ivaInicial As Decimal = Cls.FacturaLinea.iva
            Dim suntuarioInicial As Decimal = Cls.FacturaLinea.suntuario
            With Cls.FacturaLinea
                .descripcion = txtDescProd.Text
                .cod_bar = txtCodigoProducto.Text
                .cantidad = numCant.Value

                .producto_id = Cls.Producto.id
                .Producto = Cls.Producto
                ' A chosen catalogue product overrides the typed code with its own barcode, and
                ' the supplier-specific code is looked up only when a supplier is set.
                If .producto_id > 0 Then
                    .cod_bar = .Producto.cod_bar
                    If Cls.Proveedor.id > 0 Then
                        .vCodProvAdic = .Producto.get_vCodBarProv(Cls.Proveedor)
                    End If
                End If
                ' Checked luxury tax takes the last value of lst_suntuario; unchecked means 0.
                If chkSuntuario.Checked Then
                    .suntuario = ClsEnumerados.Instancia.lst_suntuario.Last
                Else
                    .suntuario = 0
                End If
                .iva = 0
                ' VAT is charged only on reconciled invoices whose selected type has the adicional
                ' TIPO equal to "A"; otherwise it stays 0.
                If Cls.Factura.conciliado Then
                    If cbxTipo.SelectedItem IsNot Nothing Then
                        If CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" Then
                            .iva = cbxIva.Text
                        End If
                    End If
                End If
                .Servicio = Nothing
                .servicio_id = cbxServicioMerc.SelectedValue
                .EstadoFila = "N"
                .Factura = Cls.Factura
            End With
            If txtImporteMercaderia.Visible Then
                AgregarPrecio(txtImporteMercaderia)
            End If

            If modificar Then
                Cls.AdecuarImportesSegunImpuestos(Cls.FacturaLinea, ivaInicial, suntuarioInicial)
                dgvLineas_CurrentRow().Cells(colCantidad.Name).ErrorText = Nothing
                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea)
                modificar = False
                dgvLineas.Enabled = True
                btnCancelarLinea_Click(Nothing, Nothing)
            Else
                'Sucede cuando no hay valor en el ultimo Iva
                If Not txtImporteMercaderia.Visible Then
                    ' The price dialog decides whether the line is kept: only on OK are the line
                    ' added to the invoice and the returned price attached to it; on cancel
                    ' nothing is added.
                    Dim frm As Form = ClsPermisos.loadForm(New FrmFacturaLineaPrecio(Cls.FacturaLinea, Nothing, Cls.Proveedor), True)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
                        Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(frm.Tag)
                        CType(frm.Tag, factura_linea_precio).Factura_linea = Cls.FacturaLinea

                        bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, frm.Tag)
                        btnCancelarLinea_Click(Nothing, Nothing)
                        ErrorProvider1.SetError(btnAgregarLinea, Nothing)
                    End If
                Else
                    ' AgregarPrecio has already added the line and its price, so the whole source
                    ' is rebuilt and the totals row appended again.
                    bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas, True)
                    Cls.AgragarFilaTotales(dgvLineas)
                    btnCancelarLinea_Click(Nothing, Nothing)
                    ErrorProvider1.SetError(btnAgregarLinea, Nothing)
                End If
            End If
        End If
        bgsLineas.MoveLast()
    End Sub
    ''' <summary>
    ''' Puts the single amount typed in txtImporte onto the current line, reusing its first price if
    ''' it has one, so edits change that price instead of adding another.
    ''' </summary>
    Private Sub AgregarPrecio(ByRef txtImporte As TextBox)
        If txtImporte.Visible Then
            ' In edit mode the line is already in the invoice, so it is added only when new.
            If Not modificar Then
                Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
            End If

            Dim flP As New factura_linea_precio
            If Cls.FacturaLinea.lst_Factura_Linea_Precio.Count > 0 Then
                flP = Cls.FacturaLinea.lst_Factura_Linea_Precio.First
            Else
                Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(flP)
                flP.Factura_linea = Cls.FacturaLinea
            End If

            flP.Factura_linea = Cls.FacturaLinea
            With flP
                ' Amounts typed in the textbox are always stored in currency id 1, whatever
                ' currency the price had before.
                .moneda_id = 1
                .conciliado = Cls.Factura.conciliado
                ' The typed amount is net, and the stored importe adds VAT and luxury tax: typing
                ' 100 with iva 21 and suntuario 0 gives 100 * 121 / 100 = 121. Non-numeric text
                ' stores 0.
                .importe = IIf(IsNumeric(txtImporte.Text), CDbl(txtImporte.Text) * CDbl(100 + .Factura_linea.iva + .Factura_linea.suntuario) / 100, 0)
            End With
            flP.Factura_linea = Cls.FacturaLinea
            ' Passes -1 when the grid sits on its last position, otherwise the current position.
            bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, flP, IIf(bgsLineas.Position = bgsLineas.Count - 1, -1, bgsLineas.Position))
        End If
    End Sub
    ''' <summary>
    ''' Checks in order description, department (required only when no catalogue product is chosen
    ''' and the department combo is visible), then a non-zero amount when the amount box is visible;
    ''' the first failure sets its error and returns False.
    ''' </summary>
    Private Function ProductoValido() As Boolean
        If txtDescProd.Text.Trim.Length = 0 Then
            ErrorProvider1.SetError(txtDescProd, "Indique la descripción")
            Return False
        Else
            ErrorProvider1.SetError(txtDescProd, Nothing)
            If cbxServicioMerc.Visible AndAlso Cls.Producto.id = 0 AndAlso (cbxServicioMerc.SelectedItem Is Nothing OrElse cbxServicioMerc.SelectedValue = 0) Then
                ErrorProvider1.SetError(cbxServicioMerc, "Indique el departamento")
                Return False
            Else
                If txtImporteMercaderia.Visible And (Not IsNumeric(txtImporteMercaderia.Text) OrElse CDbl(txtImporteMercaderia.Text) = 0) Then
                    ErrorProvider1.SetError(txtImporteMercaderia, "Indique el importe")
                    Return False
                Else
                    ErrorProvider1.SetError(cbxServicioMerc, Nothing)
                    Return True
                End If
            End If
        End If
    End Function
    Private Sub btnCancelarLinea_Click(sender As Object, e As EventArgs) Handles btnCancelarLinea.Click
        dgvLineas.Enabled = True
        LimpiarProducto()
    End Sub
    ''' <summary>
    ''' Returns the product inputs to their defaults, drops the current line, leaves edit mode and
    ''' puts the add button back to its add look.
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
        ErrorProvider1.SetError(txtDescProd, Nothing)
    End Sub
    ''' <summary>
    ''' Toggles the product: with none chosen it opens the product search, and with one chosen it
    ''' removes it.
    ''' </summary>
    Private Sub btnBuscarProducto_Click(sender As Object, e As EventArgs) Handles btnBuscarProducto.Click
        If Cls.Producto.id = 0 Then
            Dim frm As Form = New Form
            frm = ClsPermisos.loadForm(New DlgProducto(ClsVariablesSesion.Instancia, txtCodigoProducto.Text, "", Nothing, "", Nothing), False)
            frm.MdiParent = Nothing
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                With CType(frm.Tag, producto)
                    txtDescProd.Text = .descripcion
                    ' Setting the code text fires txtCodigoProducto_TextChanged, which clears
                    ' Cls.Producto, so the product must be assigned after the textboxes.
                    txtCodigoProducto.Text = .cod_bar_proveedor
                End With
                Cls.Producto = frm.Tag
                numCant.Select()
            End If
        Else
            Cls.Producto = Nothing
            txtCodigoProducto.Select()
        End If
        ' Refreshes the button and department combo for whichever state the toggle left.
        MostrarProducto()
    End Sub
    ''' <summary>
    ''' Any edit of the code unlinks the chosen product, so a typed code is never paired with a
    ''' stale catalogue product.
    ''' </summary>
    Private Sub txtCodigoProducto_TextChanged(sender As Object, e As EventArgs) Handles txtCodigoProducto.TextChanged
        Cls.Producto = Nothing
        MostrarProducto()
    End Sub
    ''' <summary>
    ''' With a product chosen, the department combo is set to its first entry and locked, since the
    ''' product stands in for it.
    ''' </summary>
    Private Sub MostrarProducto()
        If Cls.Producto.id > 0 Then
            btnBuscarProducto.Image = My.Resources.Resources.cross
            ToolTip1.SetToolTip(btnBuscarProducto, "Quitar producto")
            cbxServicioMerc.SelectedIndex = 0
            cbxServicioMerc.Enabled = False
        Else
            btnBuscarProducto.Image = My.Resources.Resources.buscar
            ToolTip1.SetToolTip(btnBuscarProducto, "Buscar producto")
            cbxServicioMerc.Enabled = True
        End If
    End Sub
    Private Sub txtCodigoProducto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigoProducto.KeyPress
        ' Enter searches by the typed code: exactly one match fills the fields directly, while
        ' none or several fall through to the search dialog.
        If e.KeyChar = Chr(Keys.Enter) Then
            Dim cp As New ClsProducto
            cp.FindProductosFiltros("", txtCodigoProducto.Text, "", Nothing)

            If cp.lst_Producto.Count = 1 Then
                With cp.lst_Producto.Item(0)
                    txtCodigoProducto.Text = .cod_bar
                    txtDescProd.Text = .descripcion
                End With
                ' Assigned after the text changes above for the same reason as in the search
                ' handler: changing the code text clears Cls.Producto.
                Cls.Producto = cp.lst_Producto.Item(0)
                MostrarProducto()
            Else
                btnBuscarProducto_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the current line into the product controls for editing; the product is set after the
    ''' code text so the text change does not clear it.
    ''' </summary>
    Private Sub CargarProducto()
        With Cls.FacturaLinea
            txtCodigoProducto.Text = .cod_bar
            Cls.Producto = .Producto
            txtDescProd.Text = .descripcion
            If cbxIva.Enabled Then
                ' VAT and luxury tax are loaded only into enabled controls, so disabled ones keep
                ' their current values.
                cbxIva.Text = ClsEnumerados.Instancia.lst_iva_credito(True).Find(Function(i) i = .iva)
            End If
            If chkSuntuario.Enabled Then
                chkSuntuario.Checked = .suntuario > 0
            End If
            If .servicio_id > 0 Then
                cbxServicioMerc.SelectedValue = .servicio_id
            End If
            If .cantidad > 0 Then
                numCant.Value = .cantidad
            End If
            If txtImporteMercaderia.Visible Then
                If .lst_Factura_Linea_Precio.Count > 0 Then
                    ' Shows the first price without VAT, rounded to 2 decimals, the reverse of the
                    ' gross-up AgregarPrecio applies on save.
                    txtImporteMercaderia.Text = Math.Round(.lst_Factura_Linea_Precio.First.vImporteSinIva, 2)
                End If
            End If
        End With
    End Sub
#End Region
#Region "Conceptos"
    ''' <summary>
    ''' Copies the chosen concept's text into the description box and focuses it so the user can
    ''' refine the wording.
    ''' </summary>
    Private Sub cbxServicio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxServicio.SelectedIndexChanged
        txtServicio.Text = cbxServicio.Text
        txtServicio.Select()
    End Sub
    ''' <summary>
    ''' Adds or saves a concept line; unlike products, the quantity is always 1 and the concept
    ''' combo item becomes the line's service.
    ''' </summary>
    Private Sub btnAgregarConcepto_Click(sender As Object, e As EventArgs) Handles btnAgregarConcepto.Click
        If ConceptoValido() Then
            If Not modificar Then
                Cls.FacturaLinea = Nothing
            End If
            With Cls.FacturaLinea
                .Servicio = cbxServicio.SelectedItem
                .servicio_id = .Servicio.id
                .descripcion = txtServicio.Text
                .cantidad = 1

                .iva = 0
                ' For concepts, VAT depends only on the invoice type. With no type selected, VAT
                ' stays 0.
                If cbxTipo.SelectedItem IsNot Nothing AndAlso CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" Then
                    .iva = cbxIvaConcepto.Text
                End If
                .EstadoFila = "N"
                .Factura = Cls.Factura
            End With

            If txtImporteConcepto.Visible Then
                AgregarPrecio(txtImporteConcepto)
            End If

            ' Edit mode only refreshes the edited row; unlike products, tax values are not
            ' readjusted here.
            If modificar Then
                dgvLineas_CurrentRow().Cells(colCantidad.Name).ErrorText = Nothing
                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea)
                modificar = False
                dgvLineas.Enabled = True
                btnCancelarConcepto_Click(Nothing, Nothing)
            Else
                'Sucede cuando no hay valor en el ultimo Iva
                If Not txtImporteConcepto.Visible Then
                    Dim frm As Form = ClsPermisos.loadForm(New FrmFacturaLineaPrecio(Cls.FacturaLinea, Nothing, Cls.Proveedor), True)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)
                        Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(frm.Tag)
                        CType(frm.Tag, factura_linea_precio).Factura_linea = Cls.FacturaLinea
                        bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, frm.Tag)
                        btnCancelarConcepto_Click(Nothing, Nothing)
                        ErrorProvider1.SetError(btnAgregarConcepto, Nothing)
                    End If
                End If
            End If
        End If
        bgsLineas.MoveLast()
    End Sub
    ''' <summary>
    ''' Requires a concept, then a non-zero amount when the amount box is visible.
    ''' </summary>
    Private Function ConceptoValido() As Boolean
        If cbxServicio.SelectedItem Is Nothing Then
            ErrorProvider1.SetError(cbxServicio, "Indique el concepto")
            Return False
        Else
            If txtImporteConcepto.Visible And (Not IsNumeric(txtImporteConcepto.Text) OrElse CDbl(txtImporteConcepto.Text) = 0) Then
                ErrorProvider1.SetError(txtImporteConcepto, "Indique el importe")
                Return False
            Else
                ErrorProvider1.SetError(cbxServicio, Nothing)
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Clears the amount and current line, leaves edit mode, and re-runs the concept selection
    ''' handler to refill the description from the combo.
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
    ''' Loads a concept line back into its controls; VAT only when its combo is enabled, and the
    ''' amount from the first price without VAT.
    ''' </summary>
    Private Sub CargarConcepto()
        With Cls.FacturaLinea
            cbxServicio.SelectedValue = .servicio_id
            If cbxIvaConcepto.Enabled Then
                cbxIvaConcepto.Text = .iva
            End If
            If txtImporteConcepto.Visible Then
                If .lst_Factura_Linea_Precio.Count > 0 Then
                    txtImporteConcepto.Text = Math.Round(.lst_Factura_Linea_Precio.First.vImporteSinIva, 2)
                End If
            End If
        End With
    End Sub
    Private Sub btnCancelarConcepto_Click(sender As Object, e As EventArgs) Handles btnCancelarConcepto.Click
        dgvLineas.Enabled = True
        LimpiarConcepto()
    End Sub
#End Region
#Region "Gastos"
    Private Sub cbxGasto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxGasto.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Adds or saves an expense line, which also records cost center, branch, due date and
    ''' quantity.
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
                ' Safe to cast because GastoValido has already required a selected cost center
                ' with a non-zero value.
                .Entidad = CType(cbxCentroCostos.SelectedItem, centro_costo).Entidad
                .vencimiento = dtpVencimientoGastos.Value
                .Sucursal = Nothing
                .sucursal_id = cbxSucursalGasto.SelectedValue
                .cantidad = nudCantGasto.Value
                .iva = 0
                ' Same VAT rule as products: only reconciled invoices of type "A" carry VAT.
                If Cls.Factura.conciliado Then
                    If CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" Then
                        .iva = cbxIvaGasto.Text
                    End If
                End If
                .EstadoFila = "N"
                .Factura = Cls.Factura
            End With

            If txtImporteGasto.Visible Then
                AgregarPrecio(txtImporteGasto)
            End If
            If modificar Then
                dgvLineas_CurrentRow().Cells(colCantidad.Name).ErrorText = Nothing
                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea)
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
                    End If
                End If
                ' Unlike products and concepts, the inputs are cleared here whether or not the
                ' price dialog was accepted.
                btnCancelarGasto_Click(Nothing, Nothing)
                ErrorProvider1.SetError(btnAgregarGasto, Nothing)
            End If
            LimpiarGasto()
        End If
    End Sub
    ''' <summary>
    ''' Checks in order the amount, expense type, cost center (non-zero) and branch; the first
    ''' failure sets its error and returns False.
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
    ''' Also clears the description text, which products and concepts keep, and resets the current
    ''' line and edit mode.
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
    ''' Loads an expense line back into its controls; ids of 0 leave the matching combos untouched,
    ''' and the due date is always overwritten.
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
    ''' Suggests an expense type from earlier lines: the first line in Cls.lstFacturaLinea whose
    ''' description ContienePalabras accepts for the typed text sets the combo; with no match the
    ''' combo is left as is.
    ''' </summary>
    Private Sub txtGasto_TextChanged(sender As Object, e As EventArgs) Handles txtGasto.TextChanged
        If txtGasto.Text.Length > 0 Then
            Dim lst As IEnumerable(Of factura_linea) = Cls.lstFacturaLinea.Where(Function(fl) ContienePalabras(fl.descripcion, txtGasto.Text))
            If lst.Count > 0 Then
                cbxGasto.SelectedValue = lst.First.gasto_tipo_id
            End If
        End If
    End Sub
#End Region
End Class
