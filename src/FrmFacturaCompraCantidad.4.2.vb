' Sets up the purchase invoice entry form, which also serves credit and debit notes, from system
' parameters, the session and the invoice held by `Cls`. The load handler binds the grids to their
' binding sources, then fills combos and date limits. It also decides which tabs to show, brings
' pending remitos or purchase order lines into the invoice, and negates amounts for credit notes
' before computing totals. An optional currency section stores the chosen `moneda` in
' `MonedaCarga`. That value drives the cost captions and whether the entry tabs are enabled. Two
' helpers turn typed cost strings into amounts using the rate in the text box or the currency's
' own conversion.
Imports modEntities
Imports modEntities.ClsEnumerados
Imports modFunciones
Imports modFunciones.FuncUtiles
Imports modPermisos

Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of steps matters here. Each tab's `Tag` is set and then overwritten by later
    ''' conditions, and `ArmarTabs` reads the final values near the end. Binding sources are
    ''' refilled after every operation that rebuilds the invoice lines, so the grids show the
    ''' current rows.
    ''' </summary>
    Private Sub FrmRegistracion_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        Dim decimales_permitidos_producto As Integer
        ' When the parameter is "NO", quantities are whole numbers. Otherwise the decimal places
        ' come from the numeric scale of `producto_cantidad.cantidad`. The spinner then steps by
        ' 0.25 (`Decimal(25,...,2)`) with a minimum of 0.01 (`Decimal(1,...,2)`).
        If parametro.GetValor("PRODUCTO CANTIDAD CON DECIMALES", "NO", "SI: si es sistema maneja cantidades de productos con decimales, NO: si solo maneja cantidades entera").Equals("NO") Then
            Me.numCant.DecimalPlaces = 0
        Else
            decimales_permitidos_producto = dbCOLUMNS.getNumericScale("producto_cantidad", "cantidad")
            Me.numCant.DecimalPlaces = decimales_permitidos_producto
            Me.numCant.Increment = New Decimal(25, 0, 0, False, 2)
            Me.numCant.Minimum = New Decimal(1, 0, 0, False, 2)
        End If
        ' A blank parameter falls back to one month. With a limit of 1 in mid-March, the earliest
        ' date is 1 February. In January, `DateSerial` rolls month 0 back to 1 December of the
        ' previous year.
        Dim mesLimiteEmision = parametro.GetValor("MESES LIMITE PARA COMPROBANTE", False)
        If mesLimiteEmision = "" Then
            mesLimiteEmision = 1
        End If
        ' The invoice date must fall between that first-of-month and today. The due date shares
        ' the lower bound but has no upper bound.
        dtpFecha.MinDate = DateSerial(ClsMain.FechaHoy.Year, ClsMain.FechaHoy.Month - mesLimiteEmision, 1)
        Me.dtpVencimiento.MinDate = DateSerial(ClsMain.FechaHoy.Year, ClsMain.FechaHoy.Month - mesLimiteEmision, 1)
        dtpFecha.MaxDate = ClsMain.FechaHoy

        Me.lblTotalBruto.Text = String.Format("{0:C2}", 0)
        Me.lblTotalFactura.Text = String.Format("{0:C2}", 0)
        Me.lblTotImpuestos.Text = String.Format("{0:C2}", 0)
        Me.lblTotIva.Text = String.Format("{0:C2}", 0)

        AdecuarSeccionMonedas()

        dgvLineas.DataSource = bgsLineas

        dgvFacturaImpuesto.DataSource = bgsFacturaImpuesto

        Dim lista_tipos As List(Of String)
        ' For reconciled invoices, the type list depends on the supplier's and the company's VAT
        ' conditions. The combo is bound to AFIP receipt codes (`codigo`). Other invoices get a
        ' fixed list of test types.
        If Cls.Factura.conciliado Then
            lista_tipos = factura.getTipoDeFactura(Cls.Proveedor.condicioniva, ClsVariablesSesion.Instancia.Empresa.condicion_iva, False, False, False, True)
            With cbxTipo
                .Visible = True
                .DataSource = afip_tablas.GetListaComprobantesCompra(Cls.Factura.tipo_factura, lista_tipos)
                .ValueMember = "codigo"
                .DisplayMember = "descripcion"
            End With
        Else
            cbxTipo.DataSource = ClsEnumerados.Instancia.lst_FacturaTipoCompraPrueba

        End If

        ' Every tab starts with the value `Cls.debe_cargarse(True, True)`. Later checks replace it
        ' with `(False, False)` when the tab has nothing to offer, such as expenses-only mode or
        ' an empty rubro list.
        tabProducto.Tag = Cls.debe_cargarse(True, True)
        tabServicio.Tag = Cls.debe_cargarse(True, True)
        tabGasto.Tag = Cls.debe_cargarse(True, True)
        tabRemito.Tag = Cls.debe_cargarse(True, True)
        tabCheque.Tag = Cls.debe_cargarse(True, True)

        If soloGastos Then
            tabProducto.Tag = Cls.debe_cargarse(False, False)
        End If

        With Cls.Factura
            Me.txtCotizacion.Text = .vCotizacionAdic

            If ClsEnumerados.Instancia.lst_Rubro.Count = 0 Then tabProducto.Tag = Cls.debe_cargarse(False, False)

            With cbxServicio
                .ValueMember = "id"
                .DisplayMember = "descripcion"
                ' `tipoServicio` becomes "CREDITO" or "DEBITO" only for credit and debit notes;
                ' otherwise it keeps its prior value. Services are kept when their `tipo` contains
                ' it and they apply to "PROVEEDOR", sorted by description. An empty result hides
                ' the service tab.
                If Cls.Factura.tipo_factura = "NC COMPRA" Then tipoServicio = "CREDITO"
                If Cls.Factura.tipo_factura = "ND COMPRA" Then tipoServicio = "DEBITO"
                Dim listaServicios = ClsEnumerados.Instancia.lstServicio.FindAll(Function(x) x.tipo.Contains(tipoServicio) And x.aplicable.Contains("PROVEEDOR")).OrderBy(Function(x) x.descripcion).ToList
                .DataSource = listaServicios
                If listaServicios.Count = 0 Then tabServicio.Tag = Cls.debe_cargarse(False, False)
            End With

            RemoveHandler cbxTipo.SelectedIndexChanged, AddressOf cbxGasto_SelectedIndexChanged

            If ClsEnumerados.Instancia.lstCentroCostos.Count <> 0 Then

                ' A placeholder with `entidad_id` 0 is prepended and preselected, so a selected
                ' value of 0 means no cost center was chosen. With no cost centers at all, the
                ' combo is hidden.
                With cbxCentroCosto
                    Dim list = New List(Of centro_costo)
                    Dim c0 = New centro_costo()
                    c0.entidad_id = 0
                    c0.nombre = "(Centro de Costos)"
                    list.Add(c0)
                    list.AddRange(ClsEnumerados.Instancia.lstCentroCostos.OrderBy(Function(c) c.nombre).ToList())
                    .ValueMember = "entidad_id"
                    .DisplayMember = "nombre"
                    .DataSource = list
                    .SelectedValue = 0
                End With
            Else
                cbxCentroCosto.Visible = False
            End If
            ' The expense combo's handler is attached and then called once directly with `Nothing`
            ' arguments. This processes the initial selection without waiting for a user change.
            AddHandler cbxGasto.SelectedIndexChanged, AddressOf cbxGasto_SelectedIndexChanged
            cbxGasto_SelectedIndexChanged(Nothing, Nothing)

            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
            ' Tax rows whose `EstadoFila` is "D" are left out of the grid.
            bgsFacturaImpuesto.DataSource = Cls.Factura.lst_FacturaImpuesto.Where(Function(fe) fe.EstadoFila <> "D").ToList

            InicializarComboBoxIva()

            ' The due-date checkbox is ticked only when `vencimiento` differs from the "1900-01-01
            ' 00:00:00" value and `vCheckVencimientoAdic` is set.
            If .vencimiento <> "1900-01-01 00:00:00" AndAlso .vCheckVencimientoAdic Then
                Me.chkVencimiento.Checked = True
            Else
                Me.chkVencimiento.Checked = False
            End If

            gbxComprobante.Text = Cls.Factura.v_TipoComprobante
            ' The cheque tab is enabled only for "ND COMPRA". The remito tab is always switched
            ' off here.
            Dim quitarRemito = (Cls.Factura.tipo_factura = "ND COMPRA")
            tabCheque.Tag = Cls.debe_cargarse(quitarRemito, quitarRemito)


            tabRemito.Tag = Cls.debe_cargarse(False, False)


            ' An existing type is restored through the AFIP lookup for reconciled invoices, and by
            ' text for test invoices.
            If .tipo <> "" Then
                If .conciliado Then
                    cbxTipo.SelectedItem = afip_tablas.GetComprobanteCompra(Cls.Factura)
                Else
                    cbxTipo.Text = .tipo
                End If

            End If
            'si es prueba no se muestra la seccion factura extra

            If Not .conciliado Then
                ' Test invoices lock the VAT combos, add " (PRUEBA)" to the title, and hide the
                ' extra section and the VAT and bonus columns. The unit price and bonus headers
                ' are shortened.
                cbxIvaProducto.Enabled = False
                cbxIvaConcepto.Enabled = False
                cbxIvaGasto.Enabled = False
                Me.Text += " (PRUEBA)"
                gbxFacturaExtra.Visible = False

                CostoSIVA.Visible = False
                vSubtotal.HeaderText = "P.U."
                colBonifPosta.Visible = False
                colBonificacion.HeaderText = "Bonif."
                vMontoIvaPeso.Visible = False
            Else


                ' A reconciled invoice that is not `v_real` gets a title marker from a parameter
                ' that defaults to "*". If the parameter is blank, " (OTRA)" is used instead.
                Dim strMarc As String = modEntities.parametro.GetValor("MARCA COMPROBANTE AZUL", "*", "Marca (caracter) para indicar que un comprobante es azul.", ClsEnumerados.Acceso.Sistema, "SISTEMA")
                If Not .v_real Then
                    If strMarc <> "" Then
                        Me.Text += " " & strMarc
                    Else
                        Me.Text += " (OTRA)"
                    End If
                End If
            End If
            ' With pending remitos and type A, X or B, the user chooses whether prices include
            ' VAT. That answer is stored in `chkConIva` and passed to `CargarRemitoEnFactura`. The
            ' lines are rebound because that call changes the invoice lines.
            If Cls.lstRemito.Count > 0 Then
                If ((Cls.Factura.tipo = "A" OrElse cbxTipo.Text = "X") OrElse (cbxTipo.Text = "B")) Then
                    If MessageBox.Show("¿Desea cargar la Factura con IVA INCLUÍDO?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        chkConIva.Checked = True
                    Else
                        chkConIva.Checked = False
                    End If
                End If

                Cls.CargarRemitoEnFactura(CargarServiocCompraMercaderia, Agrupa, chkConIva.Checked)

                bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)

                ErrorProvider1.SetError(btnAgregarProducto, Nothing)
                lblInfo.Visible = False
            End If

            ' Loading purchase order lines changes both lines and taxes, so both binding sources
            ' are refreshed.
            If Cls.lstOrdenCompraLinea.Any Then
                Cls.CargarOrdenEnFactura()


                bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
                bgsFacturaImpuesto.DataSource = Cls.Factura.lst_FacturaImpuesto.Where(Function(fe) fe.EstadoFila <> "D").ToList

                ErrorProvider1.SetError(btnAgregarProducto, Nothing)

            End If

            ' For credit notes, the line price, the bonus, each price entry and every tax amount
            ' (including "D" rows) are negated in place, so 100 becomes -100. The title is
            ' replaced with "NOTA DE CRÉDITO".
            If Cls.Factura.tipo_factura.ToUpper = "NC COMPRA" Then
                With Cls.Factura

                    Me.Text = "NOTA DE CRÉDITO"
                    If .conciliado Then
                        cbxTipo.SelectedValue = afip_tablas.GetCodigoComprobante(Cls.Factura)

                    Else

                        cbxTipo.Text = Cls.NotaCredito.tipo
                    End If

                    For Each l In .lst_FacturaLinea
                        For Each p In l.lst_Factura_Linea_Precio
                            p.importe = p.importe * -1
                        Next
                        l.precio *= -1
                        l.bonificacion *= -1
                    Next
                    For Each i In Cls.Factura.lst_FacturaImpuesto
                        i.importe = i.importe * -1
                    Next

                End With

                bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)

            ElseIf Cls.Factura.tipo_factura.ToUpper = "ND COMPRA" Then
                Me.Text = "NOTA DE DÉBITO"

                If .conciliado Then
                    cbxTipo.SelectedValue = afip_tablas.GetCodigoComprobante(Cls.Factura)
                Else

                    cbxTipo.Text = Cls.NotaCredito.tipo
                End If
            End If

            ' Taxes are rebound again so orders show the tax list as it stands after the
            ' credit-note step.
            If Cls.lstOrdenCompraLinea.Any Then

                bgsFacturaImpuesto.DataSource = Cls.Factura.lst_FacturaImpuesto.Where(Function(fe) fe.EstadoFila <> "D").ToList

            End If

            ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)


            ' The expense tab opens when order-loaded lines include one with `gasto_tipo_id` > 0
            ' and no product.
            Dim esOrden = Cls.lstOrdenCompraLinea.Any AndAlso Cls.Factura.lst_FacturaLinea.Exists(Function(x) x.gasto_tipo_id > 0 And x.producto_id = 0)
            If esOrden Then Me.tabOpciones.SelectedTab = Me.tabGasto
            Me.ActualizarTotalesFactura()

            Me.cbxBonif.SelectedValue = "Porcentaje"

            ' Updating costs is offered only when the configuration allows it and the invoice is
            ' real. Credit and debit notes also hide it, together with partial save. Enabled state
            ' follows visibility, and the user's permission is applied afterwards.
            Me.chkActualizarCosto.Visible = cfg_Configuracion.Param_ACTUALIZA_COSTOS_FACTURA AndAlso Cls.Factura.vRealAdic
            If {"NC COMPRA", "ND COMPRA"}.Contains(Cls.Factura.tipo_factura.ToUpper) Then
                Me.chkActualizarCosto.Visible = False
                btnGuardarParcial.Visible = False
            End If


            Me.chkActualizarCosto.Enabled = Me.chkActualizarCosto.Visible
            pbxAutorizarActualizarCostos.Visible = Me.chkActualizarCosto.Visible
            Dim tienePermisosParaActualizarCosto = ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario,
                                                            "ACTUALIZAR COSTOS DESDE FACTURA COMPRA", False, "",
                                                            "Creado dinamicamente, agregar descripcion")

            Me.HabilitarActualizarCostos(tienePermisosParaActualizarCosto)

            Me.ActiveControl = Me.txtComprobante1
            txtComprobante1.Focus()
        End With

        ' The bonus type is either "Porcentaje", shown as "%", or "Importe", shown as "$".
        Dim liTipoBonif As New List(Of FuncUtiles.datoCadena)
        liTipoBonif.Add(New FuncUtiles.datoCadena("Porcentaje", "%"))
        liTipoBonif.Add(New FuncUtiles.datoCadena("Importe", "$"))
        With cbxBonif
            .DisplayMember = "valor"
            .ValueMember = "id"
            .DataSource = liTipoBonif

        End With
        sucursal.SetComboBox(cbxSucursalGasto, False, False, True)

        dtpVencimientoGastos.Value = Cls.FirstDay(Date.MinValue)
        Me.AdecuarTextoCostos()
        ' Partial invoices restore the "prices include VAT" choice saved with them.
        If Cls.Factura.vFacturaParcialAdic = 1 Then Me.chkConIva.Checked = Cls.Factura.vFacturaConIVAAdic
        Me.rbtnBonif.Checked = True
        Me.rbtnSubTotal_CheckedChanged(Nothing, Nothing)

        Me.actualizarCostosAnteriores()

        ' Each format string adds a digit count to "C" or "N"; for example, `decPrecio` = 4 gives
        ' "C4".
        CostoSIVA.DefaultCellStyle.Format = "C" & decPrecio
        vSubtotal.DefaultCellStyle.Format = "C" & decPrecio
        colBonifPosta.DefaultCellStyle.Format = "C" & decBonif
        colBonificacion.DefaultCellStyle.Format = "C" & decBonif
        vMontoIvaPeso.DefaultCellStyle.Format = "N" & decIVA
        colSubtotal.DefaultCellStyle.Format = "C" & decPrecio

        ' New credit notes and invoices warn that they will stay pending until the matching
        ' outgoing or incoming remito is loaded. Other types hide the label.
        lblInfo.ForeColor = Drawing.Color.Red
        If Cls.Factura.tipo_factura = "NC COMPRA" Then
            lblInfo.Text = "IMPORTANTE: Una vez que guarde la NC, la misma quedará pendiente" + vbCrLf + "para que cargue su Remito de Egreso correspondiente."
        ElseIf Cls.Factura.tipo_factura = "COMPRA" Then
            lblInfo.Text = "IMPORTANTE: Una vez que guarde la Factura, la misma quedará pendiente" + vbCrLf + "para que cargue su Remito de Ingreso correspondiente."
        Else
            lblInfo.Visible = False
        End If

        MensajeAvisoRemitoPendiente()

        GridFinder1.Grilla = dgvLineas

    End Sub
    ''' <summary>
    ''' Clears the product entry fields and drops the line being edited (`Cls.FacturaLinea`). It
    ''' also leaves edit mode, so the button reverts to its "Agregar" icon and tooltip. `Maximum` is
    ''' set before `Value` so the value 1 is always within range.
    ''' </summary>
    Private Sub LimpiarProducto()
        txtDescProd.Text = ""
        txtCodigoProducto.Text = ""
        numCant.Maximum = 999999
        numCant.Value = 1

        txtBonifProd.Text = ""
        txtCostoProducto.Text = ""
        txtSubTotal.Text = ""
        Cls.FacturaLinea = Nothing
        modificar = False

        txtDescProd.Select()
        ToolTip1.SetToolTip(Me.btnAgregarProducto, "Agregar")
        btnAgregarProducto.Image = My.Resources.add
        txtCodigoProducto.Focus()

    End Sub


    ''' <summary>
    ''' Currencies are offered only when the configuration enables rates for purchase invoices and
    ''' more than one currency exists. Each menu item carries its `moneda` in `Tag` for the click
    ''' handler. Partial invoices restore the saved currency. `HabilitarCarga` runs in either case
    ''' to set whether the tabs are enabled.
    ''' </summary>
    Private Sub AdecuarSeccionMonedas()

        Me.cmsMonedas.Items.Clear()
        If cfg_Configuracion.Param_USA_COTIZACION_FACTURA_COMPRA AndAlso ClsEnumerados.Instancia.lst_Moneda.Count > 1 Then

            For Each mon In ClsEnumerados.Instancia.lst_Moneda
                Dim it = New System.Windows.Forms.ToolStripMenuItem
                it.Text = mon.simbolo
                it.Tag = mon
                AddHandler it.Click, AddressOf btnUnaMoneda_Click
                cmsMonedas.Items.Add(it)
            Next

            Me.HabilitarIndicarCotizacion()

            If esParcial Then
                Me.MonedaCarga = Cls.Factura.vMonedaCargaAdic
                Me.AdecuarTextoCostos()
            End If
        Else
            pnlMoneda.Visible = False
        End If
        Me.HabilitarCarga()

    End Sub
    Private Sub btnMoneda_Click(sender As System.Object, e As System.EventArgs) Handles btnMoneda.Click
        cmsMonedas.Show(btnMoneda, New Point(btnMoneda.Width, btnMoneda.Height))
    End Sub
    Private Sub btnUnaMoneda_Click(sender As System.Object, e As System.EventArgs)
        ' `Tag` is checked to be a `moneda` before it is assigned. Captions and enablement are
        ' refreshed either way.
        If sender.tag.GetType Is GetType(moneda) Then Me.MonedaCarga = sender.tag
        Me.AdecuarTextoCostos()
        HabilitarCarga()
    End Sub
    ''' <summary>
    ''' The symbol defaults to "$" until a currency with `id` &gt; 0 is chosen. Cost captions switch
    ''' between VAT-included and net wording according to `chkConIva`.
    ''' </summary>
    Private Sub AdecuarTextoCostos()
        Dim simb As String = "$"
        If MonedaCarga.id > 0 Then
            Me.btnMoneda.Text = MonedaCarga.simbolo
            simb = MonedaCarga.simbolo

        End If
        If MonedaCarga.id <> 1 Then
            Me.lblCotiz.Text = "Cotiz:"
        Else
            Me.lblCotiz.Text = "Cotiz. Dolar:"
        End If
        If chkConIva.Checked Then
            Me.lblTitCostoProd.Text = String.Format("Costo c/Iva: {0}", simb).Trim()
            Me.lblTitCostoConc.Text = String.Format("Importe c/Iva: {0}", simb).Trim()
            Me.lblTitCostoGasto.Text = String.Format("Importe c/Iva: {0}", simb).Trim()
        Else
            Me.lblTitCostoProd.Text = String.Format("Costo Bruto: {0}", simb).Trim()
            Me.lblTitCostoConc.Text = String.Format("Importe s/Iva: {0}", simb).Trim()
            Me.lblTitCostoGasto.Text = String.Format("Importe s/Iva: {0}", simb).Trim()
        End If
    End Sub
    Private Sub txtCotizacion_TextChanged(sender As Object, e As System.EventArgs) Handles txtCotizacion.TextChanged
        Me.HabilitarCarga()
    End Sub

    ''' <summary>
    ''' With the currency panel shown, the tabs are enabled only once a currency is chosen and
    ''' either its `id` is 1 or the rate is numeric and not zero. For example, `id` 2 with rate "0"
    ''' keeps them disabled. Focus goes to the currency button when none is chosen, unless the rate
    ''' box has focus; otherwise it goes to the rate box.
    ''' </summary>
    Private Sub HabilitarCarga()
        If pnlMoneda.Visible Then
            If MonedaCarga.id > 0 AndAlso (MonedaCarga.id = 1 OrElse (IsNumeric(txtCotizacion.Text) AndAlso CDec(txtCotizacion.Text) <> 0)) Then
                tabOpciones.Enabled = True
            Else
                tabOpciones.Enabled = False
            End If
            If MonedaCarga.id = 0 Then
                If Not txtCotizacion.Focused Then btnMoneda.Select()
            Else
                txtCotizacion.Focus()
                txtCotizacion.Select()
            End If
        Else
            tabOpciones.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' The currency and rate can be changed only while the invoice has no lines outside "D" state.
    ''' </summary>
    Private Sub HabilitarIndicarCotizacion()
        pnlMoneda.Enabled = Not Cls.Factura.lst_FacturaLinea.Exists(Function(x) x.EstadoFila <> "D")
    End Sub

    Private Sub txtCotizacion_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtCotizacion.KeyPress
        ' `contDecimal` filters each key so the rate accepts a decimal value with at most 2
        ' decimals.
        e.KeyChar = contDecimal(sender, e.KeyChar, False, 2)

    End Sub

    Private Sub txtCotizacion_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtCotizacion.KeyDown
        If e.KeyCode = Keys.Enter Then
            tabOpciones.Select()
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 for non-numeric input. When the rate box is visible with a number and the currency
    ''' `id` is not 1, the cost goes through `moneda.Cotizar` with that typed rate; otherwise it is
    ''' returned as typed.
    ''' </summary>
    Private Function getCostoCotizacionUsuario(ByVal strCosto As String) As Decimal
        Dim costoNuevo As Decimal

        If IsNumeric(strCosto) Then
            If (txtCotizacion.Visible AndAlso IsNumeric(txtCotizacion.Text)) Then
                If MonedaCarga.id = 1 Then
                    costoNuevo = CDec(strCosto)
                Else
                    costoNuevo = moneda.Cotizar(strCosto, CDec(txtCotizacion.Text))
                End If
            Else
                costoNuevo = CDec(strCosto)
            End If

        Else
            costoNuevo = 0
        End If
        Return costoNuevo
    End Function

    ''' <summary>
    ''' Unlike the user variant, this ignores the text box. Currency `id` 0 or 1 returns the cost
    ''' unchanged, and any other currency converts through `MonedaCarga.CotizarDePeso`.
    ''' </summary>
    Private Function getCostoCotizacionSistema(ByVal strCosto As String) As Decimal
        Dim costoNuevo As Decimal
        If IsNumeric(strCosto) Then
            If (MonedaCarga.id = 1 Or MonedaCarga.id = 0) Then
                costoNuevo = CDec(strCosto)
            Else
                costoNuevo = MonedaCarga.CotizarDePeso(strCosto)
            End If

        Else
            costoNuevo = 0
        End If
        Return costoNuevo
    End Function


End Class
