' Builds up the lines of a purchase invoice from products, services (concepts), expenses, cheques
' and remitos, and keeps the running totals on screen. Lines live in Cls.Factura.lst_FacturaLinea
' and reach the grid through bgsLineas; Cls.FacturaLinea holds the single line being loaded,
' edited or added. To edit, opening the context menu picks the current row's line,
' btnModificarLinea loads it into its tab, sets modificar and locks the grid, and the matching add
' button then writes the fields back instead of appending. The cancel handlers and Limpiar methods
' end edit mode and restore the add buttons. ActualizarTotalesFactura is called after most changes
' to the line list.
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.UI
Imports System.ComponentModel
Imports modCompras.ClsFacturaCompraCantidad
Imports modComunicacion.ClsComunicacion
Imports modEntities
Imports modEntities.ClsEntidades_Extension
Imports modEntities.ClsEnumerados
Imports modEntities.ClsVariablesSesion
Imports modPermisos.ClsPermisos

Imports modStock.ClsStock
Imports modTarjeta
Imports modTesoreria.ClsLiquidacionPago
Imports modTesoreria.ClsTesoreria
Imports modVentas.ClsRemAut

Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form


#Region "declaraciones"

#End Region

#Region "metodos"
    Private Sub ActualizarTotalesFactura()

        lblTotalBruto.Text = String.Format(strFormatDec, Cls.Factura.v_TotalFacturaBruto)

        lblTotIva.Text = String.Format(strFormatDecIva, Cls.Factura.v_TotalIva)

        ' The taxes label shows credit taxes minus debit taxes plus other taxes, e.g. 100 credit,
        ' 30 debit and 5 other display as 75.
        lblTotImpuestos.Text = String.Format(strFormatDecImpuesto, Cls.Factura.v_TotalImpuestosCredito - Cls.Factura.v_TotalImpuestosDebito + Cls.Factura.v_TotalImpuestosOtro)

        lblTotalFactura.Text = String.Format(strFormatDec, Cls.Factura.v_TotalFactura)

    End Sub

    ''' <summary>
    ''' Opening the menu is what sets Cls.FacturaLinea from the grid's current row, which
    ''' btnModificarLinea_Click then edits. With no rows in bgsLineas the menu is disabled instead.
    ''' </summary>
    Private Sub cmsLineas_Opening(sender As Object, e As CancelEventArgs) Handles cmsLineas.Opening
        If bgsLineas.Count > 0 Then
            Cls.FacturaLinea = dgvLineas.CurrentRow.DataBoundItem("factura_linea")
            cmsLineas.Enabled = True
        Else
            cmsLineas.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The line kind is chosen from its ids in order: servicio_id &gt; 0 means a concept, else
    ''' gasto_tipo_id &gt; 0 means an expense, otherwise the product tab is used. A line with
    ''' servicio_id 3 and gasto_tipo_id 2 is loaded as a concept because that test comes first.
    ''' </summary>
    Private Sub btnModificarLinea_Click(sender As Object, e As EventArgs) Handles btnModificarLinea.Click

        ' While modificar is True the add buttons write into the loaded Cls.FacturaLinea and
        ' refresh the grid instead of appending a new line.
        modificar = True

        If Cls.FacturaLinea.servicio_id > 0 Then

            CargarConcepto()

            ToolTip1.SetToolTip(btnAgregarConcepto, "Confirmar")
            btnAgregarConcepto.Image = My.Resources.predeterminado

            ' The other tab tags get False from Cls.EstadoInicial and ArmarTabs rebuilds the tab
            ' set; tabRemito's tag is passed through unchanged in every branch.
            tabProducto.Tag = Cls.EstadoInicial(tabProducto.Tag, False)
            tabGasto.Tag = Cls.EstadoInicial(tabGasto.Tag, False)

            tabCheque.Tag = Cls.EstadoInicial(tabCheque.Tag, False)

            Cls.ArmarTabs(tabProducto.Tag,
                      tabServicio.Tag,
                      tabGasto.Tag,
                      tabCheque.Tag,
                      tabRemito.Tag)

        ElseIf Cls.FacturaLinea.gasto_tipo_id > 0 Then

            CargarGasto()

            ToolTip1.SetToolTip(btnAgregarGasto, "Confirmar")
            btnAgregarGasto.Image = My.Resources.predeterminado

            tabProducto.Tag = Cls.EstadoInicial(tabProducto.Tag, False)
            tabServicio.Tag = Cls.EstadoInicial(tabServicio.Tag, False)
            tabCheque.Tag = Cls.EstadoInicial(tabCheque.Tag, False)

            Cls.ArmarTabs(tabProducto.Tag,
                      tabServicio.Tag,
                      tabGasto.Tag,
                      tabCheque.Tag,
                      tabRemito.Tag)

        Else

            CargarProducto()

            ToolTip1.SetToolTip(btnAgregarProducto, "Confirmar")
            btnAgregarProducto.Image = My.Resources.predeterminado

            tabGasto.Tag = Cls.EstadoInicial(tabGasto.Tag, False)
            tabServicio.Tag = Cls.EstadoInicial(tabServicio.Tag, False)
            tabCheque.Tag = Cls.EstadoInicial(tabCheque.Tag, False)

            Cls.ArmarTabs(tabProducto.Tag,
                      tabServicio.Tag,
                      tabGasto.Tag,
                      tabCheque.Tag,
                      tabRemito.Tag)

        End If

        ' The grid stays disabled until the edit is confirmed or cancelled, so the current row,
        ' which the add handlers write back to, cannot change.
        dgvLineas.Enabled = False


    End Sub

    ''' <summary>
    ''' Removes every selected row after confirmation; the default button is No.
    ''' </summary>
    Private Sub QuitarToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles btnQuitarProducto.Click

        If MessageBox.Show("¿Está seguro que desea eliminar la línea seleccionada?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

            For Each dgvLinea As DataGridViewRow In dgvLineas.SelectedRows

                Dim l As Object = dgvLinea.DataBoundItem("factura_linea")

                ' Rows whose bound item is missing or is not a factura_linea are skipped.
                If l IsNot Nothing AndAlso l.GetType = GetType(modEntities.factura_linea) Then

                    Cls.FacturaLinea = l

                    ' Lines with an id above zero are only marked "D" so the deletion can be
                    ' carried to stored data; lines without an id are simply taken out of the
                    ' invoice's list.
                    If Cls.FacturaLinea.id > 0 Then

                        Cls.FacturaLinea.EstadoFila = "D"c

                    Else
                        Cls.Factura.lst_FacturaLinea.Remove(Cls.FacturaLinea)

                    End If

                    txtCostoProducto.Text = ""

                    bgsLineas.RemoveAt(dgvLinea.Index)

                End If

            Next

            ' The remito warning and the totals are refreshed once, after all selected rows are
            ' handled.
            MensajeAvisoRemitoPendiente()

            ActualizarTotalesFactura()

        End If

    End Sub

    Private Sub CargarProducto()

        With Cls.FacturaLinea

            ' The product object comes from the line, and its id is then set to the line's
            ' producto_id so both agree.
            Cls.Producto = .Producto
            Cls.Producto.id = .producto_id

            txtCodigoProducto.Text = .cod_bar
            txtDescProd.Text = .descripcion

            ' Product cost uses decPrecio decimals, whereas concepts and expenses format theirs
            ' with 2.
            txtCostoProducto.Text = FormatNumber(getCostoParaModificar(Cls.FacturaLinea), decPrecio)

            numCant.Value = .cantidad

            txtUtilidadProducto.Text = .vAdicUtilidad

            ' A "%" discount is shown as a percentage rounded to decBonif decimals (12.3456 with
            ' decBonif 2 shows 12.35); any other type shows the amount without IVA under
            ' "Importe".
            If .vTipoBonif = "%" Then
                txtBonifProd.Text = Math.Round(.v_BonificacionPorcentaje, decBonif)
                cbxBonif.SelectedValue = "Porcentaje"
            Else
                txtBonifProd.Text = .v_BonificacionSinIva
                cbxBonif.SelectedValue = "Importe"
            End If

            PrecargarComboBoxIva(Cls.FacturaLinea, cbxIvaProducto)


        End With

    End Sub

    ''' <summary>
    ''' Looks up the purchase IVA entry whose valor equals the line's vImporteIva, or its cod_bar
    ''' when vImporteIva is not numeric. A match with id 0 rebinds the combo to the full list rather
    ''' than selecting it; a match with any other id is selected; no match leaves the combo as it
    ''' was.
    ''' </summary>
    Private Sub PrecargarComboBoxIva(fl As factura_linea, ByRef cbxIva As ComboBox)

        Dim ivaLinea As Object

        If IsNumeric(fl.vImporteIva) Then
            ivaLinea = Cls.ListaIvaCompra(True).Find(Function(x) x.valor = fl.vImporteIva)
        Else
            ivaLinea = Cls.ListaIvaCompra(True).Find(Function(x) x.valor = fl.cod_bar)
        End If


        If ivaLinea IsNot Nothing Then
            If ivaLinea.id = 0 Then
                cbxIva.DataSource = Cls.ListaIvaCompra(True)
            Else
                cbxIva.SelectedItem = ivaLinea
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first failed check, in this order: empty grid, a row flagged on its
    ''' description or with zero quantity, then the sign of the total.
    ''' </summary>
    Private Function ControlarImportes() As Boolean

        If dgvLineas.RowCount = 0 Then
            ErrorProvider1.SetError(btnAgregarProducto, "Ingrese al menos una línea")
            Return False
        End If

        For Each row As DataGridViewRow In dgvLineas.Rows
            ' The new-row placeholder, if any, is left out of the checks. The loop stops at the
            ' first row with a description error or a zero quantity.
            If Not row.IsNewRow Then

                If row.Cells(descripcion.Name).ErrorText <> "" Then Return False

                If row.Cells(cantidad.Name).Value = 0 Then
                    row.Cells(cantidad.Name).ErrorText = "Indique la cantidad"
                    Return False
                End If

            End If
        Next

        ' A "NC COMPRA" total must not be positive and any other type must not be negative, so a
        ' zero total passes both; e.g. a credit note totalling 50 fails, as does a debit note
        ' totalling -10.
        If Cls.Factura.tipo_factura = "NC COMPRA" Then

            If Cls.Factura.v_TotalFactura > 0 Then
                ErrorProvider1.SetError(lblTotalFactura, "La Nota de Crédito debe tener importe negativo")
                Return False
            End If

        Else

            If Cls.Factura.v_TotalFactura < 0 Then
                ' The message says Nota de Débito only for "ND COMPRA"; every other type is worded
                ' as Factura.
                ErrorProvider1.SetError(lblTotalFactura, "La " & IIf(Cls.Factura.tipo_factura = "ND COMPRA", "Nota de Débito", "Factura") & " debe tener importe positivo")
                Return False
            End If

        End If


        Return True

    End Function

    ''' <summary>
    ''' The description box follows the chosen service; LimpiarServicio calls this directly to
    ''' refill it.
    ''' </summary>
    Private Sub cbxServicio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxServicio.SelectedIndexChanged
        txtServicio.Text = cbxServicio.Text
    End Sub

    Private Sub btnAgregarConcepto_Click(sender As Object, e As EventArgs) Handles btnAgregarConcepto.Click

        If ValidarConcepto() Then

            ' In add mode any previously loaded line is dropped, so the fields below are not
            ' written over an existing invoice line.
            If Not modificar Then Cls.FacturaLinea = Nothing

            With Cls.FacturaLinea

                .Servicio = cbxServicio.SelectedItem
                .servicio_id = .Servicio.id

                .descripcion = txtServicio.Text

                ' Concept lines are always quantity 1, and IVA stays 0 unless the condition below
                ' holds.
                .cantidad = 1
                .iva = 0

                ' IVA is taken from the combo only on a conciliado invoice whose selected voucher
                ' type has TIPO "A" or "B"; a tax without vTipoIvaAdic is tagged "G".
                If Cls.Factura.conciliado AndAlso (DirectCast(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" _
                                            OrElse DirectCast(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "B") Then
                    .iva = DirectCast(cbxIvaConcepto.SelectedItem, impuesto).valor
                    If Not String.IsNullOrWhiteSpace(DirectCast(cbxIvaConcepto.SelectedItem, impuesto).vTipoIvaAdic) Then
                        .vTipoIvaAdic = DirectCast(cbxIvaConcepto.SelectedItem, impuesto).vTipoIvaAdic
                    Else
                        .vTipoIvaAdic = "G"
                    End If
                End If

                .precio = getCostoCotizacionUsuario(txtCostoConcepto.Text)

                ' When the IVA checkbox is shown and unchecked, the entered cost is treated as net
                ' and grossed up: price 100 with iva 21 becomes 121, and the discount is scaled
                ' the same way.
                If chkConIva.Visible And chkConIva.Checked = False Then
                    .precio = .precio * (1 + (.iva / 100))
                    .bonificacion = .bonificacion * (1 + (.iva / 100))
                End If

                .EstadoFila = "N"c

                ' The line's currency is always the first entry of lst_Moneda.
                .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                .Moneda = ClsEnumerados.Instancia.lst_Moneda.First

                .Factura = Cls.Factura

            End With

            ' Confirming an edit clears the quantity error on the edited row, rebuilds the source
            ' at the current position, leaves edit mode, unlocks the grid and restores the tabs
            ' through the cancel handler.
            If modificar Then

                dgvLineas.CurrentRow.Cells(cantidad.Name).ErrorText = Nothing

                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, bgsLineas.Position)

                modificar = False
                dgvLineas.Enabled = True

                ActualizarTotalesFactura()

                btnCancelarConcepto_Click(Nothing, Nothing)

            Else

                ' A new line is appended to the invoice's list before the source is rebuilt, so
                ' totals include it.
                Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)

                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea, -1)

                ActualizarTotalesFactura()

                btnCancelarConcepto_Click(Nothing, Nothing)

                ErrorProvider1.SetError(btnAgregarConcepto, Nothing)

            End If

            LimpiarServicio()

        End If

    End Sub

    ''' <summary>
    ''' Clears the earlier cost error, then requires a selected service and a non-blank cost; the
    ''' cost is not checked to be numeric here.
    ''' </summary>
    Private Function ValidarConcepto() As Boolean

        ErrorProvider1.SetError(txtCostoConcepto, "")

        If cbxServicio.SelectedItem Is Nothing Then
            Return False
        End If

        If txtCostoConcepto.Text.Trim = "" Then
            ErrorProvider1.SetError(txtCostoConcepto, "Ingrese valor.")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Ends concept editing: clears the cost, drops the line reference, resets modificar, refills
    ''' the description from the combo and restores the add icon and tooltip.
    ''' </summary>
    Private Sub LimpiarServicio()

        txtCostoConcepto.Text = ""

        Cls.FacturaLinea = Nothing
        modificar = False

        cbxServicio_SelectedIndexChanged(Nothing, Nothing)


        ToolTip1.SetToolTip(btnAgregarConcepto, "Agregar Concepto")
        btnAgregarConcepto.Image = My.Resources.add

    End Sub

    Private Sub CargarConcepto()

        With Cls.FacturaLinea
            cbxServicio.SelectedValue = .servicio_id

            PrecargarComboBoxIva(Cls.FacturaLinea, cbxIvaConcepto)

            ' The cost is shown with 2 decimals as returned by getCostoParaModificar.
            txtCostoConcepto.Text = FormatNumber(getCostoParaModificar(Cls.FacturaLinea), 2)

        End With
    End Sub

    Private Sub btnCancelarConcepto_Click(sender As Object, e As EventArgs) Handles btnCancelarConcepto.Click

        dgvLineas.Enabled = True

        ' A single remaining tab page is how this handler recognises edit mode; only then are the
        ' other tabs restored and the service tab reselected.
        If tabOpciones.TabPages.Count = 1 Then

            tabGasto.Tag = Cls.EstadoInicial(tabGasto.Tag, True)
            tabProducto.Tag = Cls.EstadoInicial(tabProducto.Tag, True)
            tabCheque.Tag = Cls.EstadoInicial(tabCheque.Tag, True)

            Cls.ArmarTabs(tabProducto.Tag,
                      tabServicio.Tag,
                      tabGasto.Tag,
                      tabCheque.Tag,
                      tabRemito.Tag)

            tabOpciones.SelectedTab = tabServicio

        End If

        LimpiarServicio()

    End Sub

    Private Sub btnBuscarCheque_Click(sender As Object, e As EventArgs) Handles btnBuscarCheque.Click

        ' Cheques already on invoice lines (id > 0) are passed to the dialog along with the
        ' supplier.
        Dim lst = From x In Cls.Factura.lst_FacturaLinea
                  Where x.Cheque_Movimiento.Cheque.id > 0
                  Select x.Cheque_Movimiento.Cheque

        Dim f As Form = loadMForm(New modTesoreria.DlgCheque(Cls.Proveedor, lst.ToList, False, False, False, ClsVariablesSesion.Instancia, False))

        ' The MDI parent is cleared because a form that is an MDI child cannot be shown modally.
        f.MdiParent = Nothing

        If f.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim ls As New List(Of cheque)

            ' The dialog's Tag holds either one cheque or a collection of them; both end up in one
            ' list for Cls.AgregarLineas.
            If TypeOf f.Tag Is cheque Then
                ls.Add(f.Tag)
            Else
                ls.AddRange(f.Tag)
            End If

            Cls.AgregarLineas(ls)

            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)

            ActualizarTotalesFactura()

        End If

    End Sub

    Private Sub btnBuscarRemito_Click(sender As Object, e As EventArgs) Handles btnBuscarRemito.Click

        Dim f As Form = loadForm(New modStock.DlgRemito("no", "recibidos", True, Nothing, Nothing), True)

        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The remito list is reset before the chosen remito is added, so only that remito is
            ' loaded into the invoice.
            Cls.lstRemito = Nothing

            Cls.lstRemito.Add(DirectCast(f.Tag, remito))

            Cls.CargarRemitoEnFactura(False, False, False)

            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)

        End If

    End Sub

    ''' <summary>
    ''' The expense description follows the chosen expense type; LimpiarGasto calls this directly to
    ''' refill it.
    ''' </summary>
    Private Sub cbxGasto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxGasto.SelectedIndexChanged
        txtGasto.Text = cbxGasto.Text
    End Sub

    Private Sub btnAgregarGasto_Click(sender As Object, e As EventArgs) Handles btnAgregarGasto.Click

        If ValidarGasto() Then

            If Not modificar Then Cls.FacturaLinea = Nothing

            With Cls.FacturaLinea

                .Gasto_tipo = cbxGasto.SelectedItem
                .gasto_tipo_id = .Gasto_tipo.id

                .descripcion = txtGasto.Text

                ' Unlike concepts, expense lines take their quantity from nudCantGasto and also
                ' carry a due date, branch and cost centre.
                .cantidad = nudCantGasto.Value
                .iva = 0

                If Cls.Factura.conciliado AndAlso (DirectCast(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" _
                                            OrElse DirectCast(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "B") Then
                    .iva = DirectCast(cbxIvaGasto.SelectedItem, impuesto).valor
                    If Not String.IsNullOrWhiteSpace(DirectCast(cbxIvaGasto.SelectedItem, impuesto).vTipoIvaAdic) Then
                        .vTipoIvaAdic = DirectCast(cbxIvaGasto.SelectedItem, impuesto).vTipoIvaAdic
                    Else
                        .vTipoIvaAdic = "G"
                    End If
                End If

                .precio = getCostoCotizacionUsuario(txtCostoGasto.Text)

                .vencimiento = dtpVencimientoGastos.Value

                ' The Sucursal object is cleared so that only sucursal_id, taken from the combo,
                ' identifies the branch.
                .Sucursal = Nothing
                .sucursal_id = cbxSucursalGasto.SelectedValue

                If chkConIva.Visible And chkConIva.Checked = False Then
                    .precio = .precio * (1 + (.iva / 100))
                    .bonificacion = .bonificacion * (1 + (.iva / 100))
                End If

                ' The cost centre's selected value is stored as the line's entidad_id.
                .entidad_id = cbxCentroCosto.SelectedValue

                .EstadoFila = "N"c

                .Factura = Cls.Factura

                .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                .Moneda = ClsEnumerados.Instancia.lst_Moneda.First


            End With

            If modificar Then

                ' The edited row is the grid's current row, which cannot change while the grid is
                ' disabled during the edit.
                dgvLineas.CurrentRow.Cells(cantidad.Name).ErrorText = Nothing

                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, bgsLineas.Position)

                modificar = False
                dgvLineas.Enabled = True

                ActualizarTotalesFactura()

                btnCancelarGasto_Click(Nothing, Nothing)

            Else

                Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea)

                bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea, -1)

                ActualizarTotalesFactura()

                btnCancelarGasto_Click(Nothing, Nothing)

                ErrorProvider1.SetError(btnAgregarGasto, Nothing)

            End If

            LimpiarGasto()

        End If

    End Sub

    ''' <summary>
    ''' Clears every error first, then checks each field and flags all failing ones instead of
    ''' stopping at the first. The cost must be numeric and non-zero; the description must not be
    ''' blank or the "(Tipo de Gasto)" placeholder in any letter case.
    ''' </summary>
    Private Function ValidarGasto() As Boolean

        ErrorProvider1.Clear()

        Dim flag As Boolean = True

        If cbxCentroCosto.SelectedValue = 0 Then
            flag = False
            ErrorProvider1.SetError(cbxCentroCosto, "Indique el dato.")
        End If

        If cbxGasto.SelectedValue = 0 Then
            flag = False
            ErrorProvider1.SetError(cbxGasto, "Indique el dato.")
        End If

        If Not IsNumeric(txtCostoGasto.Text) OrElse CType(txtCostoGasto.Text, Decimal) = 0 Then
            flag = False
            ErrorProvider1.SetError(txtCostoGasto, "Ingrese el valor.")
        End If

        If txtGasto.Text.Trim = "" OrElse txtGasto.Text.Trim.ToLower = "(Tipo de Gasto)".ToLower Then
            flag = False
            ErrorProvider1.SetError(txtGasto, "Ingrese el dato.")
        End If

        Return flag

    End Function

    ''' <summary>
    ''' Ends expense editing the same way LimpiarServicio does for concepts.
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

            ' Cost centre and branch are only selected when the line has an id for them; otherwise
            ' the combos keep their current choice.
            If .entidad_id > 0 Then cbxCentroCosto.SelectedValue = .entidad_id

            If .sucursal_id > 0 Then cbxSucursalGasto.SelectedValue = .sucursal_id

            txtCostoGasto.Text = FormatNumber(getCostoParaModificar(Cls.FacturaLinea), 2)


        End With

    End Sub

#End Region

#Region "eventos"

#End Region


End Class
