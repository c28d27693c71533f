' Handles the product lines of a purchase invoice form. A product is found by code (Enter) or
' through a search dialog, its cost, IVA and profit are prefilled, and on confirm the inputs
' become a factura_linea that is added to the invoice or that replaces the line being edited. Cls
' carries the shared state: Cls.Producto, Cls.FacturaLinea and the invoice. The modificar flag,
' set by btnModificarLinea_Click, switches btnAgregarProducto_Click from adding to overwriting.
' Validating handlers guard the inputs through ValidateChildren, and ControlarImportes checks the
' finished grid against the document type.
Imports modEntities
Imports modPermisos
Imports System.Windows.Forms.DataGridView

Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

#Region "Eventos"

#Region "------------------General-------------------"

    ''' <summary>
    ''' Picks the line price with or without IVA to match chkConIva. When the currency panel is
    ''' shown, the load currency id is not 1 and the quote is numeric, the price is converted
    ''' through moneda.CotizarDePeso with that quote. CargarProducto uses this to refill the cost
    ''' box before an edit.
    ''' </summary>
    Private Function getCostoParaModificar(ByVal fl As factura_linea) As Decimal
        Dim res As Decimal
        If chkConIva.Checked Then
            res = fl.precio
        Else
            res = fl.v_PrecioSinIva
        End If
        If pnlMoneda.Visible Then
            If MonedaCarga.id <> 1 AndAlso IsNumeric(txtCotizacion.Text) Then
                res = moneda.CotizarDePeso(res, CDec(txtCotizacion.Text))
            End If
        End If
        Return res
    End Function

#End Region

#Region "------------------GRILLA DE LINEAS DE LA FACTURA-------------------"

