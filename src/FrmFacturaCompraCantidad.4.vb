' Sets up the purchase invoice, credit note and debit note entry form and handles the currency
' used to enter costs. The Load handler reads company parameters and session lists to configure
' quantity decimals, the allowed date range, voucher types and the enabled tabs. It binds the line
' and tax grids to the invoice held in Cls, merges in any pending delivery notes or purchase order
' lines, and flips signs for credit notes. The currency section decides whether cost entry is
' allowed: tabOpciones stays disabled until a currency and, when needed, a non-zero exchange rate
' are set. Typed costs are then converted with the selected MonedaCarga.
Imports modEntities
Imports modEntidad
Imports modFunciones
Imports modFunciones.FuncUtiles
Imports modPermisos
Imports modEstilos
Imports Telerik.ReportViewer.WinForms.CommandBarButtons
Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters here. Binding sources get their data before the grids' columns are used.
    ''' Delivery notes and orders are merged before the credit note sign flip, so their lines are
    ''' negated too. ArmarTabs runs only after every tab Tag has its final value.
    ''' </summary>
    Private Sub FrmRegistracion_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        ClsColumnasUsuario.Activar(dgvLineas, Name)

        Dim Decimales As Integer
        ' When the parameter is "NO", quantities are whole numbers. Otherwise the spinner takes
        ' its decimal places from the scale of the cantidad column in producto_cantidad, steps by
        ' 0.25 and allows values down to 0.01.
        If parametro.GetValor("PRODUCTO CANTIDAD CON DECIMALES", "NO", "SI: si es sistema maneja cantidades de productos con decimales, NO: si solo maneja cantidades entera").Equals("NO") Then
            numCant.DecimalPlaces = 0
        Else
            Decimales = dbCOLUMNS.getNumericScale("producto_cantidad", "cantidad")
            numCant.DecimalPlaces = Decimales
            numCant.Increment = New Decimal(0.25)
            numCant.Minimum = New Decimal(0.01)
        End If

        ' An empty parameter value falls back to one month. The string is converted implicitly
        ' when it is subtracted from the month number.
        Dim MesesMaxPorCarga As String = parametro.GetValor("MESES LIMITE PARA COMPROBANTE", False)
        If MesesMaxPorCarga = "" Then
            MesesMaxPorCarga = "1"
        End If

        ' DateSerial rolls a zero or negative month back into the previous year. For example, in
        ' month 1 with a limit of 1 it gets month 0, which gives the first day of December of the
        ' previous year.
        dtpFecha.MinDate = DateSerial(ClsMain.FechaHoy.Year, ClsMain.FechaHoy.Month - MesesMaxPorCarga, 1)
        dtpVencimiento.MinDate = DateSerial(ClsMain.FechaHoy.Year, ClsMain.FechaHoy.Month - MesesMaxPorCarga, 1)
        dtpFecha.MaxDate = ClsMain.FechaHoy

        lblTotalBruto.Text = String.Format("{0:C2}", 0)
        lblTotalFactura.Text = String.Format("{0:C2}", 0)
        lblTotImpuestos.Text = String.Format("{0:C2}", 0)
        lblTotIva.Text = String.Format("{0:C2}", 0)

        AdecuarSeccionMonedas()

        ' Mono maps a grid's columns only when its BindingSource already holds the table (or the item type).
        bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
        dgvLineas.DataSource = bgsLineas
        dgvFacturaImpuesto.DataSource = bgsFacturaImpuesto

        ' Reconciled invoices choose from the AFIP purchase voucher list, filtered by the
        ' supplier's and the company's IVA conditions. Other invoices use the fixed test type
        ' list.
        If Cls.Factura.conciliado Then
            Dim lstTipoFactura As List(Of String) = factura.getTipoDeFactura(Cls.Proveedor.condicioniva, ClsVariablesSesion.Instancia.Empresa.condicion_iva, False, False, False, True, False)
            If cfg_Configuracion.Param_REGISTRA_FACTURA_COMPRA_EXPORTACION Then
                lstTipoFactura.Add("E") 'exportacion a otro pais
            End If
            cbxTipo.Visible = True
            With cbxTipo
                .DataSource = afip_tablas.GetListaComprobantesCompra(Cls.Factura.tipo_factura, lstTipoFactura)
                .ValueMember = "codigo"
                .DisplayMember = "descripcion"
            End With
        Else
            cbxTipo.DataSource = ClsEnumerados.Instancia.lst_FacturaTipoCompraPrueba
        End If

        ' Each Tag holds a Cls(...) value that ArmarTabs reads later. All five start enabled, and
        ' the checks below switch them off when there is nothing to load.
        tabProducto.Tag = Cls(True, True)
        tabServicio.Tag = Cls(True, True)
        tabGasto.Tag = Cls(True, True)
        tabRemito.Tag = Cls(True, True)
        tabCheque.Tag = Cls(True, True)

        If soloGastos Then
            tabProducto.Tag = Cls(False, False)
        End If

        With Cls.Factura
            txtCotizacion.Text = .vCotizacionAdic
        End With

        ' With no rubros there is no way to classify products, so the product tab is disabled.
        If ClsEnumerados.Instancia.lst_Rubro.Count = 0 Then
            tabProducto.Tag = Cls(False, False)
        End If

        With cbxServicio
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            ' Credit and debit notes narrow the service list to services whose tipo contains
            ' CREDITO or DEBITO. Services must also apply to suppliers, and the tab is disabled if
            ' none match.
            If Cls.Factura.tipo_factura = "NC COMPRA" Then
                tipoServicio = "CREDITO"
            End If
            If Cls.Factura.tipo_factura = "ND COMPRA" Then
                tipoServicio = "DEBITO"
            End If
            Dim lstServicio As List(Of servicio) = ClsEnumerados.Instancia.lstServicio _
                .FindAll(Function(x) x.tipo.Contains(tipoServicio) And x.aplicable.Contains("PROVEEDOR")) _
                .OrderBy(Function(x) x.descripcion).ToList
            .DataSource = lstServicio
            If lstServicio.Count = 0 Then
                tabServicio.Tag = Cls(False, False)
            End If
        End With

        RemoveHandler cbxTipo.SelectedIndexChanged, AddressOf cbxGasto_SelectedIndexChanged
        With cbxCentroCosto
            If ClsEnumerados.Instancia.lstCentroCostos.Count <> 0 Then
                Dim listaAux As New List(Of centro_costo)
                ' A placeholder with entidad_id 0 heads the list, so selecting value 0 shows no
                ' cost center chosen.
                listaAux.Add(New centro_costo With {.entidad_id = 0, .nombre = "(Centro de Costos)"})
                listaAux.AddRange(ClsEnumerados.Instancia.lstCentroCostos.OrderBy(Function(c) c.nombre).ToList)
                .ValueMember = "entidad_id"
                .DisplayMember = "nombre"
                .DataSource = listaAux
                .SelectedValue = 0
            Else
                cbxCentroCosto.Visible = False
            End If
        End With
        AddHandler cbxGasto.SelectedIndexChanged, AddressOf cbxGasto_SelectedIndexChanged
        ' Called directly so the gasto-dependent controls match the initial selection before any
        ' user change.
        cbxGasto_SelectedIndexChanged(Nothing, Nothing)
        bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
        ' Rows whose EstadoFila is "D" are excluded so deleted taxes are not shown.
        bgsFacturaImpuesto.DataSource = Cls.Factura.lst_FacturaImpuesto _
                                .Where(Function(fe) (fe.EstadoFila <> "D")).ToList

        'cargo ivas de linea de precio archivo
        InicializarComboBoxIva()

        dgvLineas.Columns(CostoSIVA.Index).Visible = False

        With Cls.Factura
            ' The due date checkbox is ticked only when the due date differs from the default
            ' sentinel value and the invoice flag for it is set.
            If .vencimiento <> "1900-01-01 00:00:00" AndAlso .vCheckVencimientoAdic Then
                chkVencimiento.Checked = True
            Else
                chkVencimiento.Checked = False
            End If
        End With

        gbxComprobante.Text = Cls.Factura.v_TipoComprobante
        ' The cheque tab is enabled only for debit notes, and the delivery note tab is always
        ' disabled here.
        tabCheque.Tag = Cls(Cls.Factura.tipo_factura = "ND COMPRA", Cls.Factura.tipo_factura = "ND COMPRA")
        tabRemito.Tag = Cls(False, False)
        'relleno los datos
        With Cls.Factura
            If .tipo <> "" Then
                ' For reconciled invoices the matching voucher object is selected so the type
                ' agrees with the AFIP list bound above. Otherwise the type is set by its text.
                If .conciliado Then
                    'elijo dentro de la lista de tipos de comprobantes, para que matchee el tipo para la carga sea o sin retencion de ganancias
                    cbxTipo.SelectedItem = afip_tablas.GetComprobanteCompra(Cls.Factura)
                Else
                    cbxTipo.Text = .tipo
                End If
            End If
            If Not .conciliado Then
                'antes se realizaba una comparación por el código '0' de marcado de trabajo. Ahora ya no lo uso porque creo que ya no manipulamos comprobantes
                'falsos y reales. Para eso no existen los parciales.
                'correccion Unitaria 29-04: se deshabilitaban estos controles incluso cuando estabamos abriendo un parcial, que si los tenia habilitado
                cbxIvaProducto.Enabled = False
                cbxIvaConcepto.Enabled = False
                cbxIvaGasto.Enabled = False

                'se debe adecuar el manejo de precios 
                Text += " (PRUEBA)"

                gbxFacturaExtra.Visible = False

                CostoSIVA.Visible = False
                vSubtotal.HeaderText = "P.U."
                colBonifPosta.Visible = False
                colBonificacion.HeaderText = "Bonif."
                vMontoIvaPeso.Visible = False
                colSubtotalConIva.Visible = False
            Else
                Dim vMarcaComprobanteAzul As String = parametro.GetValor("MARCA COMPROBANTE AZUL", "*", "Marca (caracter) para indicar que un comprobante es azul.",
                                       ClsEnumerados.Acceso.EMPRESA)
                ' Reconciled invoices that are not real get the configured marker in the title, or
                ' "(OTRA)" when the marker is empty.
                If Not .v_real Then
                    If vMarcaComprobanteAzul <> "" Then
                        Text += " " & vMarcaComprobanteAzul
                    Else
                        Text += " (OTRA)"
                    End If
                End If
            End If

            ' When pending delivery notes exist, their lines are copied into the invoice. For
            ' letters A, X and B the user first chooses whether the prices include IVA, and that
            ' choice is passed to the load.
            If Cls.lstRemito.Count > 0 Then
                'EN ESTA FUNCION SE CARGA EL REMITO DE FONDO
                Dim letrafac = GetLetraTipoFactura(.conciliado)
                'Aca va un mensaje desplegandole la pregunta de si la factura es con iva o sin iva de origen tal cual como esta parametrizado el remito
                If letrafac = "A" Or letrafac = "X" Or letrafac = "B" Then
                    If MessageBox.Show("¿Desea cargar la Factura con IVA INCLUÍDO?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        chkConIva.Checked = True
                    Else
                        chkConIva.Checked = False
                    End If
                End If
                Cls.CargarRemitoEnFactura(CargarServiocCompraMercaderia, Agrupa, chkConIva.Checked)

                ' The grid is rebound so the merged lines appear. The add-product error and the
                ' pending-note warning are cleared because lines now exist.
                bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
                dgvLineas_DataBindingComplete(dgvLineas, Nothing) ' Mono raises none when the source's list changes
                ErrorProvider1.SetError(btnAgregarProducto, Nothing)
                lblInfo.Visible = False
            End If

            ' Purchase order lines are merged the same way. Taxes are rebound because loading the
            ' order can change the tax list.
            If Cls.lstOrdenCompraLinea.Any Then
                Cls.CargarOrdenEnFactura()
                bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
                dgvLineas_DataBindingComplete(dgvLineas, Nothing)
                bgsFacturaImpuesto.DataSource = Cls.Factura.lst_FacturaImpuesto _
                                .Where(Function(fe) (fe.EstadoFila <> "D")).ToList

                ErrorProvider1.SetError(btnAgregarProducto, Nothing)

            End If
        End With

        If Cls.Factura.tipo_factura.ToUpper() = "NC COMPRA" Then
            With Cls.Factura
                Me.Text = "NOTA DE CRÉDITO"
                If .conciliado Then
                    cbxTipo.SelectedValue = afip_tablas.GetCodigoComprobante(Cls.Factura)
                Else
                    cbxTipo.Text = Cls.NotaCredito.tipo
                End If

                ' Credit notes store amounts as negatives. Every line price, its price breakdown
                ' amounts, its bonificación and every tax amount are multiplied by -1. For
                ' example, a price of 100 becomes -100.
                For Each det As factura_linea In .lst_FacturaLinea
                    For Each pre As factura_linea_precio In det.lst_Factura_Linea_Precio
                        With pre
                            pre.importe = .importe * -1
                        End With
                    Next

                    With det
                        .precio = .precio * -1
                        .bonificacion = .bonificacion * -1
                    End With
                Next
                For Each impep As factura_impuesto In Cls.Factura.lst_FacturaImpuesto
                    With impep
                        impep.importe = .importe * -1
                    End With
                Next

            End With
            ' Rebinding shows the negated amounts in the grid.
            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)

        ElseIf Cls.Factura.tipo_factura.ToUpper() = "ND COMPRA" Then

            Me.Text = "NOTA DE DÉBITO"
            With Cls.Factura
                If .conciliado Then
                    cbxTipo.SelectedValue = afip_tablas.GetCodigoComprobante(Cls.Factura)
                Else
                    cbxTipo.Text = Cls.NotaCredito.tipo
                End If
            End With
        End If

        'adecuando controles de la seccion de remito
        If Cls.lstOrdenCompraLinea.Any Then
            bgsFacturaImpuesto.DataSource = Cls.Factura.lst_FacturaImpuesto _
                                                .Where(Function(fe) (fe.EstadoFila <> "D")).ToList

        End If

        ' Builds the tab strip from the five Tag values settled above.
        ArmarTabs(tabProducto.Tag, tabServicio.Tag, tabGasto.Tag, tabCheque.Tag, tabRemito.Tag)

        'adecua la pantalla segun los tabs habilitados que hay para esta empresa/sucursal

        'se esta cargando remitos pendientes con cantidades que estan como adicionales en la orden campariada
        'se adecua la carga para obviar las cantidades para tal situacion que se dan cuando hay un adicional en la 

        If Cls.lstOrdenCompraLinea.Any Then
            ' When the order contributed expense lines without a product, the expense tab is shown
            ' first.
            If Cls.Factura.lst_FacturaLinea.Exists(Function(x) x.gasto_tipo_id > 0 And x.producto_id = 0) Then
                tabOpciones.SelectedTab = tabGasto
            End If
        End If

        ActualizarTotalesFactura()

        cbxBonif.SelectedValue = "Porcentaje"

        ' Cost updating is offered only when the configuration allows it and the invoice is
        ' flagged real. Notes then hide it, together with partial save and payment detail.
        chkActualizarCosto.Visible = cfg_Configuracion.Param_ACTUALIZA_COSTOS_FACTURA AndAlso
                                        Cls.Factura.vRealAdic

        If {"NC COMPRA", "ND COMPRA"}.Contains(Cls.Factura.tipo_factura.ToUpper) Then
            chkActualizarCosto.Visible = False
            btnGuardarParcial.Visible = False
            lklDetallarPago.Visible = False
        End If

        ValidarDetallePagos()

        ' Keeps Enabled in step with Visible before the permission check below decides the final
        ' state.
        If chkActualizarCosto.Enabled <> chkActualizarCosto.Visible Then chkActualizarCosto.Enabled = chkActualizarCosto.Visible

        pbxAutorizarActualizarCostos.Visible = chkActualizarCosto.Visible

        Dim EstaAutorizado As Boolean = ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "ACTUALIZAR COSTOS DESDE FACTURA COMPRA")
        HabilitarActualizarCostos(EstaAutorizado)

        ActiveControl = txtComprobante1
        txtComprobante1.Focus()

        ' Bonificación can be entered as a percentage or as an amount. The combo shows "%" or "$"
        ' and its value is "Porcentaje" or "Importe".
        Dim lstBonif As New List(Of datoCadena)
        lstBonif.Add(New datoCadena("Porcentaje", "%"))
        lstBonif.Add(New datoCadena("Importe", "$"))
        With cbxBonif
            .DisplayMember = "valor"
            .ValueMember = "id"
            .DataSource = lstBonif
        End With

        With cbxSucursalGasto
            sucursal.SetComboBox(cbxSucursalGasto, , , True)
        End With
        dtpVencimientoGastos.Value = Cls.FirstDay()

        AdecuarTextoCostos()


        ' A partial invoice restores the with-IVA choice it was saved with.
        If Cls.Factura.vFacturaParcialAdic = 1 Then
            'si es parcial estimea el estado del con IVA
            chkConIva.Checked = Cls.Factura.vFacturaConIVAAdic
        End If

        ' The handler is called directly so the controls match the default bonificación mode.
        rbtnBonif.Checked = True
        rbtnSubTotal_CheckedChanged(Nothing, Nothing)

        actualizarCostosAnteriores()
        'esto es para que el cambiar el precio en el dgv me lo deje en dos decimales y no me borre decimales
        CostoSIVA.DefaultCellStyle.Format = "C" & decPrecio
        vSubtotal.DefaultCellStyle.Format = "C" & decPrecio
        colBonifPosta.DefaultCellStyle.Format = "C" & decBonif
        colBonificacion.DefaultCellStyle.Format = "C" & decBonif
        vMontoIvaPeso.DefaultCellStyle.Format = "N" & decIVA

        colSubtotal.DefaultCellStyle.Format = "C" & decPrecio
        colSubtotalConIva.DefaultCellStyle.Format = "C" & decPrecio

        lblInfo.ForeColor = Color.Red
        ' Only credit notes and purchase invoices show the reminder that a matching outgoing or
        ' incoming delivery note must be loaded afterwards.
        If Cls.Factura.tipo_factura = "NC COMPRA" Then
            lblInfo.Text = "IMPORTANTE: Una vez que guarde la NC, la misma quedará pendiente" & vbNewLine &
                "para que cargue su Remito de Egreso correspondiente."
        ElseIf Cls.Factura.tipo_factura = "COMPRA" Then
            lblInfo.Text = "IMPORTANTE: Una vez que guarde la Factura, la misma quedará pendiente" & vbNewLine &
                "para que cargue su Remito de Ingreso correspondiente."
        Else
            lblInfo.Visible = False
        End If
        MensajeAvisoRemitoPendiente()

        GridFinder1.Grilla = dgvLineas
    End Sub
    ''' <summary>
    ''' Clears the product entry fields and drops the line being edited. It resets modificar and
    ''' restores the button to "add" mode, and the quantity goes back to 1 with the maximum reset.
    ''' </summary>
    Private Sub LimpiarProducto()
        txtDescProd.Text = ""
        txtCodigoProducto.Text = "" 'EL CODIGO
        numCant.Maximum = 999999
        numCant.Value = 1
        txtBonifProd.Text = ""
        txtCostoProducto.Text = ""
        txtSubTotal.Text = ""
        Cls.FacturaLinea = Nothing
        modificar = False
        txtDescProd.Select()
        ToolTip1.SetToolTip(btnAgregarProducto, "Agregar")
        btnAgregarProducto.Image = My.Resources.add
        txtCodigoProducto.Focus()
    End Sub

    ''' <summary>
    ''' The currency menu is built only when exchange rates are enabled for purchase invoices and
    ''' there is more than one currency. Otherwise the currency panel is hidden. Each menu item
    ''' carries its moneda in Tag for btnUnaMoneda_Click, and HabilitarCarga always runs last.
    ''' </summary>
    Private Sub AdecuarSeccionMonedas()
        'se le agrega a la moneda principal sólo si se trabaja en monedas extrangeras
        cmsMonedas.Items.Clear()
        If cfg_Configuracion.Param_USA_COTIZACION_FACTURA_COMPRA AndAlso ClsEnumerados.Instancia.lst_Moneda.Count > 1 Then
            For Each mon As moneda In ClsEnumerados.Instancia.lst_Moneda
                Dim itemMoneda As New ToolStripMenuItem
                With itemMoneda
                    .Text = mon.simbolo
                    .Tag = mon
                    AddHandler .Click, AddressOf btnUnaMoneda_Click
                    cmsMonedas.Items.Add(itemMoneda)
                End With
            Next
            ' The currency panel is locked as soon as a non-deleted line exists, so lines cannot
            ' be entered in mixed currencies.
            HabilitarIndicarCotizacion()
            ' A partial invoice reopens with the currency it was loaded in.
            If esParcial Then
                MonedaCarga = Cls.Factura.vMonedaCargaAdic
                AdecuarTextoCostos()
            End If
        Else
            pnlMoneda.Visible = False
        End If
        HabilitarCarga()
    End Sub

    Private Sub btnMoneda_Click(sender As Object, e As EventArgs) Handles btnMoneda.Click
        ' Opens the currency menu at the button's lower right corner.
        cmsMonedas.Show(btnMoneda, New Point(btnMoneda.Width, btnMoneda.Height))
    End Sub

    Private Sub btnUnaMoneda_Click(sender As Object, e As EventArgs)
        ' Tag is read late-bound. Only a moneda in Tag changes MonedaCarga, but the labels and the
        ' enabled state are refreshed either way.
        If sender.tag.GetType Is GetType(moneda) Then
            MonedaCarga = CType(sender.tag, moneda)
        End If
        AdecuarTextoCostos()
        HabilitarCarga()
    End Sub

    ''' <summary>
    ''' The symbol defaults to "$" while no currency is chosen (id 0). The cost labels switch
    ''' between with-IVA and without-IVA wording according to chkConIva.
    ''' </summary>
    Private Sub AdecuarTextoCostos()
        Dim mondesc As String = "$"
        If MonedaCarga.id > 0 Then
            btnMoneda.Text = MonedaCarga.simbolo
            mondesc = MonedaCarga.simbolo
        End If
        If MonedaCarga.id = 1 Then
            lblCotiz.Text = "Cotiz. Dolar:"
        Else
            lblCotiz.Text = "Cotiz:"
        End If
        If chkConIva.Checked Then
            lblTitCostoProd.Text = String.Format("Costo c/Iva: {0}", mondesc).Trim
            lblTitCostoConc.Text = String.Format("Importe c/Iva: {0}", mondesc).Trim
            lblTitCostoGasto.Text = String.Format("Importe c/Iva: {0}", mondesc).Trim
        Else
            lblTitCostoProd.Text = String.Format("Costo Bruto: {0}", mondesc).Trim
            lblTitCostoConc.Text = String.Format("Importe s/Iva: {0}", mondesc).Trim
            lblTitCostoGasto.Text = String.Format("Importe s/Iva: {0}", mondesc).Trim
        End If
    End Sub

    Private Sub txtCotizacion_TextChanged(sender As Object, e As EventArgs) Handles txtCotizacion.TextChanged
        HabilitarCarga()
    End Sub

    ''' <summary>
    ''' With the currency panel shown, entry is allowed only when a currency is chosen and either it
    ''' is id 1 or the rate is numeric and non-zero. And binds tighter than Or here. For example,
    ''' currency 2 with a rate of "0" keeps the tabs disabled and moves focus to the rate box. With
    ''' no currency, focus goes to the currency button unless the user is typing a rate.
    ''' </summary>
    Private Sub HabilitarCarga()
        If pnlMoneda.Visible Then
            If MonedaCarga.id > 0 AndAlso (MonedaCarga.id = 1 OrElse IsNumeric(txtCotizacion.Text) AndAlso CDec(txtCotizacion.Text) <> 0) Then
                tabOpciones.Enabled = True
            Else
                tabOpciones.Enabled = False
                If MonedaCarga.id = 0 Then
                    If Not txtCotizacion.Focused Then btnMoneda.Select()
                Else
                    txtCotizacion.Focus()
                    txtCotizacion.Select()
                End If
            End If
        Else
            tabOpciones.Enabled = True
        End If
    End Sub

    Private Sub HabilitarIndicarCotizacion()
        ' The currency can be changed only while every line is marked deleted or there are no
        ' lines.
        pnlMoneda.Enabled = Not Cls.Factura.lst_FacturaLinea.Exists(Function(x) x.EstadoFila <> "D")
    End Sub

    Private Sub txtCotizacion_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCotizacion.KeyPress
        ' contDecimal returns the character to keep, limiting the rate box to decimal input.
        e.KeyChar = contDecimal(sender, e.KeyChar)
    End Sub

    Private Sub txtCotizacion_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCotizacion.KeyDown
        ' Enter moves from the rate box to the tabs.
        If e.KeyCode = Keys.Enter Then
            tabOpciones.Select()
        End If
    End Sub


    ''' <summary>
    ''' Converts a typed cost using the rate the user entered. Non-numeric input gives 0. Currency
    ''' id 1, a hidden rate box or a non-numeric rate return the value unchanged. Otherwise
    ''' moneda.Cotizar applies the typed rate.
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
    ''' Converts a cost using the currency's own rate through CotizarDePeso, not the typed one. Ids
    ''' 0 and 1 return the value unchanged, and non-numeric input gives 0.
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
