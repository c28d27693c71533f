Partial Class FrmRegistracionProv
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRegistracionProv))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cbxFormaPago = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.gbxComprobante = New System.Windows.Forms.GroupBox()
        Me.pnlFecha = New System.Windows.Forms.Panel()
        Me.dtpFecha = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlChkVencim = New System.Windows.Forms.Panel()
        Me.chkVencimiento = New System.Windows.Forms.CheckBox()
        Me.pnlVencimiento = New System.Windows.Forms.Panel()
        Me.dtpVencimiento = New System.Windows.Forms.DateTimePicker()
        Me.pnlNro1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtComprobante1 = New System.Windows.Forms.TextBox()
        Me.cmsNroFac = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnAutocompletarNro = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlNro2 = New System.Windows.Forms.Panel()
        Me.txtComprobante2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlTipo = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxTipo = New System.Windows.Forms.ComboBox()
        Me.chkExcluirIva = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.nudRecordatorio = New System.Windows.Forms.NumericUpDown()
        Me.lklDetallarPago = New System.Windows.Forms.LinkLabel()
        Me.txtObservaciones = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbaRazonSocial = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lbaTitular = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.lbaLegajo = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lbaCuit = New System.Windows.Forms.Label()
        Me.lbaCuentaCte = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbcLineas = New System.Windows.Forms.TabControl()
        Me.tbpMercaderia = New System.Windows.Forms.TabPage()
        Me.cbxServicioMerc = New System.Windows.Forms.ComboBox()
        Me.txtImporteMercaderia = New System.Windows.Forms.TextBox()
        Me.btnAgregarLinea = New System.Windows.Forms.Button()
        Me.lblServicioMerc = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.numCant = New System.Windows.Forms.NumericUpDown()
        Me.txtCodigoProducto = New System.Windows.Forms.TextBox()
        Me.chkSuntuario = New System.Windows.Forms.CheckBox()
        Me.txtDescProd = New System.Windows.Forms.TextBox()
        Me.lblImporteMercaderia = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnBuscarProducto = New System.Windows.Forms.Button()
        Me.cbxIva = New System.Windows.Forms.ComboBox()
        Me.btnCancelarLinea = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbpConcepto = New System.Windows.Forms.TabPage()
        Me.txtImporteConcepto = New System.Windows.Forms.TextBox()
        Me.lblImporteConcepto = New System.Windows.Forms.Label()
        Me.txtServicio = New System.Windows.Forms.TextBox()
        Me.btnAgregarConcepto = New System.Windows.Forms.Button()
        Me.cbxServicio = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.lblConcepto = New System.Windows.Forms.Label()
        Me.cbxIvaConcepto = New System.Windows.Forms.ComboBox()
        Me.lblIvaConcepto = New System.Windows.Forms.Label()
        Me.btnCancelarConcepto = New System.Windows.Forms.Button()
        Me.tbpGasto = New System.Windows.Forms.TabPage()
        Me.cbxGasto = New System.Windows.Forms.ComboBox()
        Me.cbxCentroCostos = New System.Windows.Forms.ComboBox()
        Me.pnlNroOrden = New System.Windows.Forms.Panel()
        Me.txtTipoGasto = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.nudCantGasto = New System.Windows.Forms.NumericUpDown()
        Me.txtImporteGasto = New System.Windows.Forms.TextBox()
        Me.lblImporteGasto = New System.Windows.Forms.Label()
        Me.dtpVencimientoGastos = New System.Windows.Forms.DateTimePicker()
        Me.cbxSucursalGasto = New System.Windows.Forms.ComboBox()
        Me.lklBuscarGasto = New System.Windows.Forms.LinkLabel()
        Me.txtGasto = New System.Windows.Forms.TextBox()
        Me.btnAgregarGasto = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cbxIvaGasto = New System.Windows.Forms.ComboBox()
        Me.lblIvaGasto = New System.Windows.Forms.Label()
        Me.btnCancelarGasto = New System.Windows.Forms.Button()
        Me.tbpRemito = New System.Windows.Forms.TabPage()
        Me.btnBuscarRemito = New System.Windows.Forms.Button()
        Me.tbpChequeRech = New System.Windows.Forms.TabPage()
        Me.btnBuscarCheque = New System.Windows.Forms.Button()
        Me.tbpServicio = New System.Windows.Forms.TabPage()
        Me.txtNroRecepcion = New System.Windows.Forms.TextBox()
        Me.txtNroCompostura = New System.Windows.Forms.TextBox()
        Me.btnBuscarCompostura = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlRojo = New System.Windows.Forms.Panel()
        Me.pnlAzul = New System.Windows.Forms.Panel()
        Me.pnlVerde = New System.Windows.Forms.Panel()
        Me.dgvLineas = New System.Windows.Forms.DataGridView()
        Me.colCantidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFacturaLinea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.codigoDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodProv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colServicio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGastoTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEntidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVencimiento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSucursal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ivaDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSuntuarioPorcentaje = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSuntuario = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cmsLineas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnModificarIva = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarLinea = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarLinea = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSeparador = New System.Windows.Forms.ToolStripSeparator()
        Me.btnModificarImporte = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCambiarMoneda = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.tlpTotales = New System.Windows.Forms.TableLayoutPanel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lblTotalBruto = New System.Windows.Forms.Label()
        Me.lblTotalBonif2 = New System.Windows.Forms.Label()
        Me.lblTotIva = New System.Windows.Forms.Label()
        Me.lblTotalFactura = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblTotImpuestos = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.lblTotSunt = New System.Windows.Forms.Label()
        Me.gbxFacturaImpuesto = New System.Windows.Forms.GroupBox()
        Me.btnFacturaImpuesto = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.dgvFacturaImpuesto = New System.Windows.Forms.DataGridView()
        Me.colImpuestoImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsFacturaImpuesto = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnAgregarImpuesto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarImpuesto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarImpuesto = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxFacturaExtra = New System.Windows.Forms.GroupBox()
        Me.chkSinDeuda = New System.Windows.Forms.CheckBox()
        Me.btnFacturaExtra = New System.Windows.Forms.Button()
        Me.dgvFacturaExtra = New System.Windows.Forms.DataGridView()
        Me.colExtraMoneda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colExtraImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsFacturaExtra = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnAgregarExtra = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarExtra = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarExtra = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbxTotalesOriginales = New System.Windows.Forms.GroupBox()
        Me.dgvMonedasOriginales = New System.Windows.Forms.DataGridView()
        Me.colIMMoneda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIMImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIMPesos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkActualizarCatalogo = New System.Windows.Forms.CheckBox()
        Me.erpAdvertencia = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.lblFormaPago = New System.Windows.Forms.Label()
        Me.gbxFormaPago = New System.Windows.Forms.GroupBox()
        Me.tmrBuscar = New System.Windows.Forms.Timer(Me.components)
        Me.gbxBulto = New System.Windows.Forms.GroupBox()
        Me.tlpBulto = New System.Windows.Forms.TableLayoutPanel()
        Me.lblDifBulto = New System.Windows.Forms.Label()
        Me.lblTitDifBulto = New System.Windows.Forms.Label()
        Me.lblTotalBulto = New System.Windows.Forms.Label()
        Me.lblTitTotalBulto = New System.Windows.Forms.Label()
        Me.erpLineas = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.gbxComprobante.SuspendLayout()
        Me.pnlFecha.SuspendLayout()
        Me.pnlChkVencim.SuspendLayout()
        Me.pnlVencimiento.SuspendLayout()
        Me.pnlNro1.SuspendLayout()
        Me.cmsNroFac.SuspendLayout()
        Me.pnlNro2.SuspendLayout()
        Me.pnlTipo.SuspendLayout()
        CType(Me.nudRecordatorio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.tbcLineas.SuspendLayout()
        Me.tbpMercaderia.SuspendLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpConcepto.SuspendLayout()
        Me.tbpGasto.SuspendLayout()
        Me.pnlNroOrden.SuspendLayout()
        CType(Me.nudCantGasto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpRemito.SuspendLayout()
        Me.tbpChequeRech.SuspendLayout()
        Me.tbpServicio.SuspendLayout()
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsLineas.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tlpTotales.SuspendLayout()
        Me.gbxFacturaImpuesto.SuspendLayout()
        CType(Me.dgvFacturaImpuesto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsFacturaImpuesto.SuspendLayout()
        Me.gbxFacturaExtra.SuspendLayout()
        CType(Me.dgvFacturaExtra, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsFacturaExtra.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxTotalesOriginales.SuspendLayout()
        CType(Me.dgvMonedasOriginales, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.erpAdvertencia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxFormaPago.SuspendLayout()
        Me.gbxBulto.SuspendLayout()
        Me.tlpBulto.SuspendLayout()
        CType(Me.erpLineas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbxFormaPago
        '
        Me.cbxFormaPago.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxFormaPago.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFormaPago.DropDownWidth = 200
        Me.cbxFormaPago.FormattingEnabled = True
        Me.cbxFormaPago.Location = New System.Drawing.Point(8, 45)
        Me.cbxFormaPago.Name = "cbxFormaPago"
        Me.cbxFormaPago.Size = New System.Drawing.Size(208, 21)
        Me.cbxFormaPago.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(237, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 13)
        Me.Label9.TabIndex = 193
        Me.Label9.Text = "Cant.:"
        '
        'gbxComprobante
        '
        Me.gbxComprobante.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxComprobante.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxComprobante.Controls.Add(Me.pnlFecha)
        Me.gbxComprobante.Controls.Add(Me.pnlChkVencim)
        Me.gbxComprobante.Controls.Add(Me.pnlVencimiento)
        Me.gbxComprobante.Controls.Add(Me.pnlNro1)
        Me.gbxComprobante.Controls.Add(Me.pnlNro2)
        Me.gbxComprobante.Controls.Add(Me.pnlTipo)
        Me.gbxComprobante.Controls.Add(Me.chkExcluirIva)
        Me.gbxComprobante.Controls.Add(Me.Label17)
        Me.gbxComprobante.Controls.Add(Me.Label18)
        Me.gbxComprobante.Controls.Add(Me.nudRecordatorio)
        Me.gbxComprobante.Controls.Add(Me.lklDetallarPago)
        Me.gbxComprobante.Controls.Add(Me.txtObservaciones)
        Me.gbxComprobante.Controls.Add(Me.Label16)
        Me.gbxComprobante.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxComprobante.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxComprobante.Location = New System.Drawing.Point(291, 8)
        Me.gbxComprobante.Name = "gbxComprobante"
        Me.gbxComprobante.Size = New System.Drawing.Size(389, 145)
        Me.gbxComprobante.TabIndex = 1
        Me.gbxComprobante.TabStop = False
        Me.gbxComprobante.Text = "Datos Comprobante"
        '
        'pnlFecha
        '
        Me.pnlFecha.Controls.Add(Me.dtpFecha)
        Me.pnlFecha.Controls.Add(Me.Label4)
        Me.pnlFecha.Location = New System.Drawing.Point(222, 45)
        Me.pnlFecha.Name = "pnlFecha"
        Me.pnlFecha.Size = New System.Drawing.Size(163, 27)
        Me.pnlFecha.TabIndex = 3
        '
        'dtpFecha
        '
        Me.dtpFecha.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha.Location = New System.Drawing.Point(49, 3)
        Me.dtpFecha.Name = "dtpFecha"
        Me.dtpFecha.Size = New System.Drawing.Size(110, 21)
        Me.dtpFecha.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(4, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Fecha:"
        '
        'pnlChkVencim
        '
        Me.pnlChkVencim.Controls.Add(Me.chkVencimiento)
        Me.pnlChkVencim.Location = New System.Drawing.Point(156, 74)
        Me.pnlChkVencim.Name = "pnlChkVencim"
        Me.pnlChkVencim.Size = New System.Drawing.Size(112, 27)
        Me.pnlChkVencim.TabIndex = 4
        '
        'chkVencimiento
        '
        Me.chkVencimiento.AutoSize = True
        Me.chkVencimiento.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVencimiento.ForeColor = System.Drawing.Color.White
        Me.chkVencimiento.Location = New System.Drawing.Point(9, 5)
        Me.chkVencimiento.Name = "chkVencimiento"
        Me.chkVencimiento.Size = New System.Drawing.Size(100, 17)
        Me.chkVencimiento.TabIndex = 0
        Me.chkVencimiento.Text = "Vencimiento:"
        Me.chkVencimiento.UseVisualStyleBackColor = True
        '
        'pnlVencimiento
        '
        Me.pnlVencimiento.Controls.Add(Me.dtpVencimiento)
        Me.pnlVencimiento.Location = New System.Drawing.Point(263, 71)
        Me.pnlVencimiento.Name = "pnlVencimiento"
        Me.pnlVencimiento.Size = New System.Drawing.Size(122, 31)
        Me.pnlVencimiento.TabIndex = 5
        '
        'dtpVencimiento
        '
        Me.dtpVencimiento.Enabled = False
        Me.dtpVencimiento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimiento.Location = New System.Drawing.Point(11, 5)
        Me.dtpVencimiento.Name = "dtpVencimiento"
        Me.dtpVencimiento.Size = New System.Drawing.Size(107, 21)
        Me.dtpVencimiento.TabIndex = 0
        '
        'pnlNro1
        '
        Me.pnlNro1.Controls.Add(Me.Label3)
        Me.pnlNro1.Controls.Add(Me.txtComprobante1)
        Me.pnlNro1.Location = New System.Drawing.Point(206, 15)
        Me.pnlNro1.Name = "pnlNro1"
        Me.pnlNro1.Size = New System.Drawing.Size(90, 32)
        Me.pnlNro1.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(4, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Nro:"
        '
        'txtComprobante1
        '
        Me.txtComprobante1.ContextMenuStrip = Me.cmsNroFac
        Me.erpAdvertencia.SetIconAlignment(Me.txtComprobante1, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.ErrorProvider1.SetIconAlignment(Me.txtComprobante1, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.txtComprobante1.Location = New System.Drawing.Point(38, 5)
        Me.txtComprobante1.Name = "txtComprobante1"
        Me.txtComprobante1.Size = New System.Drawing.Size(48, 21)
        Me.txtComprobante1.TabIndex = 0
        '
        'cmsNroFac
        '
        Me.cmsNroFac.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAutocompletarNro})
        Me.cmsNroFac.Name = "cmsNroFac"
        Me.cmsNroFac.Size = New System.Drawing.Size(155, 26)
        '
        'btnAutocompletarNro
        '
        Me.btnAutocompletarNro.Name = "btnAutocompletarNro"
        Me.btnAutocompletarNro.Size = New System.Drawing.Size(154, 22)
        Me.btnAutocompletarNro.Text = "Autocompletar"
        '
        'pnlNro2
        '
        Me.pnlNro2.Controls.Add(Me.txtComprobante2)
        Me.pnlNro2.Controls.Add(Me.Label5)
        Me.pnlNro2.Location = New System.Drawing.Point(295, 15)
        Me.pnlNro2.Name = "pnlNro2"
        Me.pnlNro2.Size = New System.Drawing.Size(90, 32)
        Me.pnlNro2.TabIndex = 2
        '
        'txtComprobante2
        '
        Me.txtComprobante2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComprobante2.ContextMenuStrip = Me.cmsNroFac
        Me.ErrorProvider1.SetIconAlignment(Me.txtComprobante2, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.txtComprobante2.Location = New System.Drawing.Point(17, 6)
        Me.txtComprobante2.Name = "txtComprobante2"
        Me.txtComprobante2.Size = New System.Drawing.Size(70, 21)
        Me.txtComprobante2.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(3, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "-"
        '
        'pnlTipo
        '
        Me.pnlTipo.Controls.Add(Me.Label2)
        Me.pnlTipo.Controls.Add(Me.cbxTipo)
        Me.pnlTipo.Location = New System.Drawing.Point(6, 15)
        Me.pnlTipo.Name = "pnlTipo"
        Me.pnlTipo.Size = New System.Drawing.Size(201, 32)
        Me.pnlTipo.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(3, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Tipo:"
        '
        'cbxTipo
        '
        Me.cbxTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipo.FormattingEnabled = True
        Me.erpAdvertencia.SetIconAlignment(Me.cbxTipo, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.ErrorProvider1.SetIconAlignment(Me.cbxTipo, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.cbxTipo.Location = New System.Drawing.Point(39, 5)
        Me.cbxTipo.Name = "cbxTipo"
        Me.cbxTipo.Size = New System.Drawing.Size(160, 21)
        Me.cbxTipo.TabIndex = 0
        '
        'chkExcluirIva
        '
        Me.chkExcluirIva.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkExcluirIva.AutoSize = True
        Me.chkExcluirIva.Location = New System.Drawing.Point(248, 101)
        Me.chkExcluirIva.Name = "chkExcluirIva"
        Me.chkExcluirIva.Size = New System.Drawing.Size(137, 17)
        Me.chkExcluirIva.TabIndex = 8
        Me.chkExcluirIva.Text = "Excluir de Libro Iva"
        Me.chkExcluirIva.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(114, 54)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(30, 13)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "días"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(6, 52)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(64, 13)
        Me.Label18.TabIndex = 27
        Me.Label18.Text = "Recordar:"
        '
        'nudRecordatorio
        '
        Me.nudRecordatorio.Location = New System.Drawing.Point(73, 48)
        Me.nudRecordatorio.Name = "nudRecordatorio"
        Me.nudRecordatorio.Size = New System.Drawing.Size(38, 21)
        Me.nudRecordatorio.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.nudRecordatorio, "Agregar recordatorio en DIAS antes del vencimiento")
        '
        'lklDetallarPago
        '
        Me.lklDetallarPago.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lklDetallarPago.AutoSize = True
        Me.lklDetallarPago.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lklDetallarPago.LinkColor = System.Drawing.Color.LightSteelBlue
        Me.lklDetallarPago.Location = New System.Drawing.Point(133, 83)
        Me.lklDetallarPago.Name = "lklDetallarPago"
        Me.lklDetallarPago.Size = New System.Drawing.Size(95, 14)
        Me.lklDetallarPago.TabIndex = 7
        Me.lklDetallarPago.TabStop = True
        Me.lklDetallarPago.Text = "Vencimientos"
        '
        'txtObservaciones
        '
        Me.txtObservaciones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtObservaciones.Location = New System.Drawing.Point(10, 119)
        Me.txtObservaciones.Multiline = True
        Me.txtObservaciones.Name = "txtObservaciones"
        Me.txtObservaciones.Size = New System.Drawing.Size(375, 20)
        Me.txtObservaciones.TabIndex = 9
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(6, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Observaciones:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.lbaRazonSocial)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.lbaTitular)
        Me.GroupBox1.Controls.Add(Me.label14)
        Me.GroupBox1.Controls.Add(Me.lbaLegajo)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.lbaCuit)
        Me.GroupBox1.Controls.Add(Me.lbaCuentaCte)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(275, 145)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Datos Proveedor"
        '
        'lbaRazonSocial
        '
        Me.lbaRazonSocial.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbaRazonSocial.AutoEllipsis = True
        Me.lbaRazonSocial.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaRazonSocial.ForeColor = System.Drawing.Color.White
        Me.lbaRazonSocial.Location = New System.Drawing.Point(102, 21)
        Me.lbaRazonSocial.Name = "lbaRazonSocial"
        Me.lbaRazonSocial.Size = New System.Drawing.Size(167, 13)
        Me.lbaRazonSocial.TabIndex = 9
        Me.lbaRazonSocial.Text = "Proveedor Ejemplo"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(11, 21)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Razon Social:"
        '
        'lbaTitular
        '
        Me.lbaTitular.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbaTitular.AutoEllipsis = True
        Me.lbaTitular.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaTitular.ForeColor = System.Drawing.Color.White
        Me.lbaTitular.Location = New System.Drawing.Point(65, 45)
        Me.lbaTitular.Name = "lbaTitular"
        Me.lbaTitular.Size = New System.Drawing.Size(204, 13)
        Me.lbaTitular.TabIndex = 7
        Me.lbaTitular.Text = "Titular Ejemplo"
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label14.ForeColor = System.Drawing.Color.White
        Me.label14.Location = New System.Drawing.Point(11, 45)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(48, 13)
        Me.label14.TabIndex = 6
        Me.label14.Text = "Titular:"
        '
        'lbaLegajo
        '
        Me.lbaLegajo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbaLegajo.AutoEllipsis = True
        Me.lbaLegajo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaLegajo.ForeColor = System.Drawing.Color.White
        Me.lbaLegajo.Location = New System.Drawing.Point(66, 69)
        Me.lbaLegajo.Name = "lbaLegajo"
        Me.lbaLegajo.Size = New System.Drawing.Size(203, 13)
        Me.lbaLegajo.TabIndex = 5
        Me.lbaLegajo.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(10, 69)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Legajo:"
        '
        'lbaCuit
        '
        Me.lbaCuit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbaCuit.AutoEllipsis = True
        Me.lbaCuit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaCuit.ForeColor = System.Drawing.Color.White
        Me.lbaCuit.Location = New System.Drawing.Point(57, 94)
        Me.lbaCuit.Name = "lbaCuit"
        Me.lbaCuit.Size = New System.Drawing.Size(212, 13)
        Me.lbaCuit.TabIndex = 3
        Me.lbaCuit.Text = "20-00000000-0"
        '
        'lbaCuentaCte
        '
        Me.lbaCuentaCte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbaCuentaCte.AutoEllipsis = True
        Me.lbaCuentaCte.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaCuentaCte.ForeColor = System.Drawing.Color.White
        Me.lbaCuentaCte.Location = New System.Drawing.Point(133, 119)
        Me.lbaCuentaCte.Name = "lbaCuentaCte"
        Me.lbaCuentaCte.Size = New System.Drawing.Size(136, 13)
        Me.lbaCuentaCte.TabIndex = 2
        Me.lbaCuentaCte.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(10, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "CUIT:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(10, 119)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(111, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Cuenta Corriente:"
        '
        'tbcLineas
        '
        Me.tbcLineas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcLineas.Controls.Add(Me.tbpMercaderia)
        Me.tbcLineas.Controls.Add(Me.tbpConcepto)
        Me.tbcLineas.Controls.Add(Me.tbpGasto)
        Me.tbcLineas.Controls.Add(Me.tbpRemito)
        Me.tbcLineas.Controls.Add(Me.tbpChequeRech)
        Me.tbcLineas.Controls.Add(Me.tbpServicio)
        Me.tbcLineas.Location = New System.Drawing.Point(10, 159)
        Me.tbcLineas.Name = "tbcLineas"
        Me.tbcLineas.SelectedIndex = 0
        Me.tbcLineas.Size = New System.Drawing.Size(670, 104)
        Me.tbcLineas.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.tbcLineas, "Cancelar")
        '
        'tbpMercaderia
        '
        Me.tbpMercaderia.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.tbpMercaderia.Controls.Add(Me.cbxServicioMerc)
        Me.tbpMercaderia.Controls.Add(Me.txtImporteMercaderia)
        Me.tbpMercaderia.Controls.Add(Me.btnAgregarLinea)
        Me.tbpMercaderia.Controls.Add(Me.Label9)
        Me.tbpMercaderia.Controls.Add(Me.lblServicioMerc)
        Me.tbpMercaderia.Controls.Add(Me.Label13)
        Me.tbpMercaderia.Controls.Add(Me.numCant)
        Me.tbpMercaderia.Controls.Add(Me.txtCodigoProducto)
        Me.tbpMercaderia.Controls.Add(Me.chkSuntuario)
        Me.tbpMercaderia.Controls.Add(Me.txtDescProd)
        Me.tbpMercaderia.Controls.Add(Me.lblImporteMercaderia)
        Me.tbpMercaderia.Controls.Add(Me.Label10)
        Me.tbpMercaderia.Controls.Add(Me.btnBuscarProducto)
        Me.tbpMercaderia.Controls.Add(Me.cbxIva)
        Me.tbpMercaderia.Controls.Add(Me.btnCancelarLinea)
        Me.tbpMercaderia.Controls.Add(Me.Label1)
        Me.tbpMercaderia.Location = New System.Drawing.Point(4, 22)
        Me.tbpMercaderia.Name = "tbpMercaderia"
        Me.tbpMercaderia.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpMercaderia.Size = New System.Drawing.Size(662, 78)
        Me.tbpMercaderia.TabIndex = 0
        Me.tbpMercaderia.Text = "Mercadería"
        '
        'cbxServicioMerc
        '
        Me.cbxServicioMerc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxServicioMerc.DropDownWidth = 260
        Me.cbxServicioMerc.FormattingEnabled = True
        Me.cbxServicioMerc.IntegralHeight = False
        Me.cbxServicioMerc.Location = New System.Drawing.Point(348, 41)
        Me.cbxServicioMerc.Name = "cbxServicioMerc"
        Me.cbxServicioMerc.Size = New System.Drawing.Size(164, 21)
        Me.cbxServicioMerc.TabIndex = 195
        '
        'txtImporteMercaderia
        '
        Me.txtImporteMercaderia.Location = New System.Drawing.Point(518, 12)
        Me.txtImporteMercaderia.Name = "txtImporteMercaderia"
        Me.txtImporteMercaderia.Size = New System.Drawing.Size(80, 21)
        Me.txtImporteMercaderia.TabIndex = 194
        '
        'btnAgregarLinea
        '
        Me.btnAgregarLinea.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarLinea.Image = CType(resources.GetObject("btnAgregarLinea.Image"), System.Drawing.Image)
        Me.btnAgregarLinea.Location = New System.Drawing.Point(604, 8)
        Me.btnAgregarLinea.Name = "btnAgregarLinea"
        Me.btnAgregarLinea.Size = New System.Drawing.Size(47, 29)
        Me.btnAgregarLinea.TabIndex = 185
        Me.btnAgregarLinea.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarLinea.UseVisualStyleBackColor = True
        '
        'lblServicioMerc
        '
        Me.lblServicioMerc.AutoSize = True
        Me.lblServicioMerc.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServicioMerc.ForeColor = System.Drawing.Color.White
        Me.lblServicioMerc.Location = New System.Drawing.Point(303, 44)
        Me.lblServicioMerc.Name = "lblServicioMerc"
        Me.lblServicioMerc.Size = New System.Drawing.Size(39, 13)
        Me.lblServicioMerc.TabIndex = 187
        Me.lblServicioMerc.Text = "Dpto:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(29, 15)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 187
        Me.Label13.Text = "Código:"
        '
        'numCant
        '
        Me.numCant.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numCant.Location = New System.Drawing.Point(285, 12)
        Me.numCant.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numCant.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numCant.Name = "numCant"
        Me.numCant.Size = New System.Drawing.Size(53, 21)
        Me.numCant.TabIndex = 192
        Me.numCant.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtCodigoProducto
        '
        Me.txtCodigoProducto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodigoProducto.Location = New System.Drawing.Point(87, 12)
        Me.txtCodigoProducto.Name = "txtCodigoProducto"
        Me.txtCodigoProducto.Size = New System.Drawing.Size(97, 21)
        Me.txtCodigoProducto.TabIndex = 182
        '
        'chkSuntuario
        '
        Me.chkSuntuario.AutoSize = True
        Me.chkSuntuario.ForeColor = System.Drawing.Color.White
        Me.chkSuntuario.Location = New System.Drawing.Point(517, 43)
        Me.chkSuntuario.Name = "chkSuntuario"
        Me.chkSuntuario.Size = New System.Drawing.Size(81, 17)
        Me.chkSuntuario.TabIndex = 191
        Me.chkSuntuario.Text = "Suntuario"
        Me.chkSuntuario.UseVisualStyleBackColor = True
        '
        'txtDescProd
        '
        Me.txtDescProd.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescProd.Location = New System.Drawing.Point(87, 41)
        Me.txtDescProd.Name = "txtDescProd"
        Me.txtDescProd.Size = New System.Drawing.Size(210, 21)
        Me.txtDescProd.TabIndex = 184
        '
        'lblImporteMercaderia
        '
        Me.lblImporteMercaderia.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImporteMercaderia.AutoSize = True
        Me.lblImporteMercaderia.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporteMercaderia.ForeColor = System.Drawing.Color.White
        Me.lblImporteMercaderia.Location = New System.Drawing.Point(454, 16)
        Me.lblImporteMercaderia.Name = "lblImporteMercaderia"
        Me.lblImporteMercaderia.Size = New System.Drawing.Size(58, 13)
        Me.lblImporteMercaderia.TabIndex = 190
        Me.lblImporteMercaderia.Text = "Importe:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(345, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 190
        Me.Label10.Text = "Iva:"
        '
        'btnBuscarProducto
        '
        Me.btnBuscarProducto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarProducto.Image = CType(resources.GetObject("btnBuscarProducto.Image"), System.Drawing.Image)
        Me.btnBuscarProducto.Location = New System.Drawing.Point(191, 9)
        Me.btnBuscarProducto.Name = "btnBuscarProducto"
        Me.btnBuscarProducto.Size = New System.Drawing.Size(25, 25)
        Me.btnBuscarProducto.TabIndex = 183
        Me.btnBuscarProducto.UseVisualStyleBackColor = True
        '
        'cbxIva
        '
        Me.cbxIva.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIva.FormattingEnabled = True
        Me.cbxIva.Location = New System.Drawing.Point(382, 12)
        Me.cbxIva.Name = "cbxIva"
        Me.cbxIva.Size = New System.Drawing.Size(66, 21)
        Me.cbxIva.TabIndex = 189
        '
        'btnCancelarLinea
        '
        Me.btnCancelarLinea.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarLinea.Image = CType(resources.GetObject("btnCancelarLinea.Image"), System.Drawing.Image)
        Me.btnCancelarLinea.Location = New System.Drawing.Point(604, 41)
        Me.btnCancelarLinea.Name = "btnCancelarLinea"
        Me.btnCancelarLinea.Size = New System.Drawing.Size(47, 29)
        Me.btnCancelarLinea.TabIndex = 186
        Me.btnCancelarLinea.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelarLinea.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 188
        Me.Label1.Text = "Descripción:"
        '
        'tbpConcepto
        '
        Me.tbpConcepto.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.tbpConcepto.Controls.Add(Me.txtImporteConcepto)
        Me.tbpConcepto.Controls.Add(Me.lblImporteConcepto)
        Me.tbpConcepto.Controls.Add(Me.txtServicio)
        Me.tbpConcepto.Controls.Add(Me.btnAgregarConcepto)
        Me.tbpConcepto.Controls.Add(Me.cbxServicio)
        Me.tbpConcepto.Controls.Add(Me.Label29)
        Me.tbpConcepto.Controls.Add(Me.lblConcepto)
        Me.tbpConcepto.Controls.Add(Me.cbxIvaConcepto)
        Me.tbpConcepto.Controls.Add(Me.lblIvaConcepto)
        Me.tbpConcepto.Controls.Add(Me.btnCancelarConcepto)
        Me.tbpConcepto.Location = New System.Drawing.Point(4, 22)
        Me.tbpConcepto.Name = "tbpConcepto"
        Me.tbpConcepto.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpConcepto.Size = New System.Drawing.Size(662, 78)
        Me.tbpConcepto.TabIndex = 1
        Me.tbpConcepto.Text = "Concepto"
        '
        'txtImporteConcepto
        '
        Me.txtImporteConcepto.Location = New System.Drawing.Point(518, 12)
        Me.txtImporteConcepto.Name = "txtImporteConcepto"
        Me.txtImporteConcepto.Size = New System.Drawing.Size(80, 21)
        Me.txtImporteConcepto.TabIndex = 198
        '
        'lblImporteConcepto
        '
        Me.lblImporteConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImporteConcepto.AutoSize = True
        Me.lblImporteConcepto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporteConcepto.ForeColor = System.Drawing.Color.White
        Me.lblImporteConcepto.Location = New System.Drawing.Point(454, 16)
        Me.lblImporteConcepto.Name = "lblImporteConcepto"
        Me.lblImporteConcepto.Size = New System.Drawing.Size(58, 13)
        Me.lblImporteConcepto.TabIndex = 197
        Me.lblImporteConcepto.Text = "Importe:"
        '
        'txtServicio
        '
        Me.txtServicio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServicio.Location = New System.Drawing.Point(87, 12)
        Me.txtServicio.Name = "txtServicio"
        Me.txtServicio.Size = New System.Drawing.Size(253, 21)
        Me.txtServicio.TabIndex = 184
        '
        'btnAgregarConcepto
        '
        Me.btnAgregarConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarConcepto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarConcepto.Image = CType(resources.GetObject("btnAgregarConcepto.Image"), System.Drawing.Image)
        Me.btnAgregarConcepto.Location = New System.Drawing.Point(604, 8)
        Me.btnAgregarConcepto.Name = "btnAgregarConcepto"
        Me.btnAgregarConcepto.Size = New System.Drawing.Size(47, 29)
        Me.btnAgregarConcepto.TabIndex = 178
        Me.btnAgregarConcepto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarConcepto.UseVisualStyleBackColor = True
        '
        'cbxServicio
        '
        Me.cbxServicio.DropDownHeight = 250
        Me.cbxServicio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxServicio.DropDownWidth = 250
        Me.cbxServicio.FormattingEnabled = True
        Me.cbxServicio.IntegralHeight = False
        Me.cbxServicio.Location = New System.Drawing.Point(87, 41)
        Me.cbxServicio.Name = "cbxServicio"
        Me.cbxServicio.Size = New System.Drawing.Size(187, 21)
        Me.cbxServicio.TabIndex = 181
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.White
        Me.Label29.Location = New System.Drawing.Point(3, 15)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(78, 13)
        Me.Label29.TabIndex = 180
        Me.Label29.Text = "Descripción:"
        '
        'lblConcepto
        '
        Me.lblConcepto.AutoSize = True
        Me.lblConcepto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConcepto.ForeColor = System.Drawing.Color.White
        Me.lblConcepto.Location = New System.Drawing.Point(15, 43)
        Me.lblConcepto.Name = "lblConcepto"
        Me.lblConcepto.Size = New System.Drawing.Size(66, 13)
        Me.lblConcepto.TabIndex = 180
        Me.lblConcepto.Text = "Concepto:"
        '
        'cbxIvaConcepto
        '
        Me.cbxIvaConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxIvaConcepto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaConcepto.FormattingEnabled = True
        Me.cbxIvaConcepto.Location = New System.Drawing.Point(382, 12)
        Me.cbxIvaConcepto.Name = "cbxIvaConcepto"
        Me.cbxIvaConcepto.Size = New System.Drawing.Size(66, 21)
        Me.cbxIvaConcepto.TabIndex = 182
        '
        'lblIvaConcepto
        '
        Me.lblIvaConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIvaConcepto.AutoSize = True
        Me.lblIvaConcepto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIvaConcepto.ForeColor = System.Drawing.Color.White
        Me.lblIvaConcepto.Location = New System.Drawing.Point(345, 15)
        Me.lblIvaConcepto.Name = "lblIvaConcepto"
        Me.lblIvaConcepto.Size = New System.Drawing.Size(31, 13)
        Me.lblIvaConcepto.TabIndex = 183
        Me.lblIvaConcepto.Text = "Iva:"
        '
        'btnCancelarConcepto
        '
        Me.btnCancelarConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarConcepto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarConcepto.Image = CType(resources.GetObject("btnCancelarConcepto.Image"), System.Drawing.Image)
        Me.btnCancelarConcepto.Location = New System.Drawing.Point(604, 41)
        Me.btnCancelarConcepto.Name = "btnCancelarConcepto"
        Me.btnCancelarConcepto.Size = New System.Drawing.Size(47, 29)
        Me.btnCancelarConcepto.TabIndex = 179
        Me.btnCancelarConcepto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelarConcepto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnCancelarConcepto, "Cancelar")
        Me.btnCancelarConcepto.UseVisualStyleBackColor = True
        '
        'tbpGasto
        '
        Me.tbpGasto.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.tbpGasto.Controls.Add(Me.cbxGasto)
        Me.tbpGasto.Controls.Add(Me.cbxCentroCostos)
        Me.tbpGasto.Controls.Add(Me.pnlNroOrden)
        Me.tbpGasto.Controls.Add(Me.Label27)
        Me.tbpGasto.Controls.Add(Me.nudCantGasto)
        Me.tbpGasto.Controls.Add(Me.txtImporteGasto)
        Me.tbpGasto.Controls.Add(Me.lblImporteGasto)
        Me.tbpGasto.Controls.Add(Me.dtpVencimientoGastos)
        Me.tbpGasto.Controls.Add(Me.cbxSucursalGasto)
        Me.tbpGasto.Controls.Add(Me.lklBuscarGasto)
        Me.tbpGasto.Controls.Add(Me.txtGasto)
        Me.tbpGasto.Controls.Add(Me.btnAgregarGasto)
        Me.tbpGasto.Controls.Add(Me.Label24)
        Me.tbpGasto.Controls.Add(Me.Label19)
        Me.tbpGasto.Controls.Add(Me.Label15)
        Me.tbpGasto.Controls.Add(Me.cbxIvaGasto)
        Me.tbpGasto.Controls.Add(Me.lblIvaGasto)
        Me.tbpGasto.Controls.Add(Me.btnCancelarGasto)
        Me.tbpGasto.Location = New System.Drawing.Point(4, 22)
        Me.tbpGasto.Name = "tbpGasto"
        Me.tbpGasto.Size = New System.Drawing.Size(662, 78)
        Me.tbpGasto.TabIndex = 2
        Me.tbpGasto.Text = "Gasto"
        '
        'cbxGasto
        '
        Me.cbxGasto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxGasto.DropDownHeight = 250
        Me.cbxGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxGasto.DropDownWidth = 350
        Me.cbxGasto.FormattingEnabled = True
        Me.cbxGasto.IntegralHeight = False
        Me.cbxGasto.Location = New System.Drawing.Point(166, 43)
        Me.cbxGasto.Name = "cbxGasto"
        Me.cbxGasto.Size = New System.Drawing.Size(148, 21)
        Me.cbxGasto.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cbxGasto, "Gasto")
        '
        'cbxCentroCostos
        '
        Me.cbxCentroCostos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxCentroCostos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCentroCostos.DropDownWidth = 250
        Me.cbxCentroCostos.FormattingEnabled = True
        Me.cbxCentroCostos.Location = New System.Drawing.Point(6, 43)
        Me.cbxCentroCostos.Name = "cbxCentroCostos"
        Me.cbxCentroCostos.Size = New System.Drawing.Size(154, 21)
        Me.cbxCentroCostos.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cbxCentroCostos, "Centro de Costos")
        '
        'pnlNroOrden
        '
        Me.pnlNroOrden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlNroOrden.Controls.Add(Me.txtTipoGasto)
        Me.pnlNroOrden.Location = New System.Drawing.Point(39, 8)
        Me.pnlNroOrden.Name = "pnlNroOrden"
        Me.pnlNroOrden.Size = New System.Drawing.Size(208, 41)
        Me.pnlNroOrden.TabIndex = 199
        Me.pnlNroOrden.Visible = False
        '
        'txtTipoGasto
        '
        Me.txtTipoGasto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTipoGasto.Location = New System.Drawing.Point(12, 10)
        Me.txtTipoGasto.Name = "txtTipoGasto"
        Me.txtTipoGasto.Size = New System.Drawing.Size(183, 21)
        Me.txtTipoGasto.TabIndex = 0
        '
        'Label27
        '
        Me.Label27.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.White
        Me.Label27.Location = New System.Drawing.Point(237, 15)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(43, 13)
        Me.Label27.TabIndex = 198
        Me.Label27.Text = "Cant.:"
        '
        'nudCantGasto
        '
        Me.nudCantGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCantGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudCantGasto.Location = New System.Drawing.Point(285, 12)
        Me.nudCantGasto.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudCantGasto.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCantGasto.Name = "nudCantGasto"
        Me.nudCantGasto.Size = New System.Drawing.Size(53, 21)
        Me.nudCantGasto.TabIndex = 1
        Me.nudCantGasto.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtImporteGasto
        '
        Me.txtImporteGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImporteGasto.Location = New System.Drawing.Point(518, 12)
        Me.txtImporteGasto.Name = "txtImporteGasto"
        Me.txtImporteGasto.Size = New System.Drawing.Size(101, 21)
        Me.txtImporteGasto.TabIndex = 3
        '
        'lblImporteGasto
        '
        Me.lblImporteGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImporteGasto.AutoSize = True
        Me.lblImporteGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporteGasto.ForeColor = System.Drawing.Color.White
        Me.lblImporteGasto.Location = New System.Drawing.Point(454, 16)
        Me.lblImporteGasto.Name = "lblImporteGasto"
        Me.lblImporteGasto.Size = New System.Drawing.Size(58, 13)
        Me.lblImporteGasto.TabIndex = 195
        Me.lblImporteGasto.Text = "Importe:"
        '
        'dtpVencimientoGastos
        '
        Me.dtpVencimientoGastos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpVencimientoGastos.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimientoGastos.Location = New System.Drawing.Point(357, 43)
        Me.dtpVencimientoGastos.Name = "dtpVencimientoGastos"
        Me.dtpVencimientoGastos.Size = New System.Drawing.Size(104, 21)
        Me.dtpVencimientoGastos.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.dtpVencimientoGastos, "Período")
        '
        'cbxSucursalGasto
        '
        Me.cbxSucursalGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSucursalGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSucursalGasto.DropDownWidth = 250
        Me.cbxSucursalGasto.FormattingEnabled = True
        Me.cbxSucursalGasto.Location = New System.Drawing.Point(506, 43)
        Me.cbxSucursalGasto.Name = "cbxSucursalGasto"
        Me.cbxSucursalGasto.Size = New System.Drawing.Size(114, 21)
        Me.cbxSucursalGasto.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cbxSucursalGasto, "Sucursal")
        '
        'lklBuscarGasto
        '
        Me.lklBuscarGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lklBuscarGasto.AutoSize = True
        Me.lklBuscarGasto.LinkColor = System.Drawing.Color.LightSteelBlue
        Me.lklBuscarGasto.Location = New System.Drawing.Point(84, 65)
        Me.lklBuscarGasto.Name = "lklBuscarGasto"
        Me.lklBuscarGasto.Size = New System.Drawing.Size(89, 13)
        Me.lklBuscarGasto.TabIndex = 9
        Me.lklBuscarGasto.TabStop = True
        Me.lklBuscarGasto.Text = "Buscar Gastos"
        Me.lklBuscarGasto.Visible = False
        '
        'txtGasto
        '
        Me.txtGasto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGasto.Location = New System.Drawing.Point(87, 12)
        Me.txtGasto.Name = "txtGasto"
        Me.txtGasto.Size = New System.Drawing.Size(148, 21)
        Me.txtGasto.TabIndex = 0
        '
        'btnAgregarGasto
        '
        Me.btnAgregarGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarGasto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarGasto.Image = CType(resources.GetObject("btnAgregarGasto.Image"), System.Drawing.Image)
        Me.btnAgregarGasto.Location = New System.Drawing.Point(626, 9)
        Me.btnAgregarGasto.Name = "btnAgregarGasto"
        Me.btnAgregarGasto.Size = New System.Drawing.Size(32, 26)
        Me.btnAgregarGasto.TabIndex = 8
        Me.btnAgregarGasto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAgregarGasto.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(320, 46)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(31, 13)
        Me.Label24.TabIndex = 180
        Me.Label24.Text = "Per:"
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(467, 46)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(33, 13)
        Me.Label19.TabIndex = 180
        Me.Label19.Text = "Suc:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(3, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(78, 13)
        Me.Label15.TabIndex = 180
        Me.Label15.Text = "Descripción:"
        '
        'cbxIvaGasto
        '
        Me.cbxIvaGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxIvaGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaGasto.FormattingEnabled = True
        Me.cbxIvaGasto.Location = New System.Drawing.Point(382, 12)
        Me.cbxIvaGasto.Name = "cbxIvaGasto"
        Me.cbxIvaGasto.Size = New System.Drawing.Size(66, 21)
        Me.cbxIvaGasto.TabIndex = 2
        '
        'lblIvaGasto
        '
        Me.lblIvaGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIvaGasto.AutoSize = True
        Me.lblIvaGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIvaGasto.ForeColor = System.Drawing.Color.White
        Me.lblIvaGasto.Location = New System.Drawing.Point(345, 15)
        Me.lblIvaGasto.Name = "lblIvaGasto"
        Me.lblIvaGasto.Size = New System.Drawing.Size(31, 13)
        Me.lblIvaGasto.TabIndex = 183
        Me.lblIvaGasto.Text = "Iva:"
        '
        'btnCancelarGasto
        '
        Me.btnCancelarGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarGasto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarGasto.Image = CType(resources.GetObject("btnCancelarGasto.Image"), System.Drawing.Image)
        Me.btnCancelarGasto.Location = New System.Drawing.Point(626, 40)
        Me.btnCancelarGasto.Name = "btnCancelarGasto"
        Me.btnCancelarGasto.Size = New System.Drawing.Size(32, 26)
        Me.btnCancelarGasto.TabIndex = 9
        Me.btnCancelarGasto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelarGasto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnCancelarGasto, "Cancelar")
        Me.btnCancelarGasto.UseVisualStyleBackColor = True
        '
        'tbpRemito
        '
        Me.tbpRemito.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.tbpRemito.Controls.Add(Me.btnBuscarRemito)
        Me.tbpRemito.Location = New System.Drawing.Point(4, 22)
        Me.tbpRemito.Name = "tbpRemito"
        Me.tbpRemito.Size = New System.Drawing.Size(662, 78)
        Me.tbpRemito.TabIndex = 3
        Me.tbpRemito.Text = "Remito"
        '
        'btnBuscarRemito
        '
        Me.btnBuscarRemito.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarRemito.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarRemito.Image = CType(resources.GetObject("btnBuscarRemito.Image"), System.Drawing.Image)
        Me.btnBuscarRemito.Location = New System.Drawing.Point(16, 24)
        Me.btnBuscarRemito.Name = "btnBuscarRemito"
        Me.btnBuscarRemito.Size = New System.Drawing.Size(131, 25)
        Me.btnBuscarRemito.TabIndex = 170
        Me.btnBuscarRemito.Text = "Buscar Remito"
        Me.btnBuscarRemito.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarRemito.UseVisualStyleBackColor = True
        '
        'tbpChequeRech
        '
        Me.tbpChequeRech.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.tbpChequeRech.Controls.Add(Me.btnBuscarCheque)
        Me.tbpChequeRech.Location = New System.Drawing.Point(4, 22)
        Me.tbpChequeRech.Name = "tbpChequeRech"
        Me.tbpChequeRech.Size = New System.Drawing.Size(662, 78)
        Me.tbpChequeRech.TabIndex = 4
        Me.tbpChequeRech.Text = "Cheque Rechazado"
        '
        'btnBuscarCheque
        '
        Me.btnBuscarCheque.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnBuscarCheque.Image = CType(resources.GetObject("btnBuscarCheque.Image"), System.Drawing.Image)
        Me.btnBuscarCheque.Location = New System.Drawing.Point(16, 24)
        Me.btnBuscarCheque.Name = "btnBuscarCheque"
        Me.btnBuscarCheque.Size = New System.Drawing.Size(131, 25)
        Me.btnBuscarCheque.TabIndex = 1
        Me.btnBuscarCheque.Text = "Buscar Cheque"
        Me.btnBuscarCheque.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarCheque.UseVisualStyleBackColor = True
        '
        'tbpServicio
        '
        Me.tbpServicio.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.tbpServicio.Controls.Add(Me.txtNroRecepcion)
        Me.tbpServicio.Controls.Add(Me.txtNroCompostura)
        Me.tbpServicio.Controls.Add(Me.btnBuscarCompostura)
        Me.tbpServicio.Controls.Add(Me.Label25)
        Me.tbpServicio.Controls.Add(Me.Label8)
        Me.tbpServicio.Location = New System.Drawing.Point(4, 22)
        Me.tbpServicio.Name = "tbpServicio"
        Me.tbpServicio.Size = New System.Drawing.Size(662, 78)
        Me.tbpServicio.TabIndex = 5
        Me.tbpServicio.Text = "Servicio"
        '
        'txtNroRecepcion
        '
        Me.txtNroRecepcion.Location = New System.Drawing.Point(360, 26)
        Me.txtNroRecepcion.Name = "txtNroRecepcion"
        Me.txtNroRecepcion.Size = New System.Drawing.Size(93, 21)
        Me.txtNroRecepcion.TabIndex = 175
        '
        'txtNroCompostura
        '
        Me.txtNroCompostura.Location = New System.Drawing.Point(81, 26)
        Me.txtNroCompostura.Name = "txtNroCompostura"
        Me.txtNroCompostura.Size = New System.Drawing.Size(117, 21)
        Me.txtNroCompostura.TabIndex = 175
        '
        'btnBuscarCompostura
        '
        Me.btnBuscarCompostura.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarCompostura.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarCompostura.Image = CType(resources.GetObject("btnBuscarCompostura.Image"), System.Drawing.Image)
        Me.btnBuscarCompostura.Location = New System.Drawing.Point(204, 24)
        Me.btnBuscarCompostura.Name = "btnBuscarCompostura"
        Me.btnBuscarCompostura.Size = New System.Drawing.Size(33, 25)
        Me.btnBuscarCompostura.TabIndex = 174
        Me.btnBuscarCompostura.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarCompostura.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(260, 29)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(94, 13)
        Me.Label25.TabIndex = 176
        Me.Label25.Text = "Recepción Nro:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(9, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 176
        Me.Label8.Text = "Orden Nro:"
        '
        'pnlRojo
        '
        Me.pnlRojo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlRojo.BackColor = System.Drawing.Color.DarkRed
        Me.pnlRojo.Location = New System.Drawing.Point(644, 271)
        Me.pnlRojo.Name = "pnlRojo"
        Me.pnlRojo.Size = New System.Drawing.Size(36, 18)
        Me.pnlRojo.TabIndex = 189
        Me.ToolTip1.SetToolTip(Me.pnlRojo, "Prueba")
        '
        'pnlAzul
        '
        Me.pnlAzul.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAzul.BackColor = System.Drawing.Color.DodgerBlue
        Me.pnlAzul.Location = New System.Drawing.Point(597, 271)
        Me.pnlAzul.Name = "pnlAzul"
        Me.pnlAzul.Size = New System.Drawing.Size(36, 18)
        Me.pnlAzul.TabIndex = 191
        '
        'pnlVerde
        '
        Me.pnlVerde.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVerde.BackColor = System.Drawing.Color.Green
        Me.pnlVerde.Location = New System.Drawing.Point(549, 271)
        Me.pnlVerde.Name = "pnlVerde"
        Me.pnlVerde.Size = New System.Drawing.Size(36, 18)
        Me.pnlVerde.TabIndex = 190
        Me.ToolTip1.SetToolTip(Me.pnlVerde, "No Prueba")
        '
        'dgvLineas
        '
        Me.dgvLineas.AllowUserToAddRows = False
        Me.dgvLineas.AllowUserToDeleteRows = False
        Me.dgvLineas.AllowUserToOrderColumns = True
        Me.dgvLineas.AllowUserToResizeRows = False
        Me.dgvLineas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLineas.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvLineas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvLineas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCantidad, Me.colFacturaLinea, Me.colId, Me.codigoDataGridView, Me.colCodProv, Me.colDescripcion, Me.colServicio, Me.colGastoTipo, Me.colEntidad, Me.colVencimiento, Me.colSucursal, Me.ivaDataGridView, Me.colSuntuarioPorcentaje, Me.colSuntuario})
        Me.dgvLineas.ContextMenuStrip = Me.cmsLineas
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLineas.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvLineas.Location = New System.Drawing.Point(10, 298)
        Me.dgvLineas.Name = "dgvLineas"
        Me.dgvLineas.ReadOnly = True
        Me.dgvLineas.RowHeadersVisible = False
        Me.dgvLineas.RowHeadersWidth = 20
        Me.dgvLineas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvLineas.Size = New System.Drawing.Size(670, 183)
        Me.dgvLineas.TabIndex = 3
        '
        'colCantidad
        '
        Me.colCantidad.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCantidad.DataPropertyName = "cantidad"
        Me.colCantidad.HeaderText = "Cant"
        Me.colCantidad.Name = "colCantidad"
        Me.colCantidad.ReadOnly = True
        Me.colCantidad.Width = 59
        '
        'colFacturaLinea
        '
        Me.colFacturaLinea.DataPropertyName = "factura_linea"
        Me.colFacturaLinea.HeaderText = "FacturaLinea"
        Me.colFacturaLinea.Name = "colFacturaLinea"
        Me.colFacturaLinea.ReadOnly = True
        Me.colFacturaLinea.Visible = False
        '
        'colId
        '
        Me.colId.DataPropertyName = "id"
        Me.colId.HeaderText = "Id"
        Me.colId.Name = "colId"
        Me.colId.ReadOnly = True
        Me.colId.Visible = False
        '
        'codigoDataGridView
        '
        Me.codigoDataGridView.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.codigoDataGridView.DataPropertyName = "cod_bar"
        Me.codigoDataGridView.HeaderText = "Codigo"
        Me.codigoDataGridView.Name = "codigoDataGridView"
        Me.codigoDataGridView.ReadOnly = True
        Me.codigoDataGridView.Width = 72
        '
        'colCodProv
        '
        Me.colCodProv.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCodProv.DataPropertyName = "vCodProvAdic"
        Me.colCodProv.HeaderText = "Cod Prov"
        Me.colCodProv.Name = "colCodProv"
        Me.colCodProv.ReadOnly = True
        Me.colCodProv.Width = 85
        '
        'colDescripcion
        '
        Me.colDescripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colDescripcion.DataPropertyName = "descripcion"
        Me.colDescripcion.HeaderText = "Descripcion"
        Me.colDescripcion.Name = "colDescripcion"
        Me.colDescripcion.ReadOnly = True
        Me.colDescripcion.Width = 170
        '
        'colServicio
        '
        Me.colServicio.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colServicio.DataPropertyName = "vServicio"
        Me.colServicio.HeaderText = "Concepto"
        Me.colServicio.Name = "colServicio"
        Me.colServicio.ReadOnly = True
        Me.colServicio.Visible = False
        '
        'colGastoTipo
        '
        Me.colGastoTipo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colGastoTipo.DataPropertyName = "vGastoTipo"
        Me.colGastoTipo.HeaderText = "Gasto"
        Me.colGastoTipo.Name = "colGastoTipo"
        Me.colGastoTipo.ReadOnly = True
        Me.colGastoTipo.Width = 65
        '
        'colEntidad
        '
        Me.colEntidad.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colEntidad.DataPropertyName = "vEntidad"
        Me.colEntidad.HeaderText = "Centro de Costos"
        Me.colEntidad.Name = "colEntidad"
        Me.colEntidad.ReadOnly = True
        Me.colEntidad.Width = 132
        '
        'colVencimiento
        '
        Me.colVencimiento.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colVencimiento.DataPropertyName = "vencimiento"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.colVencimiento.DefaultCellStyle = DataGridViewCellStyle2
        Me.colVencimiento.HeaderText = "Período"
        Me.colVencimiento.Name = "colVencimiento"
        Me.colVencimiento.ReadOnly = True
        Me.colVencimiento.Width = 75
        '
        'colSucursal
        '
        Me.colSucursal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colSucursal.DataPropertyName = "vSucursal"
        Me.colSucursal.HeaderText = "Sucursal"
        Me.colSucursal.Name = "colSucursal"
        Me.colSucursal.ReadOnly = True
        Me.colSucursal.Width = 81
        '
        'ivaDataGridView
        '
        Me.ivaDataGridView.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ivaDataGridView.DataPropertyName = "iva"
        Me.ivaDataGridView.HeaderText = "IVA"
        Me.ivaDataGridView.Name = "ivaDataGridView"
        Me.ivaDataGridView.ReadOnly = True
        Me.ivaDataGridView.Width = 53
        '
        'colSuntuarioPorcentaje
        '
        Me.colSuntuarioPorcentaje.DataPropertyName = "suntuarioP"
        Me.colSuntuarioPorcentaje.HeaderText = "Suntuario"
        Me.colSuntuarioPorcentaje.Name = "colSuntuarioPorcentaje"
        Me.colSuntuarioPorcentaje.ReadOnly = True
        Me.colSuntuarioPorcentaje.Visible = False
        Me.colSuntuarioPorcentaje.Width = 70
        '
        'colSuntuario
        '
        Me.colSuntuario.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colSuntuario.DataPropertyName = "suntuario"
        Me.colSuntuario.HeaderText = "Suntuario"
        Me.colSuntuario.Name = "colSuntuario"
        Me.colSuntuario.ReadOnly = True
        Me.colSuntuario.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSuntuario.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colSuntuario.Width = 35
        '
        'cmsLineas
        '
        Me.cmsLineas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificarIva, Me.btnModificarLinea, Me.btnQuitarLinea, Me.btnSeparador, Me.btnModificarImporte})
        Me.cmsLineas.Name = "ProductoContextMenuStrip"
        Me.cmsLineas.Size = New System.Drawing.Size(144, 98)
        '
        'btnModificarIva
        '
        Me.btnModificarIva.Image = CType(resources.GetObject("btnModificarIva.Image"), System.Drawing.Image)
        Me.btnModificarIva.Name = "btnModificarIva"
        Me.btnModificarIva.Size = New System.Drawing.Size(143, 22)
        Me.btnModificarIva.Text = "Modificar Iva"
        '
        'btnModificarLinea
        '
        Me.btnModificarLinea.Image = CType(resources.GetObject("btnModificarLinea.Image"), System.Drawing.Image)
        Me.btnModificarLinea.Name = "btnModificarLinea"
        Me.btnModificarLinea.Size = New System.Drawing.Size(143, 22)
        Me.btnModificarLinea.Text = "Modificar"
        '
        'btnQuitarLinea
        '
        Me.btnQuitarLinea.Image = CType(resources.GetObject("btnQuitarLinea.Image"), System.Drawing.Image)
        Me.btnQuitarLinea.Name = "btnQuitarLinea"
        Me.btnQuitarLinea.Size = New System.Drawing.Size(143, 22)
        Me.btnQuitarLinea.Text = "Quitar"
        '
        'btnSeparador
        '
        Me.btnSeparador.Name = "btnSeparador"
        Me.btnSeparador.Size = New System.Drawing.Size(140, 6)
        '
        'btnModificarImporte
        '
        Me.btnModificarImporte.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnCambiarMoneda})
        Me.btnModificarImporte.Image = CType(resources.GetObject("btnModificarImporte.Image"), System.Drawing.Image)
        Me.btnModificarImporte.Name = "btnModificarImporte"
        Me.btnModificarImporte.Size = New System.Drawing.Size(143, 22)
        Me.btnModificarImporte.Text = "Importes"
        '
        'btnCambiarMoneda
        '
        Me.btnCambiarMoneda.Name = "btnCambiarMoneda"
        Me.btnCambiarMoneda.Size = New System.Drawing.Size(166, 22)
        Me.btnCambiarMoneda.Text = "Cambiar Moneda"
        '
        'btnConfirmar
        '
        Me.btnConfirmar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfirmar.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfirmar.Location = New System.Drawing.Point(488, 594)
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Size = New System.Drawing.Size(93, 23)
        Me.btnConfirmar.TabIndex = 8
        Me.btnConfirmar.Text = "&Guardar"
        Me.btnConfirmar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.Location = New System.Drawing.Point(587, 594)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(93, 23)
        Me.btnCancelar.TabIndex = 9
        Me.btnCancelar.Text = "&Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.tlpTotales)
        Me.GroupBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(462, 487)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(218, 100)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Totales"
        '
        'tlpTotales
        '
        Me.tlpTotales.ColumnCount = 2
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.67924!))
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 61.32076!))
        Me.tlpTotales.Controls.Add(Me.Label23, 0, 0)
        Me.tlpTotales.Controls.Add(Me.lblTotalBruto, 1, 0)
        Me.tlpTotales.Controls.Add(Me.lblTotalBonif2, 0, 1)
        Me.tlpTotales.Controls.Add(Me.lblTotIva, 1, 1)
        Me.tlpTotales.Controls.Add(Me.lblTotalFactura, 1, 4)
        Me.tlpTotales.Controls.Add(Me.Label20, 0, 4)
        Me.tlpTotales.Controls.Add(Me.Label21, 0, 3)
        Me.tlpTotales.Controls.Add(Me.lblTotImpuestos, 1, 3)
        Me.tlpTotales.Controls.Add(Me.Label30, 0, 2)
        Me.tlpTotales.Controls.Add(Me.lblTotSunt, 1, 2)
        Me.tlpTotales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpTotales.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpTotales.Location = New System.Drawing.Point(3, 17)
        Me.tlpTotales.Name = "tlpTotales"
        Me.tlpTotales.RowCount = 5
        Me.tlpTotales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTotales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTotales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTotales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTotales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTotales.Size = New System.Drawing.Size(212, 80)
        Me.tlpTotales.TabIndex = 192
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label23.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(3, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(75, 16)
        Me.Label23.TabIndex = 192
        Me.Label23.Text = "Bruto:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalBruto
        '
        Me.lblTotalBruto.AutoSize = True
        Me.lblTotalBruto.BackColor = System.Drawing.Color.Transparent
        Me.lblTotalBruto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotalBruto.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalBruto.ForeColor = System.Drawing.Color.White
        Me.lblTotalBruto.Location = New System.Drawing.Point(84, 0)
        Me.lblTotalBruto.Name = "lblTotalBruto"
        Me.lblTotalBruto.Size = New System.Drawing.Size(125, 16)
        Me.lblTotalBruto.TabIndex = 185
        Me.lblTotalBruto.Text = "$1111"
        Me.lblTotalBruto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalBonif2
        '
        Me.lblTotalBonif2.AutoSize = True
        Me.lblTotalBonif2.BackColor = System.Drawing.Color.Transparent
        Me.lblTotalBonif2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotalBonif2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalBonif2.ForeColor = System.Drawing.Color.White
        Me.lblTotalBonif2.Location = New System.Drawing.Point(3, 16)
        Me.lblTotalBonif2.Name = "lblTotalBonif2"
        Me.lblTotalBonif2.Size = New System.Drawing.Size(75, 16)
        Me.lblTotalBonif2.TabIndex = 194
        Me.lblTotalBonif2.Text = "Iva:"
        Me.lblTotalBonif2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotIva
        '
        Me.lblTotIva.AutoSize = True
        Me.lblTotIva.BackColor = System.Drawing.Color.Transparent
        Me.lblTotIva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotIva.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotIva.ForeColor = System.Drawing.Color.White
        Me.lblTotIva.Location = New System.Drawing.Point(84, 16)
        Me.lblTotIva.Name = "lblTotIva"
        Me.lblTotIva.Size = New System.Drawing.Size(125, 16)
        Me.lblTotIva.TabIndex = 195
        Me.lblTotIva.Text = "$111111"
        Me.lblTotIva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalFactura
        '
        Me.lblTotalFactura.AutoSize = True
        Me.lblTotalFactura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotalFactura.ForeColor = System.Drawing.Color.White
        Me.ErrorProvider1.SetIconAlignment(Me.lblTotalFactura, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.lblTotalFactura.Location = New System.Drawing.Point(84, 64)
        Me.lblTotalFactura.Name = "lblTotalFactura"
        Me.lblTotalFactura.Size = New System.Drawing.Size(125, 16)
        Me.lblTotalFactura.TabIndex = 199
        Me.lblTotalFactura.Text = "$9999,99"
        Me.lblTotalFactura.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label20.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(3, 64)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(75, 16)
        Me.Label20.TabIndex = 198
        Me.Label20.Text = "Total Fact.:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label21.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(3, 48)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(75, 16)
        Me.Label21.TabIndex = 196
        Me.Label21.Text = "Imp.:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotImpuestos
        '
        Me.lblTotImpuestos.AutoSize = True
        Me.lblTotImpuestos.BackColor = System.Drawing.Color.Transparent
        Me.lblTotImpuestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotImpuestos.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotImpuestos.ForeColor = System.Drawing.Color.White
        Me.lblTotImpuestos.Location = New System.Drawing.Point(84, 48)
        Me.lblTotImpuestos.Name = "lblTotImpuestos"
        Me.lblTotImpuestos.Size = New System.Drawing.Size(125, 16)
        Me.lblTotImpuestos.TabIndex = 197
        Me.lblTotImpuestos.Text = "$2345"
        Me.lblTotImpuestos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label30.ForeColor = System.Drawing.Color.White
        Me.Label30.Location = New System.Drawing.Point(3, 32)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(75, 16)
        Me.Label30.TabIndex = 200
        Me.Label30.Text = "Sunt:"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotSunt
        '
        Me.lblTotSunt.AutoSize = True
        Me.lblTotSunt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotSunt.ForeColor = System.Drawing.Color.White
        Me.lblTotSunt.Location = New System.Drawing.Point(84, 32)
        Me.lblTotSunt.Name = "lblTotSunt"
        Me.lblTotSunt.Size = New System.Drawing.Size(125, 16)
        Me.lblTotSunt.TabIndex = 201
        Me.lblTotSunt.Text = "$0,00"
        Me.lblTotSunt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbxFacturaImpuesto
        '
        Me.gbxFacturaImpuesto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbxFacturaImpuesto.Controls.Add(Me.btnFacturaImpuesto)
        Me.gbxFacturaImpuesto.Controls.Add(Me.Label22)
        Me.gbxFacturaImpuesto.Controls.Add(Me.dgvFacturaImpuesto)
        Me.gbxFacturaImpuesto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxFacturaImpuesto.Location = New System.Drawing.Point(10, 487)
        Me.gbxFacturaImpuesto.Name = "gbxFacturaImpuesto"
        Me.gbxFacturaImpuesto.Size = New System.Drawing.Size(214, 130)
        Me.gbxFacturaImpuesto.TabIndex = 4
        Me.gbxFacturaImpuesto.TabStop = False
        Me.gbxFacturaImpuesto.Text = "Impuestos y Bonificaciones"
        '
        'btnFacturaImpuesto
        '
        Me.btnFacturaImpuesto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFacturaImpuesto.Image = CType(resources.GetObject("btnFacturaImpuesto.Image"), System.Drawing.Image)
        Me.btnFacturaImpuesto.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFacturaImpuesto.Location = New System.Drawing.Point(176, 0)
        Me.btnFacturaImpuesto.Name = "btnFacturaImpuesto"
        Me.btnFacturaImpuesto.Size = New System.Drawing.Size(27, 20)
        Me.btnFacturaImpuesto.TabIndex = 166
        Me.btnFacturaImpuesto.UseVisualStyleBackColor = True
        Me.btnFacturaImpuesto.Visible = False
        '
        'Label22
        '
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(243, 109)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(82, 18)
        Me.Label22.TabIndex = 162
        Me.Label22.Text = "Total: $0"
        '
        'dgvFacturaImpuesto
        '
        Me.dgvFacturaImpuesto.AllowUserToAddRows = False
        Me.dgvFacturaImpuesto.AllowUserToDeleteRows = False
        Me.dgvFacturaImpuesto.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvFacturaImpuesto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFacturaImpuesto.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturaImpuesto.ColumnHeadersVisible = False
        Me.dgvFacturaImpuesto.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colImpuestoImporte})
        Me.dgvFacturaImpuesto.ContextMenuStrip = Me.cmsFacturaImpuesto
        Me.dgvFacturaImpuesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFacturaImpuesto.Location = New System.Drawing.Point(3, 17)
        Me.dgvFacturaImpuesto.Name = "dgvFacturaImpuesto"
        Me.dgvFacturaImpuesto.ReadOnly = True
        Me.dgvFacturaImpuesto.RowHeadersVisible = False
        Me.dgvFacturaImpuesto.Size = New System.Drawing.Size(208, 110)
        Me.dgvFacturaImpuesto.TabIndex = 0
        '
        'colImpuestoImporte
        '
        Me.colImpuestoImporte.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colImpuestoImporte.DataPropertyName = "v_ImpuestoImporte"
        Me.colImpuestoImporte.HeaderText = "Impuesto"
        Me.colImpuestoImporte.Name = "colImpuestoImporte"
        Me.colImpuestoImporte.ReadOnly = True
        Me.colImpuestoImporte.Visible = False
        '
        'cmsFacturaImpuesto
        '
        Me.cmsFacturaImpuesto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAgregarImpuesto, Me.btnModificarImpuesto, Me.btnQuitarImpuesto})
        Me.cmsFacturaImpuesto.Name = "cmsFacturaImpuesto"
        Me.cmsFacturaImpuesto.Size = New System.Drawing.Size(126, 70)
        '
        'btnAgregarImpuesto
        '
        Me.btnAgregarImpuesto.Image = CType(resources.GetObject("btnAgregarImpuesto.Image"), System.Drawing.Image)
        Me.btnAgregarImpuesto.Name = "btnAgregarImpuesto"
        Me.btnAgregarImpuesto.Size = New System.Drawing.Size(125, 22)
        Me.btnAgregarImpuesto.Text = "Agregar"
        '
        'btnModificarImpuesto
        '
        Me.btnModificarImpuesto.Image = CType(resources.GetObject("btnModificarImpuesto.Image"), System.Drawing.Image)
        Me.btnModificarImpuesto.Name = "btnModificarImpuesto"
        Me.btnModificarImpuesto.Size = New System.Drawing.Size(125, 22)
        Me.btnModificarImpuesto.Text = "Modificar"
        '
        'btnQuitarImpuesto
        '
        Me.btnQuitarImpuesto.Image = CType(resources.GetObject("btnQuitarImpuesto.Image"), System.Drawing.Image)
        Me.btnQuitarImpuesto.Name = "btnQuitarImpuesto"
        Me.btnQuitarImpuesto.Size = New System.Drawing.Size(125, 22)
        Me.btnQuitarImpuesto.Text = "Quitar"
        '
        'gbxFacturaExtra
        '
        Me.gbxFacturaExtra.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxFacturaExtra.Controls.Add(Me.chkSinDeuda)
        Me.gbxFacturaExtra.Controls.Add(Me.btnFacturaExtra)
        Me.gbxFacturaExtra.Controls.Add(Me.dgvFacturaExtra)
        Me.gbxFacturaExtra.Controls.Add(Me.Label45)
        Me.gbxFacturaExtra.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxFacturaExtra.Location = New System.Drawing.Point(230, 487)
        Me.gbxFacturaExtra.Name = "gbxFacturaExtra"
        Me.gbxFacturaExtra.Size = New System.Drawing.Size(226, 130)
        Me.gbxFacturaExtra.TabIndex = 6
        Me.gbxFacturaExtra.TabStop = False
        Me.gbxFacturaExtra.Text = "Deuda"
        '
        'chkSinDeuda
        '
        Me.chkSinDeuda.AutoSize = True
        Me.chkSinDeuda.ForeColor = System.Drawing.Color.White
        Me.chkSinDeuda.Location = New System.Drawing.Point(7, 14)
        Me.chkSinDeuda.Name = "chkSinDeuda"
        Me.chkSinDeuda.Size = New System.Drawing.Size(85, 17)
        Me.chkSinDeuda.TabIndex = 167
        Me.chkSinDeuda.Text = "Sin Deuda"
        Me.chkSinDeuda.UseVisualStyleBackColor = True
        '
        'btnFacturaExtra
        '
        Me.btnFacturaExtra.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFacturaExtra.Image = CType(resources.GetObject("btnFacturaExtra.Image"), System.Drawing.Image)
        Me.btnFacturaExtra.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFacturaExtra.Location = New System.Drawing.Point(188, 0)
        Me.btnFacturaExtra.Name = "btnFacturaExtra"
        Me.btnFacturaExtra.Size = New System.Drawing.Size(27, 20)
        Me.btnFacturaExtra.TabIndex = 166
        Me.btnFacturaExtra.UseVisualStyleBackColor = True
        Me.btnFacturaExtra.Visible = False
        '
        'dgvFacturaExtra
        '
        Me.dgvFacturaExtra.AllowUserToAddRows = False
        Me.dgvFacturaExtra.AllowUserToDeleteRows = False
        Me.dgvFacturaExtra.AllowUserToResizeColumns = False
        Me.dgvFacturaExtra.AllowUserToResizeRows = False
        Me.dgvFacturaExtra.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFacturaExtra.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvFacturaExtra.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFacturaExtra.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturaExtra.ColumnHeadersVisible = False
        Me.dgvFacturaExtra.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colExtraMoneda, Me.colExtraImporte})
        Me.dgvFacturaExtra.ContextMenuStrip = Me.cmsFacturaExtra
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvFacturaExtra.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvFacturaExtra.Location = New System.Drawing.Point(3, 33)
        Me.dgvFacturaExtra.MultiSelect = False
        Me.dgvFacturaExtra.Name = "dgvFacturaExtra"
        Me.dgvFacturaExtra.ReadOnly = True
        Me.dgvFacturaExtra.RowHeadersVisible = False
        Me.dgvFacturaExtra.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFacturaExtra.Size = New System.Drawing.Size(220, 94)
        Me.dgvFacturaExtra.TabIndex = 164
        '
        'colExtraMoneda
        '
        Me.colExtraMoneda.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colExtraMoneda.DataPropertyName = "v_Moneda"
        Me.colExtraMoneda.HeaderText = "Moneda"
        Me.colExtraMoneda.Name = "colExtraMoneda"
        Me.colExtraMoneda.ReadOnly = True
        Me.colExtraMoneda.Width = 130
        '
        'colExtraImporte
        '
        Me.colExtraImporte.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colExtraImporte.DataPropertyName = "importe"
        Me.colExtraImporte.HeaderText = "Importe"
        Me.colExtraImporte.Name = "colExtraImporte"
        Me.colExtraImporte.ReadOnly = True
        Me.colExtraImporte.Width = 5
        '
        'cmsFacturaExtra
        '
        Me.cmsFacturaExtra.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAgregarExtra, Me.btnModificarExtra, Me.btnQuitarExtra})
        Me.cmsFacturaExtra.Name = "cmsFacturaExtra"
        Me.cmsFacturaExtra.Size = New System.Drawing.Size(126, 70)
        '
        'btnAgregarExtra
        '
        Me.btnAgregarExtra.Image = CType(resources.GetObject("btnAgregarExtra.Image"), System.Drawing.Image)
        Me.btnAgregarExtra.Name = "btnAgregarExtra"
        Me.btnAgregarExtra.Size = New System.Drawing.Size(125, 22)
        Me.btnAgregarExtra.Text = "Agregar"
        '
        'btnModificarExtra
        '
        Me.btnModificarExtra.Image = CType(resources.GetObject("btnModificarExtra.Image"), System.Drawing.Image)
        Me.btnModificarExtra.Name = "btnModificarExtra"
        Me.btnModificarExtra.Size = New System.Drawing.Size(125, 22)
        Me.btnModificarExtra.Text = "Modificar"
        '
        'btnQuitarExtra
        '
        Me.btnQuitarExtra.Image = CType(resources.GetObject("btnQuitarExtra.Image"), System.Drawing.Image)
        Me.btnQuitarExtra.Name = "btnQuitarExtra"
        Me.btnQuitarExtra.Size = New System.Drawing.Size(125, 22)
        Me.btnQuitarExtra.Text = "Quitar"
        '
        'Label45
        '
        Me.Label45.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(243, 109)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(82, 18)
        Me.Label45.TabIndex = 162
        Me.Label45.Text = "Total: $0"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'gbxTotalesOriginales
        '
        Me.gbxTotalesOriginales.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbxTotalesOriginales.Controls.Add(Me.dgvMonedasOriginales)
        Me.gbxTotalesOriginales.Location = New System.Drawing.Point(230, 352)
        Me.gbxTotalesOriginales.Name = "gbxTotalesOriginales"
        Me.gbxTotalesOriginales.Size = New System.Drawing.Size(237, 106)
        Me.gbxTotalesOriginales.TabIndex = 192
        Me.gbxTotalesOriginales.TabStop = False
        Me.gbxTotalesOriginales.Text = "Factura Original"
        Me.ToolTip1.SetToolTip(Me.gbxTotalesOriginales, "Deben respetarse estos totales")
        Me.gbxTotalesOriginales.Visible = False
        '
        'dgvMonedasOriginales
        '
        Me.dgvMonedasOriginales.AllowUserToAddRows = False
        Me.dgvMonedasOriginales.AllowUserToDeleteRows = False
        Me.dgvMonedasOriginales.AllowUserToResizeRows = False
        Me.dgvMonedasOriginales.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMonedasOriginales.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvMonedasOriginales.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.dgvMonedasOriginales.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMonedasOriginales.ColumnHeadersVisible = False
        Me.dgvMonedasOriginales.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIMMoneda, Me.colIMImporte, Me.colIMPesos})
        Me.dgvMonedasOriginales.Location = New System.Drawing.Point(6, 20)
        Me.dgvMonedasOriginales.MultiSelect = False
        Me.dgvMonedasOriginales.Name = "dgvMonedasOriginales"
        Me.dgvMonedasOriginales.ReadOnly = True
        Me.dgvMonedasOriginales.RowHeadersVisible = False
        Me.dgvMonedasOriginales.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMonedasOriginales.Size = New System.Drawing.Size(225, 80)
        Me.dgvMonedasOriginales.TabIndex = 184
        '
        'colIMMoneda
        '
        Me.colIMMoneda.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colIMMoneda.DataPropertyName = "vMoneda"
        Me.colIMMoneda.HeaderText = "Moneda"
        Me.colIMMoneda.Name = "colIMMoneda"
        Me.colIMMoneda.ReadOnly = True
        Me.colIMMoneda.Width = 5
        '
        'colIMImporte
        '
        Me.colIMImporte.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colIMImporte.DataPropertyName = "importe"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.colIMImporte.DefaultCellStyle = DataGridViewCellStyle4
        Me.colIMImporte.HeaderText = "Cantidad"
        Me.colIMImporte.Name = "colIMImporte"
        Me.colIMImporte.ReadOnly = True
        Me.colIMImporte.Width = 5
        '
        'colIMPesos
        '
        Me.colIMPesos.DataPropertyName = "vImportePesosAFecha"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "C2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.colIMPesos.DefaultCellStyle = DataGridViewCellStyle5
        Me.colIMPesos.HeaderText = "Subtotal Pesos"
        Me.colIMPesos.Name = "colIMPesos"
        Me.colIMPesos.ReadOnly = True
        Me.colIMPesos.Width = 5
        '
        'chkActualizarCatalogo
        '
        Me.chkActualizarCatalogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActualizarCatalogo.AutoSize = True
        Me.chkActualizarCatalogo.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActualizarCatalogo.Location = New System.Drawing.Point(230, 328)
        Me.chkActualizarCatalogo.Name = "chkActualizarCatalogo"
        Me.chkActualizarCatalogo.Size = New System.Drawing.Size(154, 18)
        Me.chkActualizarCatalogo.TabIndex = 193
        Me.chkActualizarCatalogo.Text = "Actualizar Catálogo"
        Me.ToolTip1.SetToolTip(Me.chkActualizarCatalogo, "Actualizar Catálogo de productos del proveedor con los costos de la factura")
        Me.chkActualizarCatalogo.UseVisualStyleBackColor = True
        Me.chkActualizarCatalogo.Visible = False
        '
        'erpAdvertencia
        '
        Me.erpAdvertencia.ContainerControl = Me
        Me.erpAdvertencia.Icon = CType(resources.GetObject("erpAdvertencia.Icon"), System.Drawing.Icon)
        '
        'lblFormaPago
        '
        Me.lblFormaPago.AutoSize = True
        Me.lblFormaPago.ForeColor = System.Drawing.Color.White
        Me.lblFormaPago.Location = New System.Drawing.Point(7, 26)
        Me.lblFormaPago.Name = "lblFormaPago"
        Me.lblFormaPago.Size = New System.Drawing.Size(98, 13)
        Me.lblFormaPago.TabIndex = 200
        Me.lblFormaPago.Text = "Forma de Pago:"
        '
        'gbxFormaPago
        '
        Me.gbxFormaPago.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxFormaPago.Controls.Add(Me.cbxFormaPago)
        Me.gbxFormaPago.Controls.Add(Me.lblFormaPago)
        Me.gbxFormaPago.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxFormaPago.Location = New System.Drawing.Point(230, 487)
        Me.gbxFormaPago.Name = "gbxFormaPago"
        Me.gbxFormaPago.Size = New System.Drawing.Size(226, 85)
        Me.gbxFormaPago.TabIndex = 5
        Me.gbxFormaPago.TabStop = False
        Me.gbxFormaPago.Text = "Pago por Caja Chica"
        Me.gbxFormaPago.Visible = False
        '
        'tmrBuscar
        '
        Me.tmrBuscar.Interval = 5000
        '
        'gbxBulto
        '
        Me.gbxBulto.Controls.Add(Me.tlpBulto)
        Me.gbxBulto.Location = New System.Drawing.Point(477, 352)
        Me.gbxBulto.Name = "gbxBulto"
        Me.gbxBulto.Size = New System.Drawing.Size(237, 78)
        Me.gbxBulto.TabIndex = 194
        Me.gbxBulto.TabStop = False
        Me.gbxBulto.Text = "Ingreso de Mercadería"
        Me.gbxBulto.Visible = False
        '
        'tlpBulto
        '
        Me.tlpBulto.ColumnCount = 2
        Me.tlpBulto.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpBulto.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpBulto.Controls.Add(Me.lblDifBulto, 1, 1)
        Me.tlpBulto.Controls.Add(Me.lblTitDifBulto, 0, 1)
        Me.tlpBulto.Controls.Add(Me.lblTotalBulto, 1, 0)
        Me.tlpBulto.Controls.Add(Me.lblTitTotalBulto, 0, 0)
        Me.tlpBulto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBulto.Location = New System.Drawing.Point(3, 17)
        Me.tlpBulto.Name = "tlpBulto"
        Me.tlpBulto.RowCount = 2
        Me.tlpBulto.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBulto.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tlpBulto.Size = New System.Drawing.Size(231, 58)
        Me.tlpBulto.TabIndex = 0
        '
        'lblDifBulto
        '
        Me.lblDifBulto.AutoSize = True
        Me.lblDifBulto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDifBulto.Location = New System.Drawing.Point(118, 29)
        Me.lblDifBulto.Name = "lblDifBulto"
        Me.lblDifBulto.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.lblDifBulto.Size = New System.Drawing.Size(110, 29)
        Me.lblDifBulto.TabIndex = 3
        Me.lblDifBulto.Text = "Label31"
        Me.lblDifBulto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTitDifBulto
        '
        Me.lblTitDifBulto.AutoSize = True
        Me.lblTitDifBulto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitDifBulto.Location = New System.Drawing.Point(3, 29)
        Me.lblTitDifBulto.Name = "lblTitDifBulto"
        Me.lblTitDifBulto.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.lblTitDifBulto.Size = New System.Drawing.Size(109, 29)
        Me.lblTitDifBulto.TabIndex = 2
        Me.lblTitDifBulto.Text = "Label28"
        Me.lblTitDifBulto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalBulto
        '
        Me.lblTotalBulto.AutoSize = True
        Me.lblTotalBulto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotalBulto.Location = New System.Drawing.Point(118, 0)
        Me.lblTotalBulto.Name = "lblTotalBulto"
        Me.lblTotalBulto.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.lblTotalBulto.Size = New System.Drawing.Size(110, 29)
        Me.lblTotalBulto.TabIndex = 1
        Me.lblTotalBulto.Text = "Label31"
        Me.lblTotalBulto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTitTotalBulto
        '
        Me.lblTitTotalBulto.AutoSize = True
        Me.lblTitTotalBulto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitTotalBulto.Location = New System.Drawing.Point(3, 0)
        Me.lblTitTotalBulto.Name = "lblTitTotalBulto"
        Me.lblTitTotalBulto.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.lblTitTotalBulto.Size = New System.Drawing.Size(109, 29)
        Me.lblTitTotalBulto.TabIndex = 0
        Me.lblTitTotalBulto.Text = "Label28"
        Me.lblTitTotalBulto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'erpLineas
        '
        Me.erpLineas.ContainerControl = Me
        '
        'FrmRegistracionProv
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(690, 629)
        Me.Controls.Add(Me.gbxBulto)
        Me.Controls.Add(Me.chkActualizarCatalogo)
        Me.Controls.Add(Me.gbxTotalesOriginales)
        Me.Controls.Add(Me.gbxFacturaImpuesto)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.pnlRojo)
        Me.Controls.Add(Me.pnlAzul)
        Me.Controls.Add(Me.pnlVerde)
        Me.Controls.Add(Me.dgvLineas)
        Me.Controls.Add(Me.tbcLineas)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbxFormaPago)
        Me.Controls.Add(Me.gbxFacturaExtra)
        Me.Controls.Add(Me.gbxComprobante)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "FrmRegistracionProv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registración"
        Me.gbxComprobante.ResumeLayout(False)
        Me.gbxComprobante.PerformLayout()
        Me.pnlFecha.ResumeLayout(False)
        Me.pnlFecha.PerformLayout()
        Me.pnlChkVencim.ResumeLayout(False)
        Me.pnlChkVencim.PerformLayout()
        Me.pnlVencimiento.ResumeLayout(False)
        Me.pnlNro1.ResumeLayout(False)
        Me.pnlNro1.PerformLayout()
        Me.cmsNroFac.ResumeLayout(False)
        Me.pnlNro2.ResumeLayout(False)
        Me.pnlNro2.PerformLayout()
        Me.pnlTipo.ResumeLayout(False)
        Me.pnlTipo.PerformLayout()
        CType(Me.nudRecordatorio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tbcLineas.ResumeLayout(False)
        Me.tbpMercaderia.ResumeLayout(False)
        Me.tbpMercaderia.PerformLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpConcepto.ResumeLayout(False)
        Me.tbpConcepto.PerformLayout()
        Me.tbpGasto.ResumeLayout(False)
        Me.tbpGasto.PerformLayout()
        Me.pnlNroOrden.ResumeLayout(False)
        Me.pnlNroOrden.PerformLayout()
        CType(Me.nudCantGasto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpRemito.ResumeLayout(False)
        Me.tbpChequeRech.ResumeLayout(False)
        Me.tbpServicio.ResumeLayout(False)
        Me.tbpServicio.PerformLayout()
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsLineas.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.tlpTotales.ResumeLayout(False)
        Me.tlpTotales.PerformLayout()
        Me.gbxFacturaImpuesto.ResumeLayout(False)
        Me.gbxFacturaImpuesto.PerformLayout()
        CType(Me.dgvFacturaImpuesto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsFacturaImpuesto.ResumeLayout(False)
        Me.gbxFacturaExtra.ResumeLayout(False)
        Me.gbxFacturaExtra.PerformLayout()
        CType(Me.dgvFacturaExtra, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsFacturaExtra.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxTotalesOriginales.ResumeLayout(False)
        CType(Me.dgvMonedasOriginales, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.erpAdvertencia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxFormaPago.ResumeLayout(False)
        Me.gbxFormaPago.PerformLayout()
        Me.gbxBulto.ResumeLayout(False)
        Me.tlpBulto.ResumeLayout(False)
        Me.tlpBulto.PerformLayout()
        CType(Me.erpLineas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
