' A Windows Forms dialog for entering or editing a supplier's purchase invoice, credit or debit
' note, or expense. Four constructors build `Cls.factura` from one of four sources: an existing
' invoice, a note type plus an invoice, a remito, or a purchase order. Each sets `Cls.Proveedor`
' before `Inicializar` ties the invoice to that supplier's entity and the session branch. The
' constructors also set `Name` and the color flags (`azul`, `permitirColores`), which the rest of
' the form reads. On Load the grids are bound, the combos are filled, the invoice is loaded,
' restricted tabs are removed, and one color panel is clicked as if by the user.
Imports modPermisos.ClsPermisos
Imports modEntidad
Imports modEntidad.ClsEntidad
Imports modEntities
Imports modFunciones.FuncUtiles
Imports modFunciones.Numalet
Imports modEstilos.ClsEstilo
Partial Public Class FrmRegistracionProv_2015
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens an existing invoice. Several conditions below may each set `Name`, and the last match
    ''' wins, so an NC or ND note always ends as `FrmNotaCDCompra`.
    ''' </summary>
    Public Sub New(ByVal factura As factura, Optional ByVal persistir As Boolean = True,
                   Optional ByVal permitirCambiarColor As Boolean = False, Optional ByVal duplicarFactura As Boolean = False)

        InitializeComponent()
        nombreForm = Name
        If persistir Then
            ' When persisting, the form edits a clone, so the caller's object changes only through
            ' saving. With `persistir` False the caller's instance is edited directly.
            Cls.factura = factura.Clone
        Else
            Cls.factura = factura
        End If

        ' `First` throws if the entity has no supplier record.
        Cls.Proveedor = Cls.factura.Entidad.lst_Proveedor.First
        ClsCom.Comunicacion_linea = Cls.factura.Comunicacion_linea
        permitirColores = permitirCambiarColor
        Inicializar()
        guardar = persistir
        duplicarFact = duplicarFactura
        With Cls.factura
            ' Any journal entry flagged not real makes the invoice blue. A blue invoice with no
            ' extra lines also starts as without debt.
            If .Proceso.lst_libro_diario.Exists(Function(x) Not x.reg_real) Then
                azul = True
                If .lst_FacturaExtra.Count = 0 Then
                    chkSinDeuda.Checked = True
                End If
            End If
            .v_real = .EsReal
            ' A non-real invoice that is not being duplicated cannot be switched to red or green.
            If Not .v_real AndAlso Not duplicarFactura Then
                pnlRojo.Enabled = False
                pnlVerde.Enabled = False
                Name = "FrmRegistracionOtra"
            End If
            composturas = .lst_FacturaLinea.Exists(Function(x) x.orden_id <> 0)
            If composturas Then
                Name = "FrmRegistracionServ"
            End If
            ' `Exists` is False on an empty line list, so an invoice with no lines also keeps only
            ' the expense tab.
            If Not .lst_FacturaLinea.Exists(Function(x) x.gasto_tipo_id = 0) Then
                tbcLineas.TabPages.Remove(tbpMercaderia)
                tbcLineas.TabPages.Remove(tbpConcepto)
                tbcLineas.TabPages.Remove(tbpServicio)
                Name = "FrmGastos"
            End If
            ' Treated as petty cash when the first payment-order line belongs to the invoice's own
            ' process.
            If .lst_OrdenPagoLinea.Count > 0 AndAlso .lst_OrdenPagoLinea.First.Orden_pago.Proceso.proceso_id = .proceso_id Then
                gbxFormaPago.Visible = True
                Name = "FrmGastosCajaChica"
            End If
            ' The log description is captured before any edit, so it records the invoice's values
            ' as they were when opened.
            If .id > 0 Then
                Cls.descripcionLog = "MODIFICACION FACTURA Nro: " & .nro_factura & " " & .fecha.ToShortDateString & ". Proveedor: " & Cls.Proveedor.v_ProveedorAyN & ". Importe: $" & .v_TotalFactura.ToString & ". Observ: " & .observacion
            End If

            If .tipo_factura = "NC COMPRA" Or .tipo_factura = "ND COMPRA" Then
                Name = "FrmNotaCDCompra"
            End If
        End With
    End Sub

    Public Sub New(ByVal tipoNota As String, ByVal fact As factura, Optional ByVal persistir As Boolean = True)
        InitializeComponent()
        nombreForm = Name
        Name = "FrmNotaCDCompra"
        'Es Carga de nota de credito por Nota Credito que se recibio del proveedor
        If fact.tipo_factura <> "NC COMPRA" And fact.tipo_factura <> "ND COMPRA" Then
            ' An ordinary invoice is cloned and marked new ("N") to become the note. An invoice
            ' that is already a note is edited in place.
            Cls.factura = fact.Clone
            Cls.factura.EstadoFila = "N"c
        Else
            Cls.factura = fact
        End If
        With Cls.factura
            ' Any `tipoNota` other than "C" or "D" leaves the type as it came.
            If tipoNota = "C" Then
                .tipo_factura = "NC COMPRA"
            ElseIf tipoNota = "D" Then
                .tipo_factura = "ND COMPRA"
            End If
            ' The note's observations record the number of the source invoice.
            .Comunicacion_linea.observaciones = .nro_factura
            Cls.Proveedor = .Entidad.lst_Proveedor.First
        End With
        Inicializar()
        guardar = persistir
        If fact IsNot Nothing AndAlso fact.Proceso.lst_libro_diario.Exists(Function(x) Not x.reg_real) Then
            azul = True
        End If
        Cls.factura.v_real = Cls.factura.EsReal
    End Sub

    Public Sub New(ByVal proveedor As proveedor, ByVal remito As remito, Optional ByVal conciliado As Boolean = True, Optional ByVal permitirCambiarColor As Boolean = False)
        InitializeComponent()
        nombreForm = Name
        Name = "FrmNotaCDCompra"

        ' The remito is cloned, and `Cls.factura` is not replaced here, so the note is built on
        ' whatever invoice `Cls` already holds.
        Cls.remito = remito.Clone
        Cls.factura.tipo_factura = "NC COMPRA"
        Cls.factura.conciliado = conciliado
        Cls.Proveedor = proveedor
        ClsCom.Comunicacion_linea.Comunicacion = Cls.remito.Comunicacion_linea.Comunicacion
        permitirColores = permitirCambiarColor
        Inicializar()
    End Sub

    Public Sub New(ByVal OrdenCompra As ordencompra, ByVal conciliado As Boolean, Optional ByVal cajaChica As Boolean = False, Optional ByVal Real As Boolean = True)
        InitializeComponent()
        nombreForm = Name
        Cls.OrdenCompra = OrdenCompra
        ' Petty cash shows the payment-method group and hides the link for detailing the payment.
        gbxFormaPago.Visible = cajaChica
        If cajaChica Then Name = "FrmGastosCajaChica"
        lklDetallarPago.Visible = Not cajaChica
        Cls.Proveedor = OrdenCompra.Proveedor
        Cls.factura.v_real = True
        permitirColores = False
        With Cls.factura
            .tipo_factura = "COMPRA"
            .Entidad = OrdenCompra.Proveedor.Entidad
            .entidad_id = .Entidad.id
            .conciliado = conciliado
            ' `Real` overrides the True set above, and `azul` is always its opposite.
            .v_real = Real
            azul = Not Real
        End With
        Inicializar()
        If Not Real Then
            pnlRojo.Enabled = False
            pnlVerde.Enabled = False
            Name = "FrmRegistracionOtra"
        End If
        ' "BIENES DE CAMBIO" keeps only the merchandise and expense-era tabs minus expense; any
        ' other order type keeps only the expense tab.
        If Cls.OrdenCompra.tipo = "BIENES DE CAMBIO" Then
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

    Private Sub FrmRegistracionProv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        ClsServ.Proveedor = Cls.Proveedor
        ' An empty parameter falls back to one month.
        Dim meses = parametro.GetValor("MESES LIMITE PARA COMPROBANTE", False)
        If meses = "" Then meses = 1

        ' Only new invoices get a lower date limit: day 1 of the month that lies `meses` months
        ' back. From month 3 with `meses` 1 the limit is day 1 of month 2. From month 1 the month
        ' becomes 0, and `DateSerial` rolls that back to December of the previous year.
        If Cls.factura.id = 0 Then
            dtpFecha.MinDate = DateSerial(ClsMain.FechaHoy.Year, ClsMain.FechaHoy.Month - meses, 1)
            dtpVencimiento.MinDate = DateSerial(ClsMain.FechaHoy.Year, ClsMain.FechaHoy.Month - meses, 1)

        End If

        ' The grids are bound before CargarFactura fills the binding sources.
        ' Mono maps a grid's columns only when its BindingSource already holds the table (or the item type),
        ' and the grids generate no columns of their own.
        dgvLineas.AutoGenerateColumns = False : dgvFacturaExtra.AutoGenerateColumns = False : dgvFacturaImpuesto.AutoGenerateColumns = False
        bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
        bgsFacturaExtra.DataSource = GetType(factura_extra)
        bgsFacturaImpueso.DataSource = GetType(factura_impuesto)
        dgvLineas.DataSource = bgsLineas
        dgvFacturaExtra.DataSource = bgsFacturaExtra
        dgvFacturaImpuesto.DataSource = bgsFacturaImpueso
        ' Order matters: combos first, then the invoice values that select items in them, then
        ' permissions, which may remove tabs.
        CargarControles()
        CargarFactura()
        ControlarAutorizaciones()
        With Cls.factura
            ' Blue takes precedence over reconciled. Calling the click handler applies the color
            ' through the same path as a user click.
            If azul Then
                pnlColor_Click(pnlAzul, Nothing)
            ElseIf .conciliado Then
                pnlColor_Click(pnlVerde, Nothing)
            Else
                pnlColor_Click(pnlRojo, Nothing)
            End If
        End With
        ' Runs every control's validation once, so loaded values are checked before the user
        ' types.
        ValidateChildren()
        cbxTipo.Select()
    End Sub

    Private Sub ControlarAutorizaciones()
        ' Authorization code 0 is passed as given.
        chkExcluirIva.Visible = usuario_autorizado.EstaAutorizado("EXCLUIR IVA COMPRA", 0)


        ' Falls back to the current name only when no name was captured at construction.
        If nombreForm = "" Then
            nombreForm = Name
        End If

        For Each tab As TabPage In tbcLineas.TabPages
            If rol_restriccion.SeccionRestringida(nombreForm, tab.Name) Then
                ' When the restricted tab is the last one, a "Sin Permisos" placeholder is added
                ' first, so the tab control never ends empty.
                If tbcLineas.TabPages.Count = 1 Then
                    Dim tbpNuevo As New TabPage
                    tbpNuevo.BackColor = BackColor
                    tbpNuevo.Text = "Sin Permisos"
                    tbcLineas.TabPages.Add(tbpNuevo)
                End If
                tbcLineas.TabPages.Remove(tab)
            End If
        Next
    End Sub

    Private Sub DuplicarFacturaColor()
        ' The copy turns blue unless the source is fictitious, and its real flag is inverted.
        azul = Not Cls.factura.EsFicticia
        Cls.factura.v_real = Not Cls.factura.v_real
        Dim cancelado As Boolean
        ' A False result from `Cls.DuplicarFacturaColor` means the user cancelled, and the form
        ' closes.
        cancelado = Not Cls.DuplicarFacturaColor

        If cancelado Then
            Me.Close()
        End If
        ' Blue copies are forced to carry no debt, and the box is locked.
        If azul Then
            chkSinDeuda.Checked = True
            chkSinDeuda.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Requires `Cls.Proveedor` to be set. Every constructor sets it before calling this method.
    ''' </summary>
    Private Sub Inicializar()
        With Cls.factura
            .Entidad = Cls.Proveedor.Entidad
            .entidad_id = Cls.Proveedor.entidad_id
            .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
        End With
    End Sub

    Private Sub CargarControles()
        Dim elb As String
        dgvLineas.AutoGenerateColumns = False
        dgvFacturaExtra.AutoGenerateColumns = False
        dgvFacturaImpuesto.AutoGenerateColumns = False
        ' With more than one currency, the per-tab amount fields and their labels are hidden.
        If ClsEnumerados.Instancia.lst_Moneda.Count > 1 Then
            txtImporteMercaderia.Visible = False
            txtImporteConcepto.Visible = False
            txtImporteGasto.Visible = False
            lblImporteMercaderia.Visible = False
            lblImporteConcepto.Visible = False
            lblImporteGasto.Visible = False
        End If
        With Cls.Proveedor
            lbaRazonSocial.Text = .razon_social
            lbaLegajo.Text = .legajo
            lbaCuit.Text = .Entidad.cuil
            lbaTitular.Text = .Entidad.AyN
            ' The current-account balance is taken as of `Cls.LastDay`.
            lbaCuentaCte.Text = "al " & Cls.LastDay & " " & .CuentaCte(Cls.LastDay)

        End With
        elb = ""
        ' Any type other than these three leaves `elb` empty. `Contains("")` is always True, so
        ' the service filter then matches every type.
        Select Case Cls.factura.tipo_factura
            Case "COMPRA"
                elb = "FACTURA"
            Case "NC COMPRA" 'NOTA CREDITO
                elb = "CREDITO" 'NOTA CREDITO
            Case "ND COMPRA" 'NOTA DEBITO
                elb = "DEBITO" 'NOTA DEBITO
        End Select
        With cbxServicio
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            .DataSource = ClsEnumerados.Instancia.lstServicio.FindAll(Function(x) x.tipo.Contains(elb) And (x.aplicable.Contains("PROVEEDOR") Or x.aplicable.Contains("TITULAR")))
        End With
        modFunciones.FuncUtiles.cbxAjustaAncho(cbxServicio)

        With cbxGasto
            .ValueMember = "id"
            .DisplayMember = "descripcion"

            ' `Like` with no wildcards is an exact pattern match against "GASTOS GENERALES".
            .DataSource = ClsEnumerados.Instancia.lst_Gasto_tipo.Where(Function(gt) gt.pertenece Like "GASTOS GENERALES").OrderBy(Function(gt) gt.descripcion).ToList
        End With
        modFunciones.FuncUtiles.cbxAjustaAncho(cbxGasto)

        With cbxCentroCostos
            .ValueMember = "entidad_id"
            .DisplayMember = "nombre"
            .DataSource = ClsEnumerados.Instancia.lstCentroCostos.OrderBy(Function(cc) cc.nombre).ToList
        End With
        modFunciones.FuncUtiles.cbxAjustaAncho(cbxCentroCostos)

        With Me.cbxSucursalGasto
            .ValueMember = "id"
            .DisplayMember = "nombre"
            .DataSource = ClsEnumerados.Instancia.lst_Sucursal.Where(Function(s) s.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
            .SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
        End With

        'cargo las formas de pago
        With cbxFormaPago
            .DisplayMember = "nombre"
            .ValueMember = "id"
            ' Only cash payment methods in currency 1 are offered.
            .DataSource = Cls.FormasdePagoProv.FindAll(Function(x) x.moneda_id = 1 And x.tipo.ToUpper = "EFECTIVO")
        End With

        ' The department combo and its label appear only when at least one merchandise service
        ' applies to suppliers.
        If ClsEnumerados.Instancia.lstServicio.FindAll(Function(x) x.tipo.Contains("MERCADERIA") And x.aplicable.Contains("PROVEEDOR")).Count <> 0 Then

            With cbxServicioMerc
                .DisplayMember = "descripcion"
                .ValueMember = "id"
                .DataSource = ClsEnumerados.Instancia.lstServicio.FindAll(Function(x) x.tipo.Contains("MERCADERIA") And x.aplicable.Contains("PROVEEDOR"))
            End With
            modFunciones.FuncUtiles.cbxAjustaAncho(cbxServicioMerc)
        Else
            cbxServicioMerc.Visible = False
            lblDpto.Visible = False
        End If

        cbxIva.DataSource = ClsEnumerados.Instancia.get_lst_iva_credito(True)
        cbxIvaConcepto.DataSource = ClsEnumerados.Instancia.get_lst_iva_credito(True)
        cbxIvaGasto.DataSource = ClsEnumerados.Instancia.get_lst_iva_credito(True)
        gbxComprobante.Text = "FACTURA"
        ' The rejected-cheque and remito tabs are always removed here.
        tbcLineas.TabPages.Remove(tbpChequeRech)
        tbcLineas.TabPages.Remove(tbpRemito)
        dtpVencimientoGastos.Value = Cls.firstDay
        ' The constructors may have disabled panels before Load. Disabled panels are painted gray.
        If pnlVerde.Enabled Then
            pnlVerde.BackColor = Color.LightGreen
        Else
            pnlVerde.BackColor = Color.Gray
        End If
        If pnlAzul.Enabled Then
            pnlAzul.BackColor = Color.DodgerBlue
        Else
            pnlAzul.BackColor = Color.Gray
        End If
        If pnlRojo.Enabled Then
            pnlRojo.BackColor = Color.Red
        Else
            pnlRojo.BackColor = Color.Gray
        End If
        ' With colors off, the panels are hidden and the lines grid moves up into their space,
        ' stretching down to the tax group.
        If Not permitirColores Then
            pnlVerde.Visible = False
            pnlAzul.Visible = False
            pnlRojo.Visible = False
            dgvLineas.Top = pnlVerde.Top
            dgvLineas.Height = (gbxFacturaImpuesto.Top - dgvLineas.Top) - dgvLineas.Margin.Bottom
        End If

        ' The parameter defaults to "SI", so the suntuario column and checkbox are hidden only
        ' when it is explicitly "NO".
        If parametro.GetValor("TRABAJA_CON_SUNTUARIO", "SI", "Especifica si trabaja con suntuario para por ejemplo en la FrmRegistarcionProv mostrar o no la columna") = "NO" Then
            colSuntuario.Visible = False
            chkSuntuario.Visible = False
        End If

        AdecuarFacturaConciliado()
    End Sub
End Class
