Imports System.ComponentModel
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modStock

''' <summary>
''' The handlers of FrmOrdenCompra: loading the order, the
''' line tabs (product, expense, concept, tax), the line menu, the header checks and saving.
''' </summary>
Partial Public Class FrmOrdenCompra

    ''' <summary>The line being modified, Nothing while a new line is entered.</summary>
    Private lineaEnEdicion As ordencompra_linea
    ''' <summary>
    ''' Filled in Load with a placeholder of id 0 first, then the cost centers by name. The expense
    ''' tab reads entidad_id from here by the selected id, and btnModificar maps a line's entidad_id
    ''' back to an id.
    ''' </summary>
    Private lstCentroCostos As New List(Of centro_costo)

    ''' <summary>
    ''' A new order (EstadoFila "N") gets its defaults first, so that the header below shows them.
    ''' Then the combos are filled, the tabs left out by mostrarMerc / mostrarGastos are removed,
    ''' the grid is bound and the line editor starts empty.
    ''' </summary>
    Private Sub FrmOrdenCompra_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        Dim oc = Cls.Ordencompra
        Me.Text = "Orden de Compra - " & oc.Proveedor.razon_social

        If oc.EstadoFila = "N" Then
            oc.fecha = ClsMain.FechaHora
            oc.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            oc.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
            oc.estado = "INICIADO"
            oc.tipo = seleccTipoOrdenCompra
            ' The delivery date is today plus vDiasVencimiento days: with 30, it is 30 days after
            ' today.
            oc.fecha_entrega = ClsMain.FechaHoy.AddDays(ordencompra.vDiasVencimiento)
        End If

        ' Header
        lblFechahora.Text = oc.fecha.ToString("g")
        ' The branch number is padded to four digits, so 7 shows as "0007".
        lblNroSuc.Text = oc.Sucursal.nro.ToString("0000")
        txtNroOrden.ReadOnly = True
        ' A saved order shows its id in eight digits (125 becomes "00000125"); an unsaved one,
        ' with id 0, shows nothing.
        txtNroOrden.Text = If(oc.id > 0, oc.id.ToString("00000000"), "")
        ' Setting a DateTimePicker below its MinDate throws, so an unset delivery date shows today
        ' instead.
        dtpVencimiento.Value = If(oc.fecha_entrega > dtpVencimiento.MinDate, oc.fecha_entrega, ClsMain.FechaHoy)
        txtObservaciones.Text = oc.observaciones
        ' Mono draws no text in a label lower than its font's line: the total's label gets that height.
        lblValorTotal.Height = Math.Max(lblValorTotal.Height, lblValorTotal.Font.Height + 2)
        cbxTipo.Items.Clear()
        cbxTipo.Items.AddRange(New Object() {"BIENES DE USO", "BIENES DE CAMBIO"})
        cbxTipo.Text = If(String.IsNullOrEmpty(oc.tipo), seleccTipoOrdenCompra, oc.tipo)
        cbxTipo.Visible = mostrarMerc
        Label3.Visible = mostrarMerc

        ' Each combo gets its own list from its own ToList. Two combos bound to one list instance
        ' would share a currency position and move their selection together.
        For Each cbx In {cbxSolicita, cbxCompra}
            cbx.DisplayMember = "AyN"
            cbx.ValueMember = "id"
            cbx.DataSource = ClsEnumerados.Instancia.lst_UsuariosSucursalActivos.OrderBy(Function(u) u.AyN).ToList
        Next
        cbxSolicita.SelectedValue = oc.usuario_id
        ' A user id of 0 means none: the box stays unchecked and its combo disabled.
        chkSolicita.Checked = oc.usuario_id > 0
        cbxSolicita.Enabled = chkSolicita.Checked
        cbxCompra.SelectedValue = oc.usuario_compra_id
        chkCompra.Checked = oc.usuario_compra_id > 0
        cbxCompra.Enabled = chkCompra.Checked

        ' Line tabs
        Dim lstIva = ClsEnumerados.Instancia.lst_impuesto.FindAll(Function(x) x.grupo.ToUpper = "IVA").GroupBy(Function(x) x.valor).Select(Function(g) g.First).OrderBy(Function(x) x.valor).ToList
        For Each cbx In {cbxIvaProducto, cbxIvaGasto, cbxIvaServ}
            cbx.DisplayMember = "descripcion"
            cbx.ValueMember = "valor"
            ' Copies again, so that the three IVA combos keep independent selections.
            cbx.DataSource = lstIva.ToList
        Next
        With cbxImpuesto
            .DisplayMember = "nombre"
            .ValueMember = "id"
            ' The tax tab offers every non-IVA tax, by name; its SelectedValue is the tax id.
            .DataSource = ClsEnumerados.Instancia.lst_impuesto.FindAll(Function(x) x.grupo.ToUpper <> "IVA").OrderBy(Function(x) x.nombre).ToList
        End With
        With cbxServicio
            .DisplayMember = "descripcion"
            .ValueMember = "id"
            .DataSource = ClsEnumerados.Instancia.lstServicio.ToList
        End With
        With cbxSucursalGasto
            .DisplayMember = "nombre"
            .ValueMember = "id"
            .DataSource = Cls.getListaSucursales()
            .SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
        End With
        ' Id 0 stands for no cost center, so SelectedValue 0 is a valid empty choice.
        lstCentroCostos = New List(Of centro_costo) From {New centro_costo With {.id = 0, .nombre = "(Centro de Costos)"}}
        lstCentroCostos.AddRange(ClsEnumerados.Instancia.lstCentroCostos.OrderBy(Function(c) c.nombre))
        With cbxCentroCostos
            .DisplayMember = "nombre"
            .ValueMember = "id"
            .DataSource = lstCentroCostos
            .SelectedValue = 0
        End With
        ' cargaTiposGasto takes a cost center id; here it gets the placeholder's 0, while
        ' btnModificar passes the id of a line's center.
        cargaTiposGasto(0)

        ' The expense, service and tax tabs go or stay together under mostrarGastos; the goods tab
        ' depends on mostrarMerc alone.
        If Not mostrarMerc Then tbcLinea.TabPages.Remove(tbpMercaderia)
        If Not mostrarGastos Then
            tbcLinea.TabPages.Remove(tbpGasto)
            tbcLinea.TabPages.Remove(tbpServicio)
            tbcLinea.TabPages.Remove(tbpImpuesto)
        End If

        dgvOrdenCompraLinea.AutoGenerateColumns = False
        ' The source gets its list before the grid binds to it: Mono's grid does not map its
        ' columns when bound to a BindingSource that has no data source yet.
        MostrarLineas()
        dgvOrdenCompraLinea.DataSource = bgsOrdenCompraLinea
        ' Ends with no line in edit, so the tabs can be changed freely.
        LimpiarLinea()
    End Sub

    ''' <summary>
    ''' Loads the reorder-point products as product lines: the quantity to order at the
    ''' replacement cost.
    ''' </summary>
    Private Sub CargarPuntoPedidoEnOC(lstPuntoPedido As List(Of ClsPuntoPedido.punto_de_pedido))
        ' Each reorder point becomes a new "N" line with its quantity to order and its replacement
        ' cost. The lines only join the order's list; the grid shows them after MostrarLineas.
        For Each pp In lstPuntoPedido
            Dim linea As New ordencompra_linea With {
                .EstadoFila = "N",
                .producto_id = pp.Producto.id,
                .descripcion = pp.descripcion,
                .cantidad = pp.cant_pedir,
                .importe = pp.costo_reposicion,
                .iva = pp.Producto.vIva}
            Cls.Ordencompra.lst_OrdencompraLinea.Add(linea)
        Next
    End Sub

#Region "Lineas"

    ''' <summary>
    ''' Saved lines that btnEliminar marks "D" stay in the order's list so that saving can delete
    ''' them; only the rest are shown. FindAll returns a new list, so the grid never holds the
    ''' order's own list.
    ''' </summary>
    Private Function LineasVisibles() As List(Of ordencompra_linea)
        Return Cls.Ordencompra.lst_OrdencompraLinea.FindAll(Function(l) l.EstadoFila <> "D")
    End Function

    Private Sub MostrarLineas()
        ' Mono's grid fails when the list shrinks under a current row past its new end.
        bgsOrdenCompraLinea.Position = 0
        bgsOrdenCompraLinea.DataSource = LineasVisibles()
        bgsOrdenCompraLinea.ResetBindings(False)
        ' Mono raises no DataBindingComplete on a reset: the columns and the total follow here.
        dgvOrdenCompraLinea_DataBindingComplete(dgvOrdenCompraLinea, Nothing)
    End Sub

    ''' <summary>
    ''' Columns appear only when some visible line needs them. With only product lines, the
    ''' expense/service, entity, due date and branch columns are all hidden.
    ''' </summary>
    Private Sub dgvOrdenCompraLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvOrdenCompraLinea.DataBindingComplete
        Dim lst = LineasVisibles()
        colGastoOServicio.Visible = lst.Exists(Function(l) l.gasto_tipo_id > 0 OrElse l.servicio_id > 0)
        colEntidad.Visible = lst.Exists(Function(l) l.entidad_id > 0)
        colVencimiento.Visible = lst.Exists(Function(l) l.gasto_tipo_id > 0)
        colSucursal.Visible = lst.Exists(Function(l) l.gasto_tipo_id > 0)
        ' The total comes from the order's v_total, not from the grid rows.
        lblValorTotal.Text = Cls.Ordencompra.v_total.ToString("N2")
    End Sub

    Private Function LineaSeleccionada() As ordencompra_linea
        If dgvOrdenCompraLinea.CurrentRow Is Nothing Then Return Nothing
        Return CType(dgvOrdenCompraLinea.CurrentRow.DataBoundItem, ordencompra_linea)
    End Function

    ''' <summary>A new line, or the one being modified; a new one is added to the order.</summary>
    Private Function LineaAGrabar() As ordencompra_linea
        If lineaEnEdicion IsNot Nothing Then
            If lineaEnEdicion.id > 0 Then lineaEnEdicion.EstadoFila = "U"
            Return lineaEnEdicion
        End If
        Dim linea As New ordencompra_linea With {.EstadoFila = "N"}
        Cls.Ordencompra.lst_OrdencompraLinea.Add(linea)
        Return linea
    End Function

    ''' <summary>
    ''' Clearing comes first, so the grid is rebound with no line in edit.
    ''' </summary>
    Private Sub LineaGrabada()
        LimpiarLinea()
        MostrarLineas()
    End Sub

    ''' <summary>
    ''' Ends edit mode, which frees the tabs again (see tbcLinea_Selecting), and forgets the
    ''' product. Quantities return to 1, while the combos keep their selection.
    ''' </summary>
    Private Sub LimpiarLinea()
        lineaEnEdicion = Nothing
        Cls.Producto = Nothing
        txtCodigoProducto.Text = ""
        txtDescProd.Text = ""
        txtCostoProducto.Text = ""
        numCant.Value = 1
        txtDescripcionGasto.Text = ""
        txtImporteGasto.Text = ""
        nudCantGasto.Value = 1
        txtDescripcionServ.Text = ""
        txtImporteServ.Text = ""
        nudCantServ.Value = 1
        txtImporteImp.Text = ""
        ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' Every check runs on one shared CancelEventArgs, without stopping at the first failure, so
    ''' that each control gets its own error mark. Any check that sets Cancel makes the result
    ''' False: of three checks where only the second cancels, all three run and the result is False.
    ''' </summary>
    Private Function Valido(ParamArray checks() As Action(Of CancelEventArgs)) As Boolean
        Dim ok As New CancelEventArgs
        For Each c In checks
            c(ok)
        Next
        Return Not ok.Cancel
    End Function

    Private Sub btnAgregarProducto_Click(sender As Object, e As EventArgs) Handles btnAgregarProducto.Click
        If Not Valido(Sub(a) txtDescProd_Validating(txtDescProd, a), Sub(a) numCant_Validating(numCant, a), Sub(a) txtCostoProducto_Validating(txtCostoProducto, a)) Then Exit Sub
        ' A cost that is not numeric stops here, before CDec could fail on it.
        If Not IsNumeric(txtCostoProducto.Text) Then
            ErrorProvider1.SetError(txtCostoProducto, "Ingrese el costo del producto.")
            Exit Sub
        End If
        Dim linea = LineaAGrabar()
        ' The product comes from Cls.Producto, which CargarProducto or btnModificar set.
        linea.producto_id = Cls.Producto.id
        linea.descripcion = txtDescProd.Text.Trim
        linea.cantidad = numCant.Value
        linea.importe = CDec(txtCostoProducto.Text)
        linea.iva = CDec(cbxIvaProducto.SelectedValue)
        LineaGrabada()
        txtCodigoProducto.Focus()
    End Sub

    Private Sub btnCancelarProducto_Click(sender As Object, e As EventArgs) Handles btnCancelarProducto.Click
        LimpiarLinea()
    End Sub

    ''' <summary>
    ''' Fills the product tab without adding a line; btnAgregarProducto adds it. A product with no
    ''' VAT rate (vIva 0) leaves the VAT combo as it was.
    ''' </summary>
    Private Sub CargarProducto(prod As producto)
        Cls.Producto = prod
        txtCodigoProducto.Text = prod.cod_bar
        txtDescProd.Text = prod.descripcion
        txtCostoProducto.Text = prod.vCostoBruto.ToString("0.00")
        If prod.vIva > 0 Then cbxIvaProducto.SelectedValue = prod.vIva
        numCant.Focus()
    End Sub

    ''' <summary>
    ''' Searches by the code or, without one, by the description. One match is loaded; several
    ''' are offered in a list.
    ''' </summary>
    Private Sub btnBuscarProducto_Click(sender As Object, e As EventArgs) Handles btnBuscarProducto.Click
        ' The code takes precedence; the description is searched only when the code is empty.
        Dim texto = If(txtCodigoProducto.Text.Trim <> "", txtCodigoProducto.Text.Trim, txtDescProd.Text.Trim)
        Cls.FindProductosFiltros(texto)
        Select Case Cls.lstProducto.Count
            Case 0
                MessageBox.Show("No se encontraron productos.", "Atención")
            Case 1
                CargarProducto(Cls.lstProducto(0))
            Case Else
                ' Several matches skip the tab: the product picked goes straight to
                ' IngresarLineaProducto as a new line.
                Dim dlg As New DlgProducto(ClsVariablesSesion.Instancia, Cls.lstProducto, False, Nothing, Nothing, "", False, "")
                If dlg.ShowDialog = DialogResult.OK Then IngresarLineaProducto(dlg.Tag)
        End Select
    End Sub

    ''' <summary>
    ''' The product picked from the search list is entered through FrmIngresarOrdCompraLinea
    ''' (quantity, VAT and gross cost) and added as a new line.
    ''' </summary>
    Private Sub IngresarLineaProducto(prod As producto)
        Using frm As New FrmIngresarOrdCompraLinea(prod)
            If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' Clearing first drops any line in edit, so LineaAGrabar creates a new line instead of
            ' overwriting the edited one.
            LimpiarLinea()
            Dim linea = LineaAGrabar()
            linea.producto_id = prod.id
            linea.descripcion = prod.descripcion
            linea.cantidad = frm.nudCantidad
            linea.importe = frm.CostoProducto
            linea.iva = frm.IvaProducto
            LineaGrabada()
        End Using
    End Sub

    ''' <summary>Enter searches the product by its exact code.</summary>
    Private Sub txtCodigoProducto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigoProducto.KeyPress
        ' Enter first tries the exact code (second argument True). No match or several fall
        ' through to btnBuscarProducto, which searches the same code text without that argument.
        If e.KeyChar <> ChrW(Keys.Enter) Then Exit Sub
        e.Handled = True
        If txtCodigoProducto.Text.Trim = "" Then Exit Sub
        Cls.FindProductosFiltros(txtCodigoProducto.Text.Trim, True)
        If Cls.lstProducto.Count = 1 Then
            CargarProducto(Cls.lstProducto(0))
        Else
            btnBuscarProducto_Click(sender, e)
        End If
    End Sub

    Private Sub btnAgregarGasto_Click(sender As Object, e As EventArgs) Handles btnAgregarGasto.Click
        If Not Valido(Sub(a) cbxTelerik_Validating(cbxCentroCostos, a), Sub(a) cbxTelerik_Validating(cbxGasto, a), Sub(a) cbx_Validating(cbxSucursalGasto, a),
                      Sub(a) txtDescripcion_Validating(txtDescripcionGasto, a), Sub(a) txtImporte_Validating(txtImporteGasto, a), Sub(a) nudCantidad_Validating(nudCantGasto, a)) Then Exit Sub
        ' The line stores the cost center's entidad_id, not its id; cc is Nothing only when the
        ' selected id is not in lstCentroCostos, and then entidad_id stays 0.
        Dim cc = lstCentroCostos.Find(Function(c) c.id = CInt(cbxCentroCostos.SelectedValue))
        Dim linea = LineaAGrabar()
        linea.gasto_tipo_id = CInt(cbxGasto.SelectedValue)
        linea.entidad_id = If(cc Is Nothing, 0, cc.entidad_id)
        linea.sucursal_id = CInt(cbxSucursalGasto.SelectedValue)
        linea.descripcion = txtDescripcionGasto.Text.Trim
        linea.cantidad = nudCantGasto.Value
        linea.importe = CDec(txtImporteGasto.Text)
        linea.iva = CDec(cbxIvaGasto.SelectedValue)
        linea.vencimiento = dtpVencimientoGastos.Value.Date
        LineaGrabada()
    End Sub

    Private Sub btnCancelarGasto_Click(sender As Object, e As EventArgs) Handles btnCancelarGasto.Click
        LimpiarLinea()
    End Sub

    Private Sub btnAgregarServ_Click(sender As Object, e As EventArgs) Handles btnAgregarServ.Click
        If Not Valido(Sub(a) cbx_Validating(cbxServicio, a), Sub(a) txtDescripcion_Validating(txtDescripcionServ, a), Sub(a) txtImporte_Validating(txtImporteServ, a),
                      Sub(a) nudCantidad_Validating(nudCantServ, a)) Then Exit Sub
        Dim linea = LineaAGrabar()
        linea.servicio_id = CInt(cbxServicio.SelectedValue)
        linea.descripcion = txtDescripcionServ.Text.Trim
        linea.cantidad = nudCantServ.Value
        linea.importe = CDec(txtImporteServ.Text)
        linea.iva = CDec(cbxIvaServ.SelectedValue)
        LineaGrabada()
    End Sub

    Private Sub btnCancelarServ_Click(sender As Object, e As EventArgs) Handles btnCancelarServ.Click
        LimpiarLinea()
    End Sub

    Private Sub btnAgregarImp_Click(sender As Object, e As EventArgs) Handles btnAgregarImp.Click
        ' A tax line is a fixed amount: quantity 1, no VAT, with the tax's name as its
        ' description.
        If Not Valido(Sub(a) cbx_Validating(cbxImpuesto, a), Sub(a) txtImporte_Validating(txtImporteImp, a)) Then Exit Sub
        Dim linea = LineaAGrabar()
        linea.impuesto_id = CInt(cbxImpuesto.SelectedValue)
        linea.descripcion = cbxImpuesto.Text
        linea.cantidad = 1
        linea.importe = CDec(txtImporteImp.Text)
        linea.iva = 0
        LineaGrabada()
    End Sub

    Private Sub btnCancelarImp_Click(sender As Object, e As EventArgs) Handles btnCancelarImp.Click
        LimpiarLinea()
    End Sub

    ''' <summary>Enter moves to the next field of the line.</summary>
    Private Sub CamposLinea_KeyDown(sender As Object, e As KeyEventArgs) Handles cbxCentroCostos.KeyDown, cbxGasto.KeyDown, cbxImpuesto.KeyDown, cbxIvaGasto.KeyDown,
            cbxIvaServ.KeyDown, cbxServicio.KeyDown, cbxSucursalGasto.KeyDown, dtpVencimientoGastos.KeyDown, nudCantGasto.KeyDown, nudCantServ.KeyDown,
            txtDescripcionGasto.KeyDown, txtDescripcionServ.KeyDown, txtImporteGasto.KeyDown, txtImporteImp.KeyDown, txtImporteServ.KeyDown
        ' SuppressKeyPress keeps Enter from reaching the control. SelectNextControl goes forward
        ' through tab stops, into nested containers, and wraps at the end.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Me.SelectNextControl(CType(sender, Control), True, True, True, True)
        End If
    End Sub

    Private Sub Importes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporteGasto.KeyPress, txtImporteImp.KeyPress, txtImporteServ.KeyPress
        ' Each typed character is replaced by what FuncUtiles.contDecimal returns for it.
        e.KeyChar = FuncUtiles.contDecimal(sender, e.KeyChar, True, 2)
    End Sub

    ''' <summary>
    ''' Modify and delete need a selected line; the four bonus items also need a product line
    ''' (producto_id &gt; 0).
    ''' </summary>
    Private Sub cmsLineas_Opening(sender As Object, e As CancelEventArgs) Handles cmsLineas.Opening
        Dim linea = LineaSeleccionada()
        btnModificar.Enabled = linea IsNot Nothing
        btnEliminar.Enabled = linea IsNot Nothing
        Dim esProducto = linea IsNot Nothing AndAlso linea.producto_id > 0
        For Each b In {btnBonif1, btnBonif2, btnBonif3, btnBonif4}
            b.Enabled = esProducto
        Next
    End Sub

    ''' <summary>Puts the line back in its tab to change it.</summary>
    Private Sub btnModificar_Click(sender As Object, e As EventArgs) Handles btnModificar.Click
        ' The line's kind is decided in this order: tax, service, expense, and otherwise product.
        ' LimpiarLinea runs first and leaves lineaEnEdicion Nothing, so tbcLinea_Selecting lets
        ' the tab change.
        Dim linea = LineaSeleccionada()
        If linea Is Nothing Then Exit Sub
        LimpiarLinea()
        If linea.impuesto_id > 0 Then
            tbcLinea.SelectedTab = tbpImpuesto
            cbxImpuesto.SelectedValue = linea.impuesto_id
            txtImporteImp.Text = linea.importe.ToString("0.00")
        ElseIf linea.servicio_id > 0 Then
            tbcLinea.SelectedTab = tbpServicio
            cbxServicio.SelectedValue = linea.servicio_id
            txtDescripcionServ.Text = linea.descripcion
            txtImporteServ.Text = linea.importe.ToString("0.00")
            ' A NumericUpDown throws on a value below its Minimum, so the quantity is raised to
            ' it.
            nudCantServ.Value = Math.Max(nudCantServ.Minimum, linea.cantidad)
            cbxIvaServ.SelectedValue = linea.iva
        ElseIf linea.gasto_tipo_id > 0 Then
            tbcLinea.SelectedTab = tbpGasto
            ' The center is found back by entidad_id, and id > 0 skips the placeholder. The
            ' expense types load for that center before the line's type is selected, so that the
            ' type is in the list.
            Dim cc = lstCentroCostos.Find(Function(c) c.id > 0 AndAlso c.entidad_id = linea.entidad_id)
            cbxCentroCostos.SelectedValue = If(cc Is Nothing, 0, cc.id)
            cargaTiposGasto(If(cc Is Nothing, 0, cc.id))
            cbxGasto.SelectedValue = linea.gasto_tipo_id
            cbxSucursalGasto.SelectedValue = linea.sucursal_id
            txtDescripcionGasto.Text = linea.descripcion
            txtImporteGasto.Text = linea.importe.ToString("0.00")
            nudCantGasto.Value = Math.Max(nudCantGasto.Minimum, linea.cantidad)
            cbxIvaGasto.SelectedValue = linea.iva
            ' Dates at or below the picker's MinDate, such as an unset one, leave the picker as it
            ' is.
            If linea.vencimiento > dtpVencimientoGastos.MinDate Then dtpVencimientoGastos.Value = linea.vencimiento
        Else
            tbcLinea.SelectedTab = tbpMercaderia
            Cls.Producto = linea.Producto
            txtCodigoProducto.Text = Cls.Producto.cod_bar
            txtDescProd.Text = linea.descripcion
            txtCostoProducto.Text = linea.importe.ToString("0.00")
            numCant.Value = linea.cantidad
            cbxIvaProducto.SelectedValue = linea.iva
        End If
        ' Set once its tab is up: tbcLinea_Selecting keeps the tab while a line is being modified.
        lineaEnEdicion = linea
    End Sub

    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
        Dim linea = LineaSeleccionada()
        If linea Is Nothing Then Exit Sub
        ' A saved line is only marked "D" so that saving deletes it; an unsaved one just leaves
        ' the list. If it was being modified, the editor is cleared.
        If linea.id > 0 Then
            linea.EstadoFila = "D"
        Else
            Cls.Ordencompra.lst_OrdencompraLinea.Remove(linea)
        End If
        If linea Is lineaEnEdicion Then LimpiarLinea()
        MostrarLineas()
    End Sub

    ''' <summary>
    ''' Bonus n (a percentage) of the selected product line; 0 removes it.
    ''' </summary>
    Private Sub Bonificar(n As Integer)
        Dim linea = LineaSeleccionada()
        If linea Is Nothing Then Exit Sub
        Dim actual As Decimal = CallByName(linea, "bonif" & n, CallType.Get)
        Dim txt = InputBox("Bonificación " & n & " (%) de " & linea.descripcion & ":", "Bonificación", actual.ToString("0.##"))
        If txt = "" Then Exit Sub
        Dim valor As Decimal
        If Not Decimal.TryParse(txt, valor) OrElse valor < 0 OrElse valor >= 100 Then
            MessageBox.Show("Ingrese un porcentaje entre 0 y 100.", "Atención")
            Exit Sub
        End If
        CallByName(linea, "bonif" & n, CallType.Let, valor)
        ' A saved line is marked "U" so that the new bonus is saved.
        If linea.id > 0 Then linea.EstadoFila = "U"
        MostrarLineas()
    End Sub

    Private Sub btnBonif1_Click(sender As Object, e As EventArgs) Handles btnBonif1.Click
        Bonificar(1)
    End Sub

    Private Sub btnBonif2_Click(sender As Object, e As EventArgs) Handles btnBonif2.Click
        Bonificar(2)
    End Sub

    Private Sub btnBonif3_Click(sender As Object, e As EventArgs) Handles btnBonif3.Click
        Bonificar(3)
    End Sub

    Private Sub btnBonif4_Click(sender As Object, e As EventArgs) Handles btnBonif4.Click
        Bonificar(4)
    End Sub

    ''' <summary>Another line chosen while one is being modified drops that modification.</summary>
    Private Sub dgvOrdenCompraLinea_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOrdenCompraLinea.SelectionChanged
        ' Selecting any row other than the one in edit clears the editor without saving it.
        If lineaEnEdicion IsNot Nothing AndAlso LineaSeleccionada() IsNot lineaEnEdicion Then LimpiarLinea()
    End Sub

    ''' <summary>While a line is being modified the tab stays on it.</summary>
    Private Sub tbcLinea_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles tbcLinea.Selecting
        ' Cancelling Selecting keeps the user on the tab of the line being modified until it is
        ' saved or cleared.
        If lineaEnEdicion IsNot Nothing Then e.Cancel = True
    End Sub

#End Region

#Region "Cabecera"

    Private Sub lblValorTotal_Validating(sender As Object, e As CancelEventArgs) Handles lblValorTotal.Validating
        ' An order whose total is zero or negative is marked in error and cancels the validation.
        If Cls.Ordencompra.v_total <= 0 Then
            ErrorProvider1.SetError(lblValorTotal, "El total de la orden debe ser mayor que cero.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(lblValorTotal, Nothing)
        End If
    End Sub

    Private Sub cbxTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTipo.SelectedIndexChanged
        ' The order's tipo follows the combo as it changes.
        Cls.Ordencompra.tipo = cbxTipo.Text
    End Sub

    Private Sub chkSolicita_CheckedChanged(sender As Object, e As EventArgs) Handles chkSolicita.CheckedChanged
        ' Unchecking disables the combo and removes any error left on it.
        cbxSolicita.Enabled = chkSolicita.Checked
        If Not chkSolicita.Checked Then ErrorProvider1.SetError(cbxSolicita, Nothing)
    End Sub

    Private Sub chkCompra_CheckedChanged(sender As Object, e As EventArgs) Handles chkCompra.CheckedChanged
        cbxCompra.Enabled = chkCompra.Checked
        If Not chkCompra.Checked Then ErrorProvider1.SetError(cbxCompra, Nothing)
    End Sub

    Private Sub txtNroOrden_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNroOrden.KeyPress
        ' Only digits and control keys such as Backspace get through.
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub txtNroOrden_Leave(sender As Object, e As EventArgs) Handles txtNroOrden.Leave
        ' A number is padded to eight digits, so "42" becomes "00000042".
        If IsNumeric(txtNroOrden.Text) Then txtNroOrden.Text = CLng(txtNroOrden.Text).ToString("00000000")
    End Sub

    Private Sub txtNroOrden_Validating(sender As Object, e As CancelEventArgs) Handles txtNroOrden.Validating
        ' An empty number passes this check; only non-numeric text fails it.
        If txtNroOrden.Text.Trim <> "" AndAlso Not IsNumeric(txtNroOrden.Text) Then
            ErrorProvider1.SetError(txtNroOrden, "El número debe ser numérico.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtNroOrden, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Checks the type, both users and the lines, copies the header into the order, and saves it
    ''' within one transaction.
    ''' </summary>
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        If Not Valido(Sub(a) cbxTipo_Validating(cbxTipo, a), Sub(a) cbxUsuario_Validating(cbxSolicita, a), Sub(a) cbxUsuario_Validating(cbxCompra, a),
                      Sub(a) dgvOrdenCompraLinea_Validating(dgvOrdenCompraLinea, a)) Then Exit Sub
        With Cls.Ordencompra
            ' The type is copied only while its combo is shown; otherwise the order keeps the one
            ' it has.
            If cbxTipo.Visible Then .tipo = cbxTipo.Text
            .fecha_entrega = dtpVencimiento.Value.Date
            .observaciones = txtObservaciones.Text.Trim
            ' Unchecked, the requesting user is the session user.
            .usuario_id = If(chkSolicita.Checked, CInt(cbxSolicita.SelectedValue), ClsVariablesSesion.Instancia.Usuario.id)
            If chkCompra.Checked Then
                .usuario_compra_id = CInt(cbxCompra.SelectedValue)
                ' The purchase time is set only the first time a buyer is assigned, when it is
                ' still Date.MinValue.
                If .fechahora_compra = Date.MinValue Then .fechahora_compra = ClsMain.FechaHora
            Else
                .usuario_compra_id = 0
            End If
        End With
        ' A failure rolls back and leaves the form open with its data, so the user can save again.
        Cls.IniciarTrn()
        Try
            Cls.PersistirOrdenCompra()
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("Ha ocurrido un error al guardar la orden de compra." & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' The order's prefix and number are read after it is saved.
        MessageBox.Show("Se guardó la Orden de Compra " & Cls.Ordencompra.vPrefNro & ".", "Orden de Compra")
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        ' DialogResult Cancel tells the caller that nothing was saved from here.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

End Class
