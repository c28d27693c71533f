' FrmRegistracionProv: the constructors that FrmAutorizarOrdenesCompraNuevo and FrmRemitosProveedor
' call, MostrarPestanias and SinPintar, ModificarImporte, and the start, colours, confirm and cancel
' of the screen. They follow FrmRegistracionProv_2015 (the same screen under its older name),
' which has its own.
Imports modEntities

Partial Public Class FrmRegistracionProv

    ''' <summary>A voucher of the supplier; cajaChica shows the cash payment and keeps only the expense lines.</summary>
    Public Sub New(Prov As proveedor, Comunic As comunicacion, Conciliado As Boolean, cajaChica As Boolean, pertenece As String)
        InitializeComponent()
        InicializarCampos()
        gbxFormaPago.Visible = cajaChica
        ' nombreForm was already copied from Name inside InicializarCampos, so it keeps the
        ' designer's name while Name takes the variant.
        Name = If(cajaChica, "FrmGastosCajaChica", "FrmGastos")
        lklDetallarPago.Visible = Not cajaChica
        perteneceGasto = pertenece
        Cls.Proveedor = Prov
        Cls.Factura.tipo_factura = "COMPRA"
        ' With Comunic Nothing, the communication line keeps whatever ClsCom was created with.
        If Comunic IsNot Nothing Then ClsCom.Comunicacion_linea.Comunicacion = Comunic
        Cls.Factura.conciliado = Conciliado
        Cls.Factura.v_real = True
        ' The colour panels are only hidden at Load, not disabled, so Load's pnlColor_Click still
        ' applies green or red from Conciliado.
        permitirColores = False
        ' A cash-box voucher loses the goods, concept and service tabs, leaving the expense tab
        ' and any others.
        If cajaChica Then
            tbcLineas.TabPages.Remove(tbpMercaderia)
            tbcLineas.TabPages.Remove(tbpConcepto)
            tbcLineas.TabPages.Remove(tbpServicio)
        End If
    End Sub

    ''' <summary>The invoice of a purchase order: goods for BIENES DE CAMBIO, expenses otherwise.</summary>
    Public Sub New(OrdenCompra As ordencompra, conciliado As Boolean, cajaChica As Boolean, Real As Boolean)
        InitializeComponent()
        InicializarCampos()
        Cls.OrdenCompra = OrdenCompra
        gbxFormaPago.Visible = cajaChica
        If cajaChica Then Name = "FrmGastosCajaChica"
        lklDetallarPago.Visible = Not cajaChica
        Cls.Proveedor = OrdenCompra.Proveedor
        permitirColores = False
        With Cls.Factura
            .tipo_factura = "COMPRA"
            .conciliado = conciliado
            .v_real = Real
        End With
        ' With Real False, azul is set and red and green are disabled, so pnlColor_Click ignores
        ' them and only blue can be chosen.
        azul = Not Real
        If Not Real Then
            pnlRojo.Enabled = False
            pnlVerde.Enabled = False
        End If
        ' The comparison is exact. Any other tipo, including an empty one, takes the expense
        ' branch.
        If OrdenCompra.tipo = "BIENES DE CAMBIO" Then
            tbcLineas.TabPages.Remove(tbpGasto)
            tbcLineas.TabPages.Remove(tbpConcepto)
            tbcLineas.TabPages.Remove(tbpServicio)
        Else
            tbcLineas.TabPages.Remove(tbpMercaderia)
            tbcLineas.TabPages.Remove(tbpConcepto)
            tbcLineas.TabPages.Remove(tbpServicio)
            Name = "FrmGastos"
        End If
    End Sub

    ''' <summary>The credit note of remitos sent back to the supplier (as FrmRegistracionProv_2015 does with one); their lines are loaded at Load.</summary>
    Public Sub New(proveedor As proveedor, ListaRemito As List(Of remito), conciliado As Boolean, permitirCambiarColor As Boolean, agrupado As Boolean)
        InitializeComponent()
        InicializarCampos()
        Cls.Proveedor = proveedor
        ' ListaRemito must not be Nothing, because Load reads its Count.
        Cls.lstRemitos = ListaRemito
        Agrupa = agrupado
        Cls.Factura.tipo_factura = "NC COMPRA"
        ' Unlike the other two constructors, the caller decides whether the colour panels are
        ' shown.
        permitirColores = permitirCambiarColor
        Cls.Factura.conciliado = conciliado
        Cls.Factura.v_real = True
    End Sub

    Private Sub InicializarCampos()
        ' Name is captured here, before any constructor changes it.
        nombreForm = Name
        Cls = New ClsFacturas
        bgsLineas = New BindingSource
        bgsFacturaExtra = New BindingSource
        bgsFacturaImpueso = New BindingSource
        ClsCom = New modComunicacion.ClsComunicacion
        ClsServ = New modServicios.ClsServicios
        bkpTabs = New List(Of TabPage)
        ClsV = New ClsVarios
        ' While guardar stays True, confirming persists the voucher. When it is False,
        ' btnConfirmar closes with OK without saving.
        guardar = True
        permitirColores = True
        min = 26
        max = 110
    End Sub

    ''' <summary>Keeps only the tabs named in the list (tab name without "tbp", any case, comma separated).</summary>
    Public Sub MostrarPestanias(pestanias As String)
        strPestanias = pestanias
        ' Example: "Gasto, servicio" gives {"GASTO","SERVICIO"}. Tab tbpGasto drops "tbp" to
        ' "Gasto", becomes "GASTO" and is kept.
        Dim nombres = pestanias.Split(","c).Select(Function(p) p.Trim.ToUpper).ToList
        ' The tabs are copied to a list first, so removing them inside the loop does not disturb
        ' the iteration.
        For Each tab As TabPage In tbcLineas.TabPages.Cast(Of TabPage).ToList
            If Not nombres.Contains(tab.Name.Substring(3).ToUpper) Then
                ' Only tabs still present are stored. Tabs removed by a constructor never reach
                ' bkpTabs, and a second call cannot add the same tab twice.
                bkpTabs.Add(tab)
                tbcLineas.TabPages.Remove(tab)
            End If
        Next
    End Sub

    ''' <summary>The grid keeps its own colours: choosing a colour panel no longer repaints it.</summary>
    Public Sub SinPintar()
        ' Only the repaint in pnlColor_Click is skipped. conciliado and v_real still change with
        ' each click.
        sinPintarColor = True
    End Sub

    Private Sub FrmRegistracionProv_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        ' Every constructor sets Cls.Proveedor. Load reads it throughout.
        ClsServ.Proveedor = Cls.Proveedor
        With Cls.Factura
            .Entidad = Cls.Proveedor.Entidad
            .entidad_id = Cls.Proveedor.entidad_id
            .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
        End With
        Dim meses = parametro.GetValor("MESES LIMITE PARA COMPROBANTE", False)
        ' A non-numeric parameter falls back to one month.
        If Not IsNumeric(meses) Then meses = 1
        If Cls.Factura.id = 0 Then
            ' For a new voucher, the earliest date is the first day of the month meses back. With
            ' today in March and meses 2, MinDate is 1 January. DateSerial rolls a month below 1
            ' into the previous year.
            dtpFecha.MinDate = DateSerial(ClsMain.FechaHoy.Year, ClsMain.FechaHoy.Month - meses, 1)
            dtpVencimiento.MinDate = dtpFecha.MinDate
        End If
        ' The grid's default colours are captured before any colour panel repaints it.
        ' colorFactura starts as the default foreground.
        colFore = dgvLineas.DefaultCellStyle.ForeColor
        colBack = dgvLineas.DefaultCellStyle.BackColor
        colSelFore = dgvLineas.DefaultCellStyle.SelectionForeColor
        colSelBack = dgvLineas.DefaultCellStyle.SelectionBackColor
        colorFactura = colFore
        colorSelFactura = colSelFore
        ' Only the designer's columns are shown. Bound properties add none.
        dgvLineas.AutoGenerateColumns = False
        dgvFacturaExtra.AutoGenerateColumns = False
        dgvFacturaImpuesto.AutoGenerateColumns = False
        ' Mono maps a grid's columns only when it is bound, so each source holds its table or item type first.
        bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
        bgsFacturaExtra.DataSource = GetType(factura_extra)
        bgsFacturaImpueso.DataSource = GetType(factura_impuesto)
        dgvLineas.DataSource = bgsLineas
        dgvFacturaExtra.DataSource = bgsFacturaExtra
        dgvFacturaImpuesto.DataSource = bgsFacturaImpueso
        With Cls.Proveedor
            lbaRazonSocial.Text = .razon_social
            lbaLegajo.Text = .legajo
            lbaCuit.Text = .Entidad.cuil
            lbaTitular.Text = .Entidad.AyN
            ' The balance is the supplier's current account as of Cls.LastDay.
            lbaCuentaCte.Text = "al " & Cls.LastDay & " " & .CuentaCte(Cls.LastDay)
        End With
        Dim tipoServicio = TipoServicioDe(Cls.Factura.tipo_factura)
        With cbxServicio
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            ' For a tipo_factura that TipoServicioDe does not know, tipoServicio is "".
            ' Contains("") is True for any string, so the type test then passes every service.
            .DataSource = ClsEnumerados.Instancia.lstServicio.FindAll(Function(x) x.tipo.Contains(tipoServicio) And (x.aplicable.Contains("PROVEEDOR") Or x.aplicable.Contains("TITULAR")))
        End With
        With cbxGasto
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            ' The order and credit-note constructors never set perteneceGasto, so those screens
            ' list the GASTOS GENERALES expense types.
            Dim pert = If(String.IsNullOrEmpty(perteneceGasto), "GASTOS GENERALES", perteneceGasto)
            .DataSource = ClsEnumerados.Instancia.lst_Gasto_tipo.Where(Function(gt) gt.pertenece = pert).OrderBy(Function(gt) gt.descripcion).ToList
        End With
        With cbxCentroCostos
            .ValueMember = "entidad_id"
            .DisplayMember = "nombre"
            .DataSource = ClsEnumerados.Instancia.lstCentroCostos.OrderBy(Function(cc) cc.nombre).ToList
        End With
        With cbxSucursalGasto
            .ValueMember = "id"
            .DisplayMember = "nombre"
            .DataSource = ClsEnumerados.Instancia.lst_Sucursal.Where(Function(s) s.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
            ' The branch is selected after the DataSource is set, so it matches an item of the
            ' list.
            .SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
        End With
        With cbxFormaPago
            .DisplayMember = "nombre"
            .ValueMember = "id"
            .DataSource = Cls.FormasdePagoProv.FindAll(Function(x) x.moneda_id = 1 And x.tipo.ToUpper = "EFECTIVO")
        End With
        cbxIva.DataSource = ClsEnumerados.Instancia.get_lst_iva_credito(True)
        cbxIvaConcepto.DataSource = ClsEnumerados.Instancia.get_lst_iva_credito(True)
        cbxIvaGasto.DataSource = ClsEnumerados.Instancia.get_lst_iva_credito(True)
        dtpVencimientoGastos.Value = Cls.FirstDay
        ' Disabled panels show grey. For an order with Real False, red and green appear grey.
        pnlVerde.BackColor = If(pnlVerde.Enabled, Color.LightGreen, Color.Gray)
        pnlAzul.BackColor = If(pnlAzul.Enabled, Color.DodgerBlue, Color.Gray)
        pnlRojo.BackColor = If(pnlRojo.Enabled, Color.Red, Color.Gray)
        ' Hidden panels stay Enabled, so the pnlColor_Click calls below still act on them.
        If Not permitirColores Then
            pnlVerde.Visible = False
            pnlAzul.Visible = False
            pnlRojo.Visible = False
        End If
        ' Remitos handed over become the invoice lines.
        If Cls.lstRemitos.Count > 0 Then Cls.CargarRemitoEnFactura(Agrupa)
        ' CargarFactura rebinds the lines after the remitos were loaded, so the grid shows them.
        ' It must precede the colour choice, which repaints the bound grid and reloads cbxTipo.
        CargarFactura()
        ' Blue arises only from the order constructor with Real False. Otherwise conciliado picks
        ' green, and red is the fallback.
        If azul Then
            pnlColor_Click(pnlAzul, Nothing)
        ElseIf Cls.Factura.conciliado Then
            pnlColor_Click(pnlVerde, Nothing)
        Else
            pnlColor_Click(pnlRojo, Nothing)
        End If
        cbxTipo.Select()
    End Sub

    Private Shared Function TipoServicioDe(tipoFactura As String) As String
        Select Case tipoFactura
            Case "COMPRA" : Return "FACTURA"
            Case "NC COMPRA" : Return "CREDITO"
            Case "ND COMPRA" : Return "DEBITO"
        End Select
        ' NC COMPRA gives CREDITO. Any type not listed gives "".
        Return ""
    End Function

    ''' <summary>Green = conciliated, red = test, blue = conciliated without real accounting (azul).</summary>
    Private Sub pnlColor_Click(sender As Object, e As EventArgs) Handles pnlAzul.Click, pnlRojo.Click, pnlVerde.Click
        Dim pnl As Panel = CType(sender, Panel)
        ' Clicks on a disabled panel leave the voucher unchanged.
        If Not pnl.Enabled Then Return
        ' Green gives conciliado True and v_real True. Red gives conciliado False and v_real True.
        ' Blue gives conciliado True and v_real False.
        azul = pnl Is pnlAzul
        Cls.Factura.conciliado = pnl IsNot pnlRojo
        Cls.Factura.v_real = Not azul
        For Each p In {pnlVerde, pnlAzul, pnlRojo}
            p.BorderStyle = If(p Is pnl, BorderStyle.Fixed3D, BorderStyle.None)
        Next
        ' Choosing blue checks chkSinDeuda. Switching to another colour later does not uncheck it.
        If azul Then chkSinDeuda.Checked = True
        If Not sinPintarColor Then
            gbxComprobante.BackColor = pnl.BackColor
            colorFactura = If(pnl Is pnlRojo, Color.DarkRed, If(azul, Color.DarkBlue, Color.DarkGreen))
            colorSelFactura = colorFactura
            ' The handler is called directly so the new colorFactura reaches the grid at once.
            dgvLineas_SelectionChanged(Nothing, Nothing)
        End If
        ' This runs even under SinPintar, because the type list depends on conciliado.
        AdecuarFacturaConciliado()
    End Sub

    Private Sub AdecuarFacturaConciliado()
        ' The current type is read before the list is replaced, so it can be restored afterwards.
        Dim tipoActual = Cls.Factura.tipo
        If Cls.Factura.conciliado Then
            Dim lstTipo = factura.getTipoDeFactura(Cls.Proveedor.condicioniva, ClsVariablesSesion.Instancia.Empresa.condicion_iva, False, False, False, True, False)
            With cbxTipo
                .DataSource = afip_tablas.GetListaComprobantesCompra(Cls.Factura.tipo_factura, lstTipo)
                .ValueMember = "codigo"
                .DisplayMember = "descripcion"
            End With
            ' For a new voucher tipo is "", and the combo keeps whatever the new list selects.
            If tipoActual <> "" Then cbxTipo.SelectedItem = afip_tablas.GetComprobanteCompra(Cls.Factura)
        Else
            cbxTipo.DataSource = ClsEnumerados.Instancia.lst_FacturaTipoCompraPrueba
            ' Test types are plain text and are matched by Text.
            If tipoActual <> "" Then cbxTipo.Text = tipoActual
        End If
        ' VAT choices and the VAT exclusion apply only to conciliated vouchers.
        cbxIva.Enabled = Cls.Factura.conciliado
        cbxIvaConcepto.Enabled = Cls.Factura.conciliado
        cbxIvaGasto.Enabled = Cls.Factura.conciliado
        chkExcluirIva.Enabled = Cls.Factura.conciliado
    End Sub

    Private Sub CargarFactura()
        With Cls.Factura
            gbxComprobante.Text = .v_TipoComprobante
            ' "0001-00001234" splits into "0001" and "00001234". A number without "-" leaves both
            ' boxes untouched, and anything after a second "-" is dropped.
            If .nro_factura.Contains("-") Then
                txtComprobante1.Text = .nro_factura.Split("-"c)(0)
                txtComprobante2.Text = .nro_factura.Split("-"c)(1)
            End If
            ' A date earlier than MinDate is not assigned, since the picker rejects values below
            ' it. A new voucher keeps the picker's own date.
            If .id > 0 AndAlso .fecha >= dtpFecha.MinDate Then dtpFecha.Value = .fecha
            ' 1900-01-01 marks a voucher with no due date, and btnConfirmar writes the same
            ' marker.
            chkVencimiento.Checked = .vencimiento <> CDate("1900-01-01 00:00:00")
            If chkVencimiento.Checked AndAlso .vencimiento >= dtpVencimiento.MinDate Then dtpVencimiento.Value = .vencimiento
            dtpVencimiento.Enabled = chkVencimiento.Checked
            txtObservaciones.Text = .observacion
            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
            ' The totals row is added after binding, since binding replaces the rows.
            Cls.AgragarFilaTotales(dgvLineas)
            dgvLineas_DataBindingComplete(dgvLineas, Nothing) ' Mono raises none when the source's list changes
            ' FindAll returns a new list, so the grids show a filtered copy without lines marked
            ' "D". The items themselves are shared.
            bgsFacturaExtra.DataSource = .lst_FacturaExtra.FindAll(Function(x) x.EstadoFila <> "D")
            bgsFacturaImpueso.DataSource = .lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
        End With
    End Sub

    ''' <summary>
    ''' The price of a line in one currency (handed over in the grid's Tag): the amount typed in
    ''' replaces it, a new price joins the line, and the grid shows it.
    ''' </summary>
    Private Sub ModificarImporte(sender As Object, e As EventArgs)
        ' The clicked control's Tag carries the price. A control without a Tag does nothing.
        Dim fp As factura_linea_precio = CType(sender, Control).Tag
        If fp Is Nothing Then Return
        Dim resp = InputBox("Importe en " & fp.Moneda.nombre & ":", "Modificar importe", CStr(fp.importe))
        ' Cancel returns "", and non-numeric text is ignored, so the amount is unchanged.
        If resp = "" OrElse Not IsNumeric(resp) Then Return
        fp.importe = CDec(resp)
        ' A price not yet in the current line's list is marked "N" and added. A stored one (id
        ' above 0) is marked "U". An unsaved one already listed keeps its mark.
        If Not Cls.FacturaLinea.lst_Factura_Linea_Precio.Contains(fp) Then
            fp.EstadoFila = "N"c
            Cls.FacturaLinea.lst_Factura_Linea_Precio.Add(fp)
        ElseIf fp.id > 0 Then
            fp.EstadoFila = "U"c
        End If
        ' The current position is passed so the same row stays current after rebuilding.
        bgsLineas.DataSource = Cls.ActualizarSource(dgvLineas, fp, bgsLineas.Position)
        dgvLineas_DataBindingComplete(dgvLineas, Nothing)
    End Sub

    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        ErrorProvider1.Clear()
        ' ValidateChildren runs handlers such as gbxBulto_Validating. Any cancel stops the
        ' confirm.
        If Not ValidateChildren() Then Return
        With Cls.Factura
            ' The fields are written before the checks below, so a failed check still leaves them
            ' in Cls.Factura. Empty boxes give "-".
            .nro_factura = txtComprobante1.Text.Trim & "-" & txtComprobante2.Text.Trim
            .fecha = dtpFecha.Value.Date
            .vencimiento = If(chkVencimiento.Checked, dtpVencimiento.Value.Date, CDate("1900-01-01 00:00:00"))
            .observacion = txtObservaciones.Text
            ' A conciliated voucher stores the tax item's "TIPO" value. A test voucher stores the
            ' combo text.
            If .conciliado AndAlso TypeOf cbxTipo.SelectedItem Is afip_tablas Then
                .tipo = CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO")
            Else
                .tipo = cbxTipo.Text
            End If
        End With
        If txtComprobante1.Text.Trim = "" OrElse txtComprobante2.Text.Trim = "" Then
            ErrorProvider1.SetError(txtComprobante2, "Ingrese el número de comprobante")
            Return
        End If
        If Not Cls.Factura.lst_FacturaLinea.Exists(Function(fl) fl.EstadoFila <> "D") Then
            ErrorProvider1.SetError(dgvLineas, "Ingrese al menos una línea")
            Return
        End If
        ' This runs after nro_factura is set, so the duplicate check sees the number just typed.
        If Not Cls.NroFacturaValido() Then
            ErrorProvider1.SetError(txtComprobante2, "El comprobante ya está registrado para este proveedor")
            Return
        End If
        ' Without guardar, the caller receives OK and the filled Cls without any negation or
        ' saving.
        If Not guardar Then
            DialogResult = DialogResult.OK
            Close()
            Return
        End If
        ' A credit note stores its amounts negative, as PersistirNotaCredDeb does with its extras
        ' and taxes.
        If Cls.Factura.tipo_factura = "NC COMPRA" Then
            For Each fl In Cls.Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
                ' 100 becomes -100, and -100 stays as it is. A failed save followed by a second
                ' confirm therefore does not flip signs back. Deleted lines are skipped.
                If fl.precio > 0 Then fl.precio = -fl.precio
                For Each flp In fl.lst_Factura_Linea_Precio
                    If flp.importe > 0 Then flp.importe = -flp.importe
                Next
            Next
        End If
        ' Lines entered with only a price entry take their price and currency from it.
        Cls.AdecuarPreciosDeLineas()
        ' Both persist paths run inside this transaction, which is either committed or rolled
        ' back.
        Cls.IniciarTrn()
        Try
            If Cls.Factura.tipo_factura = "NC COMPRA" OrElse Cls.Factura.tipo_factura = "ND COMPRA" Then
                Cls.PersistirNotaCredDeb(azul, chkExcluirIva.Checked)
            Else
                ' A payment form is passed only when its group is visible, which happens only for
                ' cash-box vouchers.
                Cls.PersistirFacturaCompra(azul, If(gbxFormaPago.Visible, CType(cbxFormaPago.SelectedItem, forma_pago), Nothing), chkExcluirIva.Checked)
            End If
            Cls.getTrn.Commit()
        Catch ex As Exception
            ' After a rollback the form stays open with its in-memory changes, so the user can
            ' retry.
            Cls.getTrn.Rollback()
            MessageBox.Show("No se pudo registrar el comprobante: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>The price of the current line in the chosen column passes to another currency, same amount.</summary>
    Private Sub btnCambiarMoneda_Click(sender As Object, e As EventArgs) Handles btnCambiarMoneda.Click
        If Cls.FacturaLinea Is Nothing OrElse Cls.FacturaLinea.lst_Factura_Linea_Precio.Count = 0 Then Return
        ' The default is the line's first price.
        Dim fp = Cls.FacturaLinea.lst_Factura_Linea_Precio.First
        If dgvLineas.CurrentCell IsNot Nothing AndAlso TypeOf dgvLineas.CurrentCell.OwningColumn.Tag Is moneda Then
            Dim m As moneda = dgvLineas.CurrentCell.OwningColumn.Tag
            ' When the current column's Tag is a currency, the price in that currency is used. If
            ' the line has none, Find returns Nothing and the first price is kept.
            fp = If(Cls.FacturaLinea.lst_Factura_Linea_Precio.Find(Function(x) x.moneda_id = m.id), fp)
        End If
        ' The dialog preselects the price's current currency and returns the choice in its Tag.
        Using frm As New FrmIngresar("Seleccione la moneda del importe", "Moneda", ClsEnumerados.Instancia.lst_Moneda, "id", "nombre", CStr(fp.moneda_id))
            If frm.ShowDialog(Me) <> DialogResult.OK OrElse frm.Tag Is Nothing Then Return
            fp.Moneda = CType(frm.Tag, moneda)
            fp.moneda_id = fp.Moneda.id
            ' Only the currency changes, not the amount. A stored price is marked "U", and a new
            ' one keeps its mark.
            If fp.id > 0 Then fp.EstadoFila = "U"c
        End Using
        bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
        dgvLineas_DataBindingComplete(dgvLineas, Nothing)
    End Sub

    ''' <summary>When the goods received are shown, they must match the parcel total.</summary>
    Private Sub gbxBulto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles gbxBulto.Validating
        ' The previous error is cleared first, so a corrected difference passes.
        ErrorProvider1.SetError(gbxBulto, Nothing)
        ' "0" passes and "2" fails. A hidden group or non-numeric text passes too. Cancelling
        ' blocks ValidateChildren in btnConfirmar.
        If gbxBulto.Visible AndAlso IsNumeric(lblDifBulto.Text) AndAlso CDec(lblDifBulto.Text) <> 0 Then
            ErrorProvider1.SetError(gbxBulto, "La mercadería ingresada no coincide con el total del bulto")
            e.Cancel = True
        End If
    End Sub

End Class