#Region "Producto"
    Private Sub btnAgregarProducto_Click(sender As Object, e As EventArgs) Handles btnAgregarProducto.Click
        ' ValidateChildren runs the Validating handlers below for quantity, description, cost and
        ' bonus. If any of them sets Cancel, nothing is added.
        If ValidateChildren = False Then Exit Sub
        ' In edit mode Cls.FacturaLinea still holds the line picked through the context menu, so
        ' the assignments below overwrite that line in place.
        If modificar = False Then
            Cls.FacturaLinea = Nothing ' Agregamos instancia de objeto factura_linea a la factura
        End If
        With Cls.FacturaLinea
            .producto_id = Cls.Producto.id ' Metemos el producto encontrado en el objeto FacturaLinea creado
            .Producto = Cls.Producto
            .descripcion = txtDescProd.Text
            .cod_bar = txtCodigoProducto.Text
            .Producto.listaPrecioId = cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id
            .cantidad = numCant.Value
            .iva = 0
            ' Only types A and B take the rate from the IVA combo; other types keep iva at 0. A
            ' tax item with a blank additional type is stored as "G", the same default
            ' PrecargarValoresProducto uses when it looks the rate up.
            If Cls.Factura.tipo = "A" OrElse Cls.Factura.tipo = "B" Then
                Dim ivaProd = cbxIvaProducto.SelectedItem.valor
                .iva = ivaProd
                If Not String.IsNullOrWhiteSpace(CType(cbxIvaProducto.SelectedItem, impuesto).vTipoIvaAdic) Then
                    .vTipoIvaAdic = CType(cbxIvaProducto.SelectedItem, impuesto).vTipoIvaAdic
                Else
                    .vTipoIvaAdic = "G"
                End If
            End If

            ' precio goes through getCostoCotizacionUsuario, while vCostoBrutoAct below is built
            ' from the raw typed text.
            .precio = getCostoCotizacionUsuario(txtCostoProducto.Text)
            ' vCostoBrutoAct holds the cost without IVA. For A/B with the box unchecked, the typed
            ' cost is already net.
            If ((Cls.Factura.tipo = "A" OrElse Cls.Factura.tipo = "B") AndAlso chkConIva.Checked = False) Then
                .vCostoBrutoAct = txtCostoProducto.Text
            Else
                If chkConIva.Visible AndAlso chkConIva.Checked Then
                    Dim vIvaTemp As Decimal = 0
                    If cbxIvaProducto.Visible Then
                        vIvaTemp = cbxIvaProducto.SelectedItem.valor
                    Else
                        vIvaTemp = Math.Truncate(.v_ivaAnt)
                    End If
                    ' Strips IVA from a gross cost. For example, 121 at 21% gives 121*100/121 =
                    ' 100, rounded to decPrecio. When the combo is hidden, the truncated v_ivaAnt
                    ' rate is used.
                    .vCostoBrutoAct = Math.Round((txtCostoProducto.Text * 100) / (100 + vIvaTemp), decPrecio)
                Else
                    .vCostoBrutoAct = txtCostoProducto.Text
                End If
            End If
            ' Keeps the cost before any bonus is applied.
            .vCostoBrutoSinBonifAct = .vCostoBrutoAct
            If IsNumeric(txtBonifProd.Text) Then
                ''Ver si la bonificacion la ingreso en % o monto
                If cbxBonif.SelectedValue = "Porcentaje" Then
                    ' porcentaje
                    .bonificacion = (.precio * .cantidad) * (txtBonifProd.Text / 100) 'Monto
                    .vTipoBonif = "%"
                    .vValorBonif = txtBonifProd.Text
                Else
                    'monto
                    .bonificacion = txtBonifProd.Text 'Monto
                    .vTipoBonif = "$"
                    .vValorBonif = txtBonifProd.Text
                End If
            End If
            ' When the box is visible and unchecked, the entry was net, so price and bonus are
            ' grossed up by the line rate. For example, 100 at 21% becomes 121.
            If chkConIva.Visible AndAlso chkConIva.Checked = False Then
                .precio = .precio * (1 + .iva / 100)
                .bonificacion = .bonificacion * (1 + .iva / 100)
            End If
            If txtUtilidadProducto.Visible Then
                Dim utilidad As Decimal = 0
                ' Non-numeric profit text is stored as 0.
                If IsNumeric(txtUtilidadProducto.Text) Then
                    utilidad = CDec(txtUtilidadProducto.Text)
                End If
                .setAdicional("utilidad", utilidad)
            End If
            ' The line currency is always the first entry of lst_Moneda, whatever currency the
            ' invoice is loaded in.
            .moneda_id = modEntities.ClsEnumerados.Instancia.lst_Moneda.First().id
            .Moneda = modEntities.ClsEnumerados.Instancia.lst_Moneda.First()

            ' The delivery note number is stored only when both parts have text, joined as
            ' part1-part2.
            If txtNroRemito1.TextLength > 0 And txtNroRemito2.TextLength > 0 Then
                .nro_remito = txtNroRemito1.Text & "-" & txtNroRemito2.Text
            End If
            ' Set to "N" on both add and edit. Removal in QuitarToolStripMenuItem1_Click uses "D"
            ' instead.
            .EstadoFila = "N"
            .Factura = Cls.Factura
        End With
        If modificar Then
            ' Clears the "Indique la cantidad" mark that ControlarImportes may have left on the
            ' edited row.
            dgvLineas.CurrentRow.Cells.Item(cantidad.Name).ErrorText = Nothing
            bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, bgsLineas.Position)
            modificar = False
            dgvLineas.Enabled = True
            ActualizarTotalesFactura()
            ' Leaving edit mode goes through the cancel handler, which restores the hidden tabs
            ' and clears the inputs.
            btnCancelarProducto_Click(Nothing, Nothing)

        Else
            '---Manda el producto Agregado arriba de todo
            Cls.Factura.lst_FacturaLinea.Add(Cls.FacturaLinea) ' Agregamos objeto factura_linea a la coleccion de la factura
            bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, Cls.FacturaLinea, -1)
            ' The binding-complete handler is called directly so the rebuilt source gets the same
            ' post-binding pass. The error cleared after it is the "at least one line" message
            ' from ControlarImportes.
            dgvLineas_DataBindingComplete(dgvLineas, Nothing)
            ActualizarTotalesFactura()
            ErrorProvider1.SetError(btnAgregarProducto, Nothing)

        End If
        ' Runs after both adding and editing, before the inputs are cleared.
        MensajeAvisoRemitoPendiente()
        LimpiarProducto()
    End Sub

    Private Sub btnCancelarProducto_Click(sender As Object, e As EventArgs) Handles btnCancelarProducto.Click
        dgvLineas.Enabled = True
        ' A single visible tab means btnModificarLinea_Click narrowed the tabs for an edit. The
        ' gasto, servicio and cheque tags are rebuilt with True, and ArmarTabs shows them again.
        If tabOpciones.TabPages.Count = 1 Then
            tabGasto.Tag = Cls(tabGasto.Tag.EstadoInicial, True)
            tabServicio.Tag = Cls(tabServicio.Tag.EstadoInicial, True)
            tabCheque.Tag = Cls(tabCheque.Tag.EstadoInicial, True)
            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)
            tabOpciones.SelectedTab = tabProducto
        End If

        LimpiarServicio()
        LimpiarProducto()
    End Sub

    Private Sub btnBuscarProducto_Click(sender As Object, e As EventArgs) Handles btnBuscarProducto.Click
        Dim dlg As Form
        ' When an earlier code search left several matches, the dialog gets that list. Otherwise
        ' it gets the typed code. Param_PRECARGAR_CODIGO_EN_BUSCADOR_PRODUCTO decides which of its
        ' two text arguments receives it, and the supplier is passed only when a "CODIGO"
        ' calculation type exists.
        If Cls.lstProducto.Count > 0 Then
            dlg = New modStock.DlgProducto(modEntities.ClsVariablesSesion.Instancia, Cls.lstProducto, False, Nothing, Nothing, "", False, "")
        Else
            Dim prc = cfg_Configuracion.Param_PRECARGAR_CODIGO_EN_BUSCADOR_PRODUCTO
            If ClsEnumerados.Instancia.lstTipoProductoCalculo.Exists(Function(x) x.tipo.ToUpper = "CODIGO") Then
                dlg = New modStock.DlgProducto(modEntities.ClsVariablesSesion.Instancia, If(prc, txtCodigoProducto.Text, ""), If(prc, "", txtCodigoProducto.Text), Cls.Proveedor, "", Nothing)
            Else
                dlg = New modStock.DlgProducto(modEntities.ClsVariablesSesion.Instancia, If(prc, txtCodigoProducto.Text, ""), If(prc, "", txtCodigoProducto.Text), Nothing, "", Nothing)
            End If
        End If
        dlg.MdiParent = Nothing
        If dlg.ShowDialog = DialogResult.OK Then
            Cls.Producto = Nothing
            ' The chosen product comes back in the dialog's Tag.
            Cls.Producto = dlg.Tag
            Cls.Producto.listaPrecioId = cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id
            PrecargarValoresProducto()
            numCant.Focus()
            ' Selects the quantity text so typing replaces it.
            numCant.Select(0, numCant.Value.ToString.Length)
        End If
    End Sub

    ''' <summary>
    ''' Fills the product inputs from Cls.Producto. The cost shown starts from vCostoBruto converted
    ''' by getCostoCotizacionSistema. For example, 100 net at vIva 21 shows 121, and -121 on a
    ''' credit note.
    ''' </summary>
    Private Sub PrecargarValoresProducto()
        With Cls.Producto
            txtCodigoProducto.Text = .cod_bar
            txtDescProd.Text = .descripcion
            Dim costoProducto = getCostoCotizacionSistema(.vCostoBruto) 'tomo el costo sin iva en la moneda empresa
            ' For A/B with the box unchecked, the net cost is shown unchanged.
            If (Cls.Factura.tipo = "A" OrElse Cls.Factura.tipo = "B") AndAlso chkConIva.Checked = False Then
            Else 'sumamos iva
                costoProducto += (costoProducto * .vIva) / 100
            End If
            ' A credit note shows a negative cost so its lines total below zero, which
            ' ControlarImportes requires for "NC COMPRA".
            If Cls.Factura.tipo_factura = "NC COMPRA" Then costoProducto = costoProducto * -1
            txtCostoProducto.Text = FormatNumber(costoProducto, decPrecio)
            'Agregamos iva
            If Cls.Factura.conciliado Then
                Dim pc = .lstProductoCalculo.Find(Function(x) x.tipo = Producto_Calculo.TIPO_IVA)
                If pc IsNot Nothing Then
                    Dim fiva As Object
                    If String.IsNullOrWhiteSpace(pc.vTipoIvaAdic) Then
                        fiva = Cls.ListaIvaCompra(True).Find(Function(s) s.tipo = "G" AndAlso s.valor = pc.importe)
                    Else
                        fiva = Cls.ListaIvaCompra(True).Find(Function(s) s.tipo = pc.vTipoIvaAdic AndAlso s.valor = pc.importe)
                    End If
                    If fiva IsNot Nothing Then
                        cbxIvaProducto.SelectedItem = fiva

                    End If
                End If
            End If
            'Utilidad
            If txtUtilidadProducto.Visible Then
                ' Profit comes from the product's VALOR_UTILIDAD calculation entry, or 0 when it
                ' has none.
                Dim pc = .lstProductoCalculo.Find(Function(x) x.tipo = "VALOR_UTILIDAD")
                If pc IsNot Nothing Then
                    txtUtilidadProducto.Text = pc.importe
                Else
                    txtUtilidadProducto.Text = 0
                End If
            End If
        End With

    End Sub

    Private Sub txtCodigoProducto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigoProducto.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            If String.IsNullOrWhiteSpace(txtCodigoProducto.Text) = False Then
                BuscarProducto()
            End If
        End If
    End Sub

    ''' <summary>
    ''' One match loads it directly, several open the dialog with the list, and none shows a
    ''' message. The list is cleared last, after btnBuscarProducto_Click has read it, so the next F3
    ''' starts a fresh search.
    ''' </summary>
    Private Sub BuscarProducto()
        If buscaPorDesc Then
            Cls.FindProductosFiltros(txtCodigoProducto.Text, False)
        Else
            Cls.FindProductosFiltros(txtCodigoProducto.Text, Rubro:=Nothing)
        End If
        If Cls.lstProducto.Count = 1 Then
            Cls.Producto = Nothing
            Cls.Producto = Cls.lstProducto.First
            Cls.Producto.listaPrecioId = cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id
            PrecargarValoresProducto()
            numCant.Focus()
        ElseIf Cls.lstProducto.Count > 0 Then
            btnBuscarProducto_Click(Nothing, Nothing)
        ElseIf Cls.lstProducto.Count = 0 Then
            MessageBox.Show(String.Format("No se encontraron productos.{0}Codigo: {1}", vbNewLine, txtCodigoProducto.Text), "No se encontraron productos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Cls.lstProducto = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Esc/F9 cancel, F10 accepts, F3 searches on the active tab and F4 shows the grid finder. When
    ''' a child control has focus, this handler runs only if the form's KeyPreview is on.
    ''' </summary>
    Private Sub FrmRegistracion_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Or e.KeyCode = Keys.F9 Then
            btnCancelar_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F10 Then
            btnAceptar_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F3 Then
            If tabOpciones.SelectedTab.Name = tabProducto.Name Then
                btnBuscarProducto_Click(Nothing, Nothing)
            ElseIf tabOpciones.SelectedTab.Name = tabRemito.Name Then
                btnBuscarRemito_Click(Nothing, Nothing)
            ElseIf tabOpciones.SelectedTab.Name = tabCheque.Name Then
                btnBuscarCheque_Click(Nothing, Nothing)
            End If
        ElseIf e.KeyCode = Keys.F4 Then
            GridFinder1.Visible = True
        End If
    End Sub

    Private Sub chkVencimiento_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkVencimiento.CheckedChanged
        dtpVencimiento.Enabled = chkVencimiento.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds the tab strip in a fixed order, keeping each tab whose tag object is both Visible
    ''' and EstadoInicial. Edit mode relies on this to hide the other tabs.
    ''' </summary>
    Private Sub ArmarTabs(ByVal tProd As Object, ByVal tServ As Object, ByVal tGasto As Object, ByVal tCheque As Object, ByVal tRemito As Object)
        tabOpciones.TabPages.Clear()
        If (tProd.Visible And tProd.EstadoInicial) Then tabOpciones.TabPages.Add(tabProducto)
        If (tServ.Visible And tServ.EstadoInicial) Then tabOpciones.TabPages.Add(tabServicio)
        If (tGasto.Visible And tGasto.EstadoInicial) Then tabOpciones.TabPages.Add(tabGasto)
        If (tCheque.Visible And tCheque.EstadoInicial) Then tabOpciones.TabPages.Add(tabCheque)
        If (tRemito.Visible And tRemito.EstadoInicial) Then tabOpciones.TabPages.Add(tabRemito)
    End Sub

    ''' <summary>
    ''' Unless CargarServiocCompraMercaderia is set, the document type is locked while the grid has
    ''' rows. Once lines exist, their type-dependent IVA handling can't be changed under them.
    ''' </summary>
    Private Sub dgvLineas_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvLineas.RowsAdded
        If CargarServiocCompraMercaderia Then
            cbxTipo.Enabled = True
        Else
            If dgvLineas.RowCount <> 0 Then
                cbxTipo.Enabled = False
            Else
                cbxTipo.Enabled = True
            End If
        End If
    End Sub

    Private Sub dgvLineas_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvLineas.RowsRemoved
        If CargarServiocCompraMercaderia Then
            cbxTipo.Enabled = True
        Else
            If dgvLineas.RowCount <> 0 Then
                cbxTipo.Enabled = False
            Else
                cbxTipo.Enabled = True
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The two radio handlers keep each other opposite. Setting the other button to its
    ''' already-opposite value raises no further event, so the pair does not loop.
    ''' </summary>
    Private Sub rbtnBonif_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnBonif.CheckedChanged
        cbxBonif.Enabled = rbtnBonif.Checked
        txtBonifProd.Enabled = rbtnBonif.Checked
        rbtnSubTotal.Checked = Not rbtnBonif.Checked
    End Sub

    Private Sub txtBonifProd_TextChanged(sender As Object, e As EventArgs) Handles txtBonifProd.TextChanged
        ' Only the box chosen by the radio buttons starts a recalculation. Text written into the
        ' disabled box does not start the reverse one.
        If txtBonifProd.Enabled Then
            CalcularSubtotalDeBonificacion()
        End If
    End Sub

    Private Sub rbtnSubTotal_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSubTotal.CheckedChanged
        txtSubTotal.Enabled = rbtnSubTotal.Checked
        rbtnBonif.Checked = Not rbtnSubTotal.Checked
    End Sub

    Private Sub txtSubTotal_TextChanged(sender As Object, e As EventArgs) Handles txtSubTotal.TextChanged
        If txtSubTotal.Enabled Then
            CalcularBonificacionDeSubtotal()
        End If
    End Sub

    Private Sub txtCostoProducto_TextChanged(sender As Object, e As EventArgs) Handles txtCostoProducto.TextChanged
        CalcularSubtotalDeBonificacion()
    End Sub

    Private Sub numCant_Leave(sender As Object, e As EventArgs) Handles numCant.Leave
        CalcularSubtotalDeBonificacion()
    End Sub
    Private Sub cbxTipo_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxTipo.SelectedValueChanged
        ' The number is regenerated only for unsaved (id 0), non-conciliated invoices. Inside this
        ' branch conciliado is False, so the IIf prefix is "2". The Substring calls assume four
        ' characters, a dash, then the rest.
        If Cls.Factura.conciliado = False Then
            With Cls.Factura
                .sucursal_id = modEntities.ClsVariablesSesion.Instancia.Sucursal.id
                If .id = 0 Then
                    .tipo = cbxTipo.SelectedItem
                    .nro_factura = IIf(.conciliado, "0", "2") & modFunciones.FuncUtiles.CerosAIzq(modEntities.ClsVariablesSesion.Instancia.Sucursal.nro, 3, "0", True) & "-" & modFunciones.FuncUtiles.CerosAIzq(.ReturnLastNroEntidad(), 8, "0", True)
                End If
                txtComprobante1.Text = .nro_factura.Substring(0, 4)
                txtComprobante2.Text = .nro_factura.Substring(5)
            End With
        End If
        ' IVA inputs appear only for afip_tablas items whose TIPO is A or B. For other types, the
        ' with-IVA box shows only when the type text is "X".
        If cbxTipo.SelectedItem IsNot Nothing AndAlso cbxTipo.SelectedItem.GetType Is GetType(afip_tablas) AndAlso (CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "A" OrElse CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO") = "B") Then
            cbxIvaProducto.Visible = True
            cbxIvaConcepto.Visible = True
            cbxIvaGasto.Visible = True
            lblIvaProducto.Visible = True
            lblIvaConcepto.Visible = True
            lblIvaGasto.Visible = True
            chkConIva.Visible = True
        Else
            cbxIvaProducto.Visible = False
            cbxIvaConcepto.Visible = False
            cbxIvaGasto.Visible = False
            lblIvaConcepto.Visible = False
            lblIvaGasto.Visible = False
            lblIvaProducto.Visible = False
            chkConIva.Visible = (cbxTipo.SelectedItem IsNot Nothing AndAlso cbxTipo.Text = "X")

        End If
    End Sub

    Private Sub txtComprobante1_Enter(sender As Object, e As EventArgs) Handles txtComprobante1.Enter
        txtComprobante1.SelectAll()
    End Sub

    Private Sub txtComprobante2_Enter(sender As Object, e As EventArgs) Handles txtComprobante2.Enter
        txtComprobante2.SelectAll()
    End Sub

    Private Sub txtComprobante1_Leave(sender As Object, e As EventArgs) Handles txtComprobante1.Leave
        ' Pads the two parts of the invoice number to 4 and 8 characters with "0".
        txtComprobante1.Text = modFunciones.FuncUtiles.CerosAIzq(txtComprobante1.Text, 4, "0", True)
    End Sub

    Private Sub txtComprobante2_Leave(sender As Object, e As EventArgs) Handles txtComprobante2.Leave
        txtComprobante2.Text = modFunciones.FuncUtiles.CerosAIzq(txtComprobante2.Text, 8, "0", True)
    End Sub

    Private Sub txtComprobante_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtComprobante1.KeyPress, txtComprobante2.KeyPress
        e.KeyChar = modFunciones.FuncUtiles.contDecimal(sender, e.KeyChar, True, 2)
    End Sub

#Region " Validar "

    Private Sub numCant_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles numCant.Validating
        ' Zero is rejected. A positive fraction is rejected for stock products; for example, 2.5
        ' Mod 1 = 0.5 > 0. Negative quantities pass.
        If numCant.Value = 0 Then
            ErrorProvider1.SetError(numCant, "La cantidad debe ser mayor que cero.")
            e.Cancel = True
        Else
            If numCant.Value > 0 Then
                If Cls.Producto.id > 0 AndAlso Cls.Producto.es_producto_stk Then
                    If numCant.Value Mod 1 > 0 Then
                        ErrorProvider1.SetError(numCant, "El producto no admite decimales")
                        e.Cancel = True
                    Else
                        ErrorProvider1.SetError(numCant, Nothing)
                    End If
                Else
                    ErrorProvider1.SetError(numCant, Nothing)
                End If

            Else
                ErrorProvider1.SetError(numCant, Nothing)
            End If
        End If
    End Sub

    Private Sub txtDescProd_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDescProd.Validating
        If txtDescProd.Text.Length = 0 Then
            ErrorProvider1.SetError(txtDescProd, "Ingrese la descripción del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtDescProd, Nothing)
        End If
    End Sub

    Private Sub dtpFecha_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles dtpFecha.Validating
        If dtpFecha.Value.Date > ClsMain.FechaHoy.Date Then
            ErrorProvider1.SetError(dtpFecha, "La fecha del comprobante no puede ser superior a hoy.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(dtpFecha, Nothing)
        End If
    End Sub

    Private Sub dtpVencimiento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles dtpVencimiento.Validating
        If chkVencimiento.Checked Then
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


    Private Sub txtBonifProd_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtBonifProd.Validating
        ' In percentage mode, 100 or more is rejected. In amount mode the bonus is checked only
        ' when it has the same sign as cost*quantity. For example, cost 50 and quantity 2 give
        ' 100: a bonus of 120 is rejected, while -120 passes.
        ErrorProvider1.SetError(txtBonifProd, Nothing)
        If cbxBonif.Text = "%" Then
            If IsNumeric(txtBonifProd.Text) Then
                If CDec(txtBonifProd.Text) >= 100 Then
                    ErrorProvider1.SetError(txtBonifProd, "La bonificacion debe ser menor al 99,99%.")
                    e.Cancel = True
                End If
            End If
        Else
            If IsNumeric(txtBonifProd.Text) AndAlso IsNumeric(txtCostoProducto.Text) Then
                Dim bonificacion As Decimal = CDec(txtBonifProd.Text)
                Dim precioDelProducto As Decimal = CDec(txtCostoProducto.Text) * numCant.Value

                Dim lineaTieneBonificacion = (bonificacion * precioDelProducto > 0)

                If bonificacion <> 0 AndAlso precioDelProducto <> 0 Then

                    If lineaTieneBonificacion AndAlso Math.Abs(bonificacion) > Math.Abs(precioDelProducto) Then
                        ErrorProvider1.SetError(txtBonifProd, "La bonificacion debe ser al costo de la línea.")
                        e.Cancel = True
                    End If

                End If

            End If
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Shared by four boxes. Enter adds the product only from the cost box, and Enter in the other
    ''' boxes does nothing here. Other keys go through contDecimal with 4 as its last argument.
    ''' </summary>
    Private Sub txtCostoProducto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCostoProducto.KeyPress, txtBonifProd.KeyPress, txtSubTotal.KeyPress, txtUtilidadProducto.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            If sender.name = "txtCostoProducto" Then btnAgregarProducto_Click(Nothing, Nothing)
        Else
            e.KeyChar = modFunciones.FuncUtiles.contDecimal(sender, e.KeyChar, False, 4)
        End If
    End Sub

    Private Sub txtCostoProducto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtCostoProducto.Validating
        ' Only empty text is rejected here. Numeric checks happen where the text is used.
        If txtCostoProducto.Text.Length = 0 Then
            ErrorProvider1.SetError(txtCostoProducto, "Ingrese el costo del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtCostoProducto, Nothing)
        End If
    End Sub

#End Region


    Private Sub ActualizarTotalesFactura()
        lblTotalBruto.Text = String.Format(strFormatDec, Cls.Factura.v_TotalFacturaBruto)
        lblTotIva.Text = String.Format(strFormatDecIva, Cls.Factura.v_TotalIva)
        ' The taxes label shows credit minus debit plus other taxes.
        lblTotImpuestos.Text = String.Format(strFormatDecImpuesto, Cls.Factura.v_TotalImpuestosCredito - Cls.Factura.v_TotalImpuestosDebito + Cls.Factura.v_TotalImpuestosOtro)
        lblTotalFactura.Text = String.Format(strFormatDec, Cls.Factura.v_TotalFactura)
    End Sub

    Private Sub cmsLineas_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsLineas.Opening
        If bgsLineas.Count > 0 Then
            ' Loads the right-clicked row's line into Cls.FacturaLinea, which
            ' btnModificarLinea_Click and btnAgregarProducto_Click then work on.
            Cls.FacturaLinea = dgvLineas.CurrentRow.DataBoundItem("factura_linea")
            cmsLineas.Enabled = True
        Else
            cmsLineas.Enabled = False
        End If
    End Sub

    Private Sub btnModificarLinea_Click(sender As Object, e As EventArgs) Handles btnModificarLinea.Click
        ' modificar is set first so the matching add button overwrites the line instead of
        ' appending. The line kind decides which tab stays visible, and the grid stays disabled
        ' until confirm or cancel.
        modificar = True
        'Es un producto o un servicio o gasto?
        If Cls.FacturaLinea.servicio_id > 0 Then
            CargarConcepto()
            ToolTip1.SetToolTip(btnAgregarConcepto, "Confirmar")
            btnAgregarConcepto.Image = My.Resources.predeterminado
            tabProducto.Tag = Cls(tabProducto.Tag.EstadoInicial, False)
            tabGasto.Tag = Cls(tabGasto.Tag.EstadoInicial, False)
            tabCheque.Tag = Cls(tabCheque.Tag.EstadoInicial, False)
            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)
        ElseIf Cls.FacturaLinea.gasto_tipo_id > 0 Then
            CargarGasto()
            ToolTip1.SetToolTip(btnAgregarGasto, "Confirmar")
            btnAgregarGasto.Image = My.Resources.predeterminado
            tabProducto.Tag = Cls(tabProducto.Tag.EstadoInicial, False)
            tabServicio.Tag = Cls(tabServicio.Tag.EstadoInicial, False)
            tabCheque.Tag = Cls(tabCheque.Tag.EstadoInicial, False)
            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)
        Else
            CargarProducto()
            ToolTip1.SetToolTip(btnAgregarProducto, "Confirmar")
            btnAgregarProducto.Image = My.Resources.predeterminado
            tabGasto.Tag = Cls(tabGasto.Tag.EstadoInicial, False)
            tabServicio.Tag = Cls(tabServicio.Tag.EstadoInicial, False)
            tabCheque.Tag = Cls(tabCheque.Tag.EstadoInicial, False)
            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)
        End If
        dgvLineas.Enabled = 0
    End Sub

    ''' <summary>
    ''' Saved lines (id &gt; 0) stay in the invoice list marked "D". Unsaved lines leave the list.
    ''' Both leave the binding source, and totals are recomputed once after the loop.
    ''' </summary>
    Private Sub QuitarToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles btnQuitarProducto.Click
        If MessageBox.Show("¿Está seguro que desea eliminar la línea seleccionada?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            For Each row As DataGridViewRow In dgvLineas.SelectedRows
                Dim el_obj = row.DataBoundItem("factura_linea")
                If el_obj IsNot Nothing AndAlso el_obj.GetType = GetType(factura_linea) Then
                    Cls.FacturaLinea = CType(el_obj, factura_linea)
                    If Cls.FacturaLinea.id > 0 Then
                        Cls.FacturaLinea.EstadoFila = "D"c
                    Else
                        Cls.Factura.lst_FacturaLinea.Remove(Cls.FacturaLinea)
                    End If
                    txtCostoProducto.Text = ""
                    bgsLineas.RemoveAt(row.Index)
                End If
            Next
            dgvLineas_DataBindingComplete(dgvLineas, Nothing)
            MensajeAvisoRemitoPendiente()
            ActualizarTotalesFactura()
        End If

    End Sub

    Private Sub CargarProducto()
        Dim dgw = Cls.FacturaLinea
        Cls.Producto = dgw.Producto
        Cls.Producto.id = dgw.producto_id
        txtCodigoProducto.Text = dgw.cod_bar
        txtDescProd.Text = dgw.descripcion
        txtCostoProducto.Text = FormatNumber(getCostoParaModificar(Cls.FacturaLinea), decPrecio)
        ' Clamped to Minimum because NumericUpDown throws when Value is below it.
        numCant.Value = Math.Max(dgw.cantidad, numCant.Minimum)
        txtUtilidadProducto.Text = dgw.vAdicUtilidad
        ' A percentage bonus is shown as its rounded percentage; otherwise the net bonus amount is
        ' shown.
        If dgw.vTipoBonif = "%" Then
            txtBonifProd.Text = Math.Round(dgw.v_BonificacionPorcentaje, decBonif)
            cbxBonif.SelectedValue = "Porcentaje"
        Else
            txtBonifProd.Text = dgw.v_BonificacionSinIva
            cbxBonif.SelectedValue = "Importe"
        End If
        PrecargarComboBoxIva(Cls.FacturaLinea, cbxIvaProducto)
    End Sub

    ''' <summary>
    ''' A numeric vImporteIva is matched on v_ImporteSinIva, and any other value on the description.
    ''' When the match has id 0, the combo's list is reloaded instead of selecting it.
    ''' </summary>
    Private Sub PrecargarComboBoxIva(ByVal fl As factura_linea, ByRef cbxIva As ComboBox)
        Dim dgw = fl
        Dim iva As Object
        If IsNumeric(dgw.vImporteIva) Then
            iva = Cls.ListaIvaCompra(True).Find(Function(x) x.v_ImporteSinIva = dgw.vImporteIva)
        Else
            iva = Cls.ListaIvaCompra(True).Find(Function(x) x.descripcion = dgw.vImporteIva)
        End If
        If iva IsNot Nothing Then
            If iva.id = 0 Then
                cbxIva.DataSource = Cls.ListaIvaCompra(True)
            Else
                cbxIva.SelectedItem = iva
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires at least one row, no description errors and a non-zero quantity on every row. The
    ''' total must be 0 or less for "NC COMPRA" and 0 or more otherwise, so a zero total passes both
    ''' rules.
    ''' </summary>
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

    ''' <summary>
    ''' Copies the chosen service name into the editable service text.
    ''' </summary>
    Private Sub cbxServicio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxServicio.SelectedIndexChanged
        txtServicio.Text = cbxServicio.Text
    End Sub

End Class
