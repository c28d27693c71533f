Partial Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFacturaCompraCantidad))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gbxComprobante = New System.Windows.Forms.GroupBox()
        Me.chkConIva = New System.Windows.Forms.CheckBox()
        Me.chkVencimiento = New System.Windows.Forms.CheckBox()
        Me.dtpVencimiento = New System.Windows.Forms.DateTimePicker()
        Me.txtObservaciones = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtComprobante2 = New System.Windows.Forms.TextBox()
        Me.txtComprobante1 = New System.Windows.Forms.TextBox()
        Me.dtpFecha = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxTipo = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.numCant = New System.Windows.Forms.NumericUpDown()
        Me.lblIvaProducto = New System.Windows.Forms.Label()
        Me.cbxIvaProducto = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDescProd = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmsLineas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnModificarPrecio = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnModificarLinea = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarProducto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmsAccionesFactura = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImportarFacturaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnImportarFacturaIA = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnAgregarProducto = New System.Windows.Forms.Button()
        Me.btnCancelarProducto = New System.Windows.Forms.Button()
        Me.btnAgregarConcepto = New System.Windows.Forms.Button()
        Me.btnCancelarConcepto = New System.Windows.Forms.Button()
        Me.btnAgregarGasto = New System.Windows.Forms.Button()
        Me.btnCancelarGasto = New System.Windows.Forms.Button()
        Me.chkActualizarCosto = New System.Windows.Forms.CheckBox()
        Me.dtpVencimientoGastos = New System.Windows.Forms.DateTimePicker()
        Me.cbxSucursalGasto = New System.Windows.Forms.ComboBox()
        Me.pnlMercaderia = New System.Windows.Forms.Panel()
        Me.rbtnSubTotal = New System.Windows.Forms.RadioButton()
        Me.rbtnBonif = New System.Windows.Forms.RadioButton()
        Me.spcUtilDesc = New System.Windows.Forms.SplitContainer()
        Me.lblPorcUtil = New System.Windows.Forms.Label()
        Me.lblUtilidadProducto = New System.Windows.Forms.Label()
        Me.txtUtilidadProducto = New System.Windows.Forms.TextBox()
        Me.txtSubTotal = New System.Windows.Forms.TextBox()
        Me.txtNroRemito2 = New System.Windows.Forms.TextBox()
        Me.txtNroRemito1 = New System.Windows.Forms.TextBox()
        Me.lblNroRemito = New System.Windows.Forms.Label()
        Me.txtCodigoProducto = New System.Windows.Forms.TextBox()
        Me.cbxBonif = New System.Windows.Forms.ComboBox()
        Me.txtBonifProd = New System.Windows.Forms.TextBox()
        Me.lblTitCostoProd = New System.Windows.Forms.Label()
        Me.txtCostoProducto = New System.Windows.Forms.TextBox()
        Me.btnBuscarProducto = New System.Windows.Forms.Button()
        Me.txtCotizacion = New System.Windows.Forms.TextBox()
        Me.lblCotiz = New System.Windows.Forms.Label()
        Me.pnlConcepto = New System.Windows.Forms.Panel()
        Me.txtCostoConcepto = New System.Windows.Forms.TextBox()
        Me.txtServicio = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblTitCostoConc = New System.Windows.Forms.Label()
        Me.cbxServicio = New System.Windows.Forms.ComboBox()
        Me.lblConcepto = New System.Windows.Forms.Label()
        Me.cbxIvaConcepto = New System.Windows.Forms.ComboBox()
        Me.lblIvaConcepto = New System.Windows.Forms.Label()
        Me.pnlChequesRech = New System.Windows.Forms.Panel()
        Me.btnBuscarCheque = New System.Windows.Forms.Button()
        Me.pnlGasto = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.nudCantGasto = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cbxCentroCosto = New System.Windows.Forms.ComboBox()
        Me.lblTitCostoGasto = New System.Windows.Forms.Label()
        Me.txtCostoGasto = New System.Windows.Forms.TextBox()
        Me.txtGasto = New System.Windows.Forms.TextBox()
        Me.cbxGasto = New System.Windows.Forms.ComboBox()
        Me.cbxIvaGasto = New System.Windows.Forms.ComboBox()
        Me.lblIvaGasto = New System.Windows.Forms.Label()
        Me.pnlRemito = New System.Windows.Forms.Panel()
        Me.btnBuscarRemito = New System.Windows.Forms.Button()
        Me.cmsFacturaImpuesto = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnAgregarImpuesto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarImpuesto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarImpuesto = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblTotalFactura = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lblTotalBruto = New System.Windows.Forms.Label()
        Me.label234 = New System.Windows.Forms.Label()
        Me.lblTotIva = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblTotImpuestos = New System.Windows.Forms.Label()
        Me.tabOpciones = New System.Windows.Forms.TabControl()
        Me.tabProducto = New System.Windows.Forms.TabPage()
        Me.tabServicio = New System.Windows.Forms.TabPage()
        Me.tabGasto = New System.Windows.Forms.TabPage()
        Me.tabRemito = New System.Windows.Forms.TabPage()
        Me.tabCheque = New System.Windows.Forms.TabPage()
        Me.dgvLineas = New System.Windows.Forms.DataGridView()
        Me.nro_remito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cod_bar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cantidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.descripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostoSIVA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vSubtotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.periodo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonifPosta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonificacion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonifPorc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vMontoIvaPeso = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUtilidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vPrecioVtaProdStock = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSubtotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSubtotalConIva = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.DataPropertyName = "vSubtotalAFecha", .HeaderText = "Sub Total c/Iva", .Name = "colSubtotalConIva", .ReadOnly = True}
        Me.lklDetallarPago = New System.Windows.Forms.LinkLabel() With {.AutoSize = True, .Location = New System.Drawing.Point(210, 100), .Name = "lklDetallarPago", .Text = "Vencimientos"}
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pbxAutorizarActualizarCostos = New System.Windows.Forms.PictureBox()
        Me.cmsMonedas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CargarLasMonedasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlMoneda = New System.Windows.Forms.Panel()
        Me.btnMoneda = New System.Windows.Forms.Button()
        Me.lblTitMoneda = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnAceptar = New System.Windows.Forms.ToolStripSplitButton()
        Me.btnGuardarParcial = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCancelar = New System.Windows.Forms.ToolStripButton()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.dgvFacturaImpuesto = New System.Windows.Forms.DataGridView()
        Me.colImpuestoImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.btnFacturaImpuesto = New System.Windows.Forms.Button()
        Me.gbxFacturaExtra = New System.Windows.Forms.GroupBox()
        Me.GridFinder1 = New modFunciones.GridFinder()
        Me.gbxComprobante.SuspendLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsLineas.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.cmsAccionesFactura.SuspendLayout()
        Me.pnlMercaderia.SuspendLayout()
        CType(Me.spcUtilDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcUtilDesc.Panel1.SuspendLayout()
        Me.spcUtilDesc.Panel2.SuspendLayout()
        Me.spcUtilDesc.SuspendLayout()
        Me.pnlConcepto.SuspendLayout()
        Me.pnlChequesRech.SuspendLayout()
        Me.pnlGasto.SuspendLayout()
        CType(Me.nudCantGasto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRemito.SuspendLayout()
        Me.cmsFacturaImpuesto.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.tabOpciones.SuspendLayout()
        Me.tabProducto.SuspendLayout()
        Me.tabServicio.SuspendLayout()
        Me.tabGasto.SuspendLayout()
        Me.tabRemito.SuspendLayout()
        Me.tabCheque.SuspendLayout()
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.pbxAutorizarActualizarCostos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsMonedas.SuspendLayout()
        Me.pnlMoneda.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.dgvFacturaImpuesto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxFacturaExtra.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxComprobante
        '
        Me.gbxComprobante.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxComprobante.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxComprobante.Controls.Add(Me.chkConIva)
        Me.gbxComprobante.Controls.Add(Me.lklDetallarPago)
        Me.gbxComprobante.Controls.Add(Me.chkVencimiento)
        Me.gbxComprobante.Controls.Add(Me.dtpVencimiento)
        Me.gbxComprobante.Controls.Add(Me.txtObservaciones)
        Me.gbxComprobante.Controls.Add(Me.Label5)
        Me.gbxComprobante.Controls.Add(Me.txtComprobante2)
        Me.gbxComprobante.Controls.Add(Me.txtComprobante1)
        Me.gbxComprobante.Controls.Add(Me.dtpFecha)
        Me.gbxComprobante.Controls.Add(Me.Label4)
        Me.gbxComprobante.Controls.Add(Me.Label16)
        Me.gbxComprobante.Controls.Add(Me.Label3)
        Me.gbxComprobante.Controls.Add(Me.Label2)
        Me.gbxComprobante.Controls.Add(Me.cbxTipo)
        Me.gbxComprobante.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxComprobante.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxComprobante.Location = New System.Drawing.Point(464, 12)
        Me.gbxComprobante.Name = "gbxComprobante"
        Me.gbxComprobante.Size = New System.Drawing.Size(317, 167)
        Me.gbxComprobante.TabIndex = 0
        Me.gbxComprobante.TabStop = False
        Me.gbxComprobante.Text = "Datos Comprobante"
        '
        'chkConIva
        '
        Me.chkConIva.AutoSize = True
        Me.chkConIva.ForeColor = System.Drawing.Color.White
        Me.chkConIva.Location = New System.Drawing.Point(13, 80)
        Me.chkConIva.Name = "chkConIva"
        Me.chkConIva.Size = New System.Drawing.Size(61, 17)
        Me.chkConIva.TabIndex = 9
        Me.chkConIva.Text = "C/IVA"
        Me.chkConIva.UseVisualStyleBackColor = True
        '
        'chkVencimiento
        '
        Me.chkVencimiento.AutoSize = True
        Me.chkVencimiento.ForeColor = System.Drawing.Color.White
        Me.chkVencimiento.Location = New System.Drawing.Point(143, 69)
        Me.chkVencimiento.Name = "chkVencimiento"
        Me.chkVencimiento.Size = New System.Drawing.Size(54, 17)
        Me.chkVencimiento.TabIndex = 2
        Me.chkVencimiento.Text = "Vto.:"
        Me.chkVencimiento.UseVisualStyleBackColor = True
        '
        'dtpVencimiento
        '
        Me.dtpVencimiento.Enabled = False
        Me.dtpVencimiento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimiento.Location = New System.Drawing.Point(203, 66)
        Me.dtpVencimiento.Name = "dtpVencimiento"
        Me.dtpVencimiento.Size = New System.Drawing.Size(99, 21)
        Me.dtpVencimiento.TabIndex = 3
        '
        'txtObservaciones
        '
        Me.txtObservaciones.Location = New System.Drawing.Point(10, 116)
        Me.txtObservaciones.Multiline = True
        Me.txtObservaciones.Name = "txtObservaciones"
        Me.txtObservaciones.Size = New System.Drawing.Size(292, 44)
        Me.txtObservaciones.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(207, 94)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "-"
        '
        'txtComprobante2
        '
        Me.txtComprobante2.Location = New System.Drawing.Point(224, 90)
        Me.txtComprobante2.MaxLength = 8
        Me.txtComprobante2.Name = "txtComprobante2"
        Me.txtComprobante2.Size = New System.Drawing.Size(78, 21)
        Me.txtComprobante2.TabIndex = 5
        '
        'txtComprobante1
        '
        Me.txtComprobante1.Location = New System.Drawing.Point(155, 90)
        Me.txtComprobante1.MaxLength = 4
        Me.txtComprobante1.Name = "txtComprobante1"
        Me.txtComprobante1.Size = New System.Drawing.Size(48, 21)
        Me.txtComprobante1.TabIndex = 4
        '
        'dtpFecha
        '
        Me.dtpFecha.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha.Location = New System.Drawing.Point(203, 41)
        Me.dtpFecha.Name = "dtpFecha"
        Me.dtpFecha.Size = New System.Drawing.Size(99, 21)
        Me.dtpFecha.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(147, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Fecha:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(7, 100)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Observaciones:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(119, 93)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Nro:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(34, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Tipo:"
        '
        'cbxTipo
        '
        Me.cbxTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipo.DropDownWidth = 200
        Me.cbxTipo.FormattingEnabled = True
        Me.cbxTipo.Location = New System.Drawing.Point(76, 14)
        Me.cbxTipo.Name = "cbxTipo"
        Me.cbxTipo.Size = New System.Drawing.Size(226, 21)
        Me.cbxTipo.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(184, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 13)
        Me.Label9.TabIndex = 181
        Me.Label9.Text = "Cant.:"
        '
        'numCant
        '
        Me.numCant.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numCant.Location = New System.Drawing.Point(227, 20)
        Me.numCant.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.numCant.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numCant.Name = "numCant"
        Me.numCant.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.numCant.Size = New System.Drawing.Size(69, 21)
        Me.numCant.TabIndex = 2
        Me.numCant.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblIvaProducto
        '
        Me.lblIvaProducto.AutoSize = True
        Me.lblIvaProducto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIvaProducto.ForeColor = System.Drawing.Color.White
        Me.lblIvaProducto.Location = New System.Drawing.Point(24, 55)
        Me.lblIvaProducto.Name = "lblIvaProducto"
        Me.lblIvaProducto.Size = New System.Drawing.Size(31, 13)
        Me.lblIvaProducto.TabIndex = 176
        Me.lblIvaProducto.Text = "Iva:"
        '
        'cbxIvaProducto
        '
        Me.cbxIvaProducto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaProducto.FormattingEnabled = True
        Me.cbxIvaProducto.Location = New System.Drawing.Point(58, 51)
        Me.cbxIvaProducto.Name = "cbxIvaProducto"
        Me.cbxIvaProducto.Size = New System.Drawing.Size(98, 21)
        Me.cbxIvaProducto.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(2, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 174
        Me.Label1.Text = "Descripción:"
        '
        'txtDescProd
        '
        Me.txtDescProd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescProd.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescProd.Location = New System.Drawing.Point(83, 4)
        Me.txtDescProd.Name = "txtDescProd"
        Me.txtDescProd.Size = New System.Drawing.Size(108, 21)
        Me.txtDescProd.TabIndex = 2
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(3, 24)
        Me.Label13.Margin = New System.Windows.Forms.Padding(0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 173
        Me.Label13.Text = "Código:"
        '
        'cmsLineas
        '
        Me.cmsLineas.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.cmsLineas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificarPrecio, Me.ToolStripSeparator1, Me.btnModificarLinea, Me.btnQuitarProducto})
        Me.cmsLineas.Name = "ProductoContextMenuStrip"
        Me.cmsLineas.Size = New System.Drawing.Size(164, 82)
        '
        'btnModificarPrecio
        '
        Me.btnModificarPrecio.Image = My.Resources.Resources.modif
        Me.btnModificarPrecio.Name = "btnModificarPrecio"
        Me.btnModificarPrecio.Size = New System.Drawing.Size(163, 24)
        Me.btnModificarPrecio.Text = "Modificar Precio"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(160, 6)
        '
        'btnModificarLinea
        '
        Me.btnModificarLinea.Image = CType(resources.GetObject("btnModificarLinea.Image"), System.Drawing.Image)
        Me.btnModificarLinea.Name = "btnModificarLinea"
        Me.btnModificarLinea.Size = New System.Drawing.Size(163, 24)
        Me.btnModificarLinea.Text = "Modificar"
        '
        'btnQuitarProducto
        '
        Me.btnQuitarProducto.Image = CType(resources.GetObject("btnQuitarProducto.Image"), System.Drawing.Image)
        Me.btnQuitarProducto.Name = "btnQuitarProducto"
        Me.btnQuitarProducto.Size = New System.Drawing.Size(163, 24)
        Me.btnQuitarProducto.Text = "Quitar"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox1.ContextMenuStrip = Me.cmsAccionesFactura
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label19)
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
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(446, 167)
        Me.GroupBox1.TabIndex = 161
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Datos Proveedor"
        '
        'cmsAccionesFactura
        '
        Me.cmsAccionesFactura.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportarFacturaToolStripMenuItem, Me.btnImportarFacturaIA})
        Me.cmsAccionesFactura.Name = "cmsAccionesFactura"
        Me.cmsAccionesFactura.Size = New System.Drawing.Size(177, 48)
        '
        'ImportarFacturaToolStripMenuItem
        '
        Me.ImportarFacturaToolStripMenuItem.Name = "ImportarFacturaToolStripMenuItem"
        Me.ImportarFacturaToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ImportarFacturaToolStripMenuItem.Text = "Importar Factura"
        '
        'btnImportarFacturaIA
        '
        Me.btnImportarFacturaIA.Image = CType(resources.GetObject("btnImportarFacturaIA.Image"), System.Drawing.Image)
        Me.btnImportarFacturaIA.Name = "btnImportarFacturaIA"
        Me.btnImportarFacturaIA.Size = New System.Drawing.Size(176, 22)
        Me.btnImportarFacturaIA.Text = "Importar Factura IA"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(193, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 13)
        Me.Label8.TabIndex = 190
        Me.Label8.Text = "Costo"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(193, 94)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(39, 13)
        Me.Label19.TabIndex = 191
        Me.Label19.Text = "Bonif."
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbaRazonSocial
        '
        Me.lbaRazonSocial.AutoSize = True
        Me.lbaRazonSocial.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaRazonSocial.ForeColor = System.Drawing.Color.White
        Me.lbaRazonSocial.Location = New System.Drawing.Point(102, 21)
        Me.lbaRazonSocial.Name = "lbaRazonSocial"
        Me.lbaRazonSocial.Size = New System.Drawing.Size(41, 13)
        Me.lbaRazonSocial.TabIndex = 9
        Me.lbaRazonSocial.Text = "Empresa Ejemplo"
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
        Me.lbaTitular.AutoSize = True
        Me.lbaTitular.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaTitular.ForeColor = System.Drawing.Color.White
        Me.lbaTitular.Location = New System.Drawing.Point(65, 45)
        Me.lbaTitular.Name = "lbaTitular"
        Me.lbaTitular.Size = New System.Drawing.Size(119, 13)
        Me.lbaTitular.TabIndex = 7
        Me.lbaTitular.Text = "Pérez Juan"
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
        Me.lbaLegajo.AutoSize = True
        Me.lbaLegajo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaLegajo.ForeColor = System.Drawing.Color.White
        Me.lbaLegajo.Location = New System.Drawing.Point(66, 69)
        Me.lbaLegajo.Name = "lbaLegajo"
        Me.lbaLegajo.Size = New System.Drawing.Size(14, 13)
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
        Me.lbaCuit.AutoSize = True
        Me.lbaCuit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaCuit.ForeColor = System.Drawing.Color.White
        Me.lbaCuit.Location = New System.Drawing.Point(57, 94)
        Me.lbaCuit.Name = "lbaCuit"
        Me.lbaCuit.Size = New System.Drawing.Size(94, 13)
        Me.lbaCuit.TabIndex = 3
        Me.lbaCuit.Text = "20-00000000-0"
        '
        'lbaCuentaCte
        '
        Me.lbaCuentaCte.AutoSize = True
        Me.lbaCuentaCte.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbaCuentaCte.ForeColor = System.Drawing.Color.White
        Me.lbaCuentaCte.Location = New System.Drawing.Point(133, 119)
        Me.lbaCuentaCte.Name = "lbaCuentaCte"
        Me.lbaCuentaCte.Size = New System.Drawing.Size(14, 13)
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
        'btnAgregarProducto
        '
        Me.btnAgregarProducto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarProducto.Image = CType(resources.GetObject("btnAgregarProducto.Image"), System.Drawing.Image)
        Me.btnAgregarProducto.Location = New System.Drawing.Point(721, 15)
        Me.btnAgregarProducto.Name = "btnAgregarProducto"
        Me.btnAgregarProducto.Size = New System.Drawing.Size(30, 30)
        Me.btnAgregarProducto.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.btnAgregarProducto, "Agregar")
        Me.btnAgregarProducto.UseVisualStyleBackColor = True
        '
        'btnCancelarProducto
        '
        Me.btnCancelarProducto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarProducto.Image = CType(resources.GetObject("btnCancelarProducto.Image"), System.Drawing.Image)
        Me.btnCancelarProducto.Location = New System.Drawing.Point(722, 46)
        Me.btnCancelarProducto.Name = "btnCancelarProducto"
        Me.btnCancelarProducto.Size = New System.Drawing.Size(30, 30)
        Me.btnCancelarProducto.TabIndex = 11
        Me.btnCancelarProducto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnCancelarProducto, "Cancelar")
        Me.btnCancelarProducto.UseVisualStyleBackColor = True
        '
        'btnAgregarConcepto
        '
        Me.btnAgregarConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarConcepto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarConcepto.Image = CType(resources.GetObject("btnAgregarConcepto.Image"), System.Drawing.Image)
        Me.btnAgregarConcepto.Location = New System.Drawing.Point(722, 12)
        Me.btnAgregarConcepto.Name = "btnAgregarConcepto"
        Me.btnAgregarConcepto.Size = New System.Drawing.Size(30, 30)
        Me.btnAgregarConcepto.TabIndex = 170
        Me.btnAgregarConcepto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnAgregarConcepto, "Agregar Concepto")
        Me.btnAgregarConcepto.UseVisualStyleBackColor = True
        '
        'btnCancelarConcepto
        '
        Me.btnCancelarConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarConcepto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarConcepto.Image = CType(resources.GetObject("btnCancelarConcepto.Image"), System.Drawing.Image)
        Me.btnCancelarConcepto.Location = New System.Drawing.Point(722, 45)
        Me.btnCancelarConcepto.Name = "btnCancelarConcepto"
        Me.btnCancelarConcepto.Size = New System.Drawing.Size(30, 30)
        Me.btnCancelarConcepto.TabIndex = 171
        Me.btnCancelarConcepto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelarConcepto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnCancelarConcepto, "Cancelar Concepto")
        Me.btnCancelarConcepto.UseVisualStyleBackColor = True
        '
        'btnAgregarGasto
        '
        Me.btnAgregarGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarGasto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarGasto.Image = CType(resources.GetObject("btnAgregarGasto.Image"), System.Drawing.Image)
        Me.btnAgregarGasto.Location = New System.Drawing.Point(722, 12)
        Me.btnAgregarGasto.Name = "btnAgregarGasto"
        Me.btnAgregarGasto.Size = New System.Drawing.Size(30, 30)
        Me.btnAgregarGasto.TabIndex = 170
        Me.btnAgregarGasto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnAgregarGasto, "Agregar Concepto")
        Me.btnAgregarGasto.UseVisualStyleBackColor = True
        '
        'btnCancelarGasto
        '
        Me.btnCancelarGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarGasto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarGasto.Image = CType(resources.GetObject("btnCancelarGasto.Image"), System.Drawing.Image)
        Me.btnCancelarGasto.Location = New System.Drawing.Point(722, 46)
        Me.btnCancelarGasto.Name = "btnCancelarGasto"
        Me.btnCancelarGasto.Size = New System.Drawing.Size(30, 30)
        Me.btnCancelarGasto.TabIndex = 171
        Me.btnCancelarGasto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancelarGasto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnCancelarGasto, "Cancelar Concepto")
        Me.btnCancelarGasto.UseVisualStyleBackColor = True
        '
        'chkActualizarCosto
        '
        Me.chkActualizarCosto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActualizarCosto.AutoSize = True
        Me.chkActualizarCosto.Checked = True
        Me.chkActualizarCosto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActualizarCosto.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActualizarCosto.ForeColor = System.Drawing.Color.White
        Me.chkActualizarCosto.Location = New System.Drawing.Point(490, 568)
        Me.chkActualizarCosto.Name = "chkActualizarCosto"
        Me.chkActualizarCosto.Size = New System.Drawing.Size(108, 58)
        Me.chkActualizarCosto.TabIndex = 200
        Me.chkActualizarCosto.Text = "Actualizar" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Costos" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Productos"
        Me.ToolTip1.SetToolTip(Me.chkActualizarCosto, "Especifica si es necesario actualizar los costos brutos de los productos que se es" &
        "tan cargando en al factura." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Tener en cuenta que afectará al Precio de Venta si el mismo e" &
        "sta calculado.")
        Me.chkActualizarCosto.UseVisualStyleBackColor = True
        Me.chkActualizarCosto.Visible = False
        '
        'dtpVencimientoGastos
        '
        Me.dtpVencimientoGastos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpVencimientoGastos.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimientoGastos.Location = New System.Drawing.Point(408, 49)
        Me.dtpVencimientoGastos.Name = "dtpVencimientoGastos"
        Me.dtpVencimientoGastos.Size = New System.Drawing.Size(104, 21)
        Me.dtpVencimientoGastos.TabIndex = 201
        Me.ToolTip1.SetToolTip(Me.dtpVencimientoGastos, "Período")
        '
        'cbxSucursalGasto
        '
        Me.cbxSucursalGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSucursalGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSucursalGasto.DropDownWidth = 250
        Me.cbxSucursalGasto.FormattingEnabled = True
        Me.cbxSucursalGasto.Location = New System.Drawing.Point(557, 49)
        Me.cbxSucursalGasto.Name = "cbxSucursalGasto"
        Me.cbxSucursalGasto.Size = New System.Drawing.Size(158, 21)
        Me.cbxSucursalGasto.TabIndex = 203
        Me.ToolTip1.SetToolTip(Me.cbxSucursalGasto, "Sucursal")
        '
        'pnlMercaderia
        '
        Me.pnlMercaderia.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlMercaderia.Controls.Add(Me.rbtnSubTotal)
        Me.pnlMercaderia.Controls.Add(Me.rbtnBonif)
        Me.pnlMercaderia.Controls.Add(Me.spcUtilDesc)
        Me.pnlMercaderia.Controls.Add(Me.txtSubTotal)
        Me.pnlMercaderia.Controls.Add(Me.txtNroRemito2)
        Me.pnlMercaderia.Controls.Add(Me.txtNroRemito1)
        Me.pnlMercaderia.Controls.Add(Me.lblNroRemito)
        Me.pnlMercaderia.Controls.Add(Me.txtCodigoProducto)
        Me.pnlMercaderia.Controls.Add(Me.cbxBonif)
        Me.pnlMercaderia.Controls.Add(Me.txtBonifProd)
        Me.pnlMercaderia.Controls.Add(Me.lblTitCostoProd)
        Me.pnlMercaderia.Controls.Add(Me.btnAgregarProducto)
        Me.pnlMercaderia.Controls.Add(Me.txtCostoProducto)
        Me.pnlMercaderia.Controls.Add(Me.Label9)
        Me.pnlMercaderia.Controls.Add(Me.Label13)
        Me.pnlMercaderia.Controls.Add(Me.numCant)
        Me.pnlMercaderia.Controls.Add(Me.lblIvaProducto)
        Me.pnlMercaderia.Controls.Add(Me.btnBuscarProducto)
        Me.pnlMercaderia.Controls.Add(Me.cbxIvaProducto)
        Me.pnlMercaderia.Controls.Add(Me.btnCancelarProducto)
        Me.pnlMercaderia.Location = New System.Drawing.Point(3, 3)
        Me.pnlMercaderia.Name = "pnlMercaderia"
        Me.pnlMercaderia.Size = New System.Drawing.Size(755, 85)
        Me.pnlMercaderia.TabIndex = 182
        '
        'rbtnSubTotal
        '
        Me.rbtnSubTotal.AutoSize = True
        Me.rbtnSubTotal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtnSubTotal.Location = New System.Drawing.Point(631, 2)
        Me.rbtnSubTotal.Name = "rbtnSubTotal"
        Me.rbtnSubTotal.Size = New System.Drawing.Size(72, 17)
        Me.rbtnSubTotal.TabIndex = 194
        Me.rbtnSubTotal.TabStop = True
        Me.rbtnSubTotal.Text = "Subtotal"
        Me.rbtnSubTotal.UseVisualStyleBackColor = True
        '
        'rbtnBonif
        '
        Me.rbtnBonif.AutoSize = True
        Me.rbtnBonif.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtnBonif.Location = New System.Drawing.Point(508, 2)
        Me.rbtnBonif.Name = "rbtnBonif"
        Me.rbtnBonif.Size = New System.Drawing.Size(93, 17)
        Me.rbtnBonif.TabIndex = 193
        Me.rbtnBonif.TabStop = True
        Me.rbtnBonif.Text = "Bonificación"
        Me.rbtnBonif.UseVisualStyleBackColor = True
        '
        'spcUtilDesc
        '
        Me.spcUtilDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcUtilDesc.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spcUtilDesc.IsSplitterFixed = True
        Me.spcUtilDesc.Location = New System.Drawing.Point(161, 46)
        Me.spcUtilDesc.Name = "spcUtilDesc"
        '
        'spcUtilDesc.Panel1
        '
        Me.spcUtilDesc.Panel1.Controls.Add(Me.lblPorcUtil)
        Me.spcUtilDesc.Panel1.Controls.Add(Me.lblUtilidadProducto)
        Me.spcUtilDesc.Panel1.Controls.Add(Me.txtUtilidadProducto)
        '
        'spcUtilDesc.Panel2
        '
        Me.spcUtilDesc.Panel2.Controls.Add(Me.Label1)
        Me.spcUtilDesc.Panel2.Controls.Add(Me.txtDescProd)
        Me.spcUtilDesc.Size = New System.Drawing.Size(362, 31)
        Me.spcUtilDesc.SplitterDistance = 125
        Me.spcUtilDesc.SplitterWidth = 6
        Me.spcUtilDesc.TabIndex = 7
        '
        'lblPorcUtil
        '
        Me.lblPorcUtil.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPorcUtil.AutoSize = True
        Me.lblPorcUtil.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPorcUtil.ForeColor = System.Drawing.Color.White
        Me.lblPorcUtil.Location = New System.Drawing.Point(102, 9)
        Me.lblPorcUtil.Name = "lblPorcUtil"
        Me.lblPorcUtil.Size = New System.Drawing.Size(19, 13)
        Me.lblPorcUtil.TabIndex = 176
        Me.lblPorcUtil.Text = "%"
        '
        'lblUtilidadProducto
        '
        Me.lblUtilidadProducto.AutoSize = True
        Me.lblUtilidadProducto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUtilidadProducto.ForeColor = System.Drawing.Color.White
        Me.lblUtilidadProducto.Location = New System.Drawing.Point(1, 9)
        Me.lblUtilidadProducto.Name = "lblUtilidadProducto"
        Me.lblUtilidadProducto.Size = New System.Drawing.Size(30, 13)
        Me.lblUtilidadProducto.TabIndex = 176
        Me.lblUtilidadProducto.Text = "Util:"
        '
        'txtUtilidadProducto
        '
        Me.txtUtilidadProducto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUtilidadProducto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUtilidadProducto.Location = New System.Drawing.Point(31, 4)
        Me.txtUtilidadProducto.Name = "txtUtilidadProducto"
        Me.txtUtilidadProducto.Size = New System.Drawing.Size(65, 21)
        Me.txtUtilidadProducto.TabIndex = 1
        '
        'txtSubTotal
        '
        Me.txtSubTotal.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubTotal.Location = New System.Drawing.Point(618, 20)
        Me.txtSubTotal.Name = "txtSubTotal"
        Me.txtSubTotal.Size = New System.Drawing.Size(100, 21)
        Me.txtSubTotal.TabIndex = 6
        '
        'txtNroRemito2
        '
        Me.txtNroRemito2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNroRemito2.Location = New System.Drawing.Point(633, 51)
        Me.txtNroRemito2.MaxLength = 8
        Me.txtNroRemito2.Name = "txtNroRemito2"
        Me.txtNroRemito2.Size = New System.Drawing.Size(85, 21)
        Me.txtNroRemito2.TabIndex = 9
        '
        'txtNroRemito1
        '
        Me.txtNroRemito1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNroRemito1.Location = New System.Drawing.Point(580, 51)
        Me.txtNroRemito1.MaxLength = 4
        Me.txtNroRemito1.Name = "txtNroRemito1"
        Me.txtNroRemito1.Size = New System.Drawing.Size(48, 21)
        Me.txtNroRemito1.TabIndex = 8
        '
        'lblNroRemito
        '
        Me.lblNroRemito.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNroRemito.AutoSize = True
        Me.lblNroRemito.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNroRemito.ForeColor = System.Drawing.Color.White
        Me.lblNroRemito.Location = New System.Drawing.Point(525, 55)
        Me.lblNroRemito.Name = "lblNroRemito"
        Me.lblNroRemito.Size = New System.Drawing.Size(52, 13)
        Me.lblNroRemito.TabIndex = 190
        Me.lblNroRemito.Text = "Remito:"
        '
        'txtCodigoProducto
        '
        Me.txtCodigoProducto.Location = New System.Drawing.Point(58, 20)
        Me.txtCodigoProducto.Name = "txtCodigoProducto"
        Me.txtCodigoProducto.Size = New System.Drawing.Size(98, 21)
        Me.txtCodigoProducto.TabIndex = 0
        '
        'cbxBonif
        '
        Me.cbxBonif.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBonif.DropDownWidth = 60
        Me.cbxBonif.FormattingEnabled = True
        Me.cbxBonif.Location = New System.Drawing.Point(498, 20)
        Me.cbxBonif.Name = "cbxBonif"
        Me.cbxBonif.Size = New System.Drawing.Size(43, 21)
        Me.cbxBonif.TabIndex = 4
        '
        'txtBonifProd
        '
        Me.txtBonifProd.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBonifProd.Location = New System.Drawing.Point(547, 20)
        Me.txtBonifProd.Name = "txtBonifProd"
        Me.txtBonifProd.Size = New System.Drawing.Size(62, 21)
        Me.txtBonifProd.TabIndex = 5
        '
        'lblTitCostoProd
        '
        Me.lblTitCostoProd.AutoEllipsis = True
        Me.lblTitCostoProd.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCostoProd.ForeColor = System.Drawing.Color.White
        Me.lblTitCostoProd.Location = New System.Drawing.Point(297, 24)
        Me.lblTitCostoProd.Name = "lblTitCostoProd"
        Me.lblTitCostoProd.Size = New System.Drawing.Size(108, 13)
        Me.lblTitCostoProd.TabIndex = 189
        Me.lblTitCostoProd.Text = "Costoc/Iva: U$S"
        Me.lblTitCostoProd.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCostoProducto
        '
        Me.txtCostoProducto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostoProducto.Location = New System.Drawing.Point(407, 20)
        Me.txtCostoProducto.Name = "txtCostoProducto"
        Me.txtCostoProducto.Size = New System.Drawing.Size(82, 21)
        Me.txtCostoProducto.TabIndex = 3
        '
        'btnBuscarProducto
        '
        Me.btnBuscarProducto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarProducto.Image = CType(resources.GetObject("btnBuscarProducto.Image"), System.Drawing.Image)
        Me.btnBuscarProducto.Location = New System.Drawing.Point(160, 18)
        Me.btnBuscarProducto.Name = "btnBuscarProducto"
        Me.btnBuscarProducto.Size = New System.Drawing.Size(25, 25)
        Me.btnBuscarProducto.TabIndex = 1
        Me.btnBuscarProducto.UseVisualStyleBackColor = True
        '
        'txtCotizacion
        '
        Me.txtCotizacion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCotizacion.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCotizacion.Location = New System.Drawing.Point(274, 1)
        Me.txtCotizacion.Name = "txtCotizacion"
        Me.txtCotizacion.Size = New System.Drawing.Size(91, 24)
        Me.txtCotizacion.TabIndex = 193
        Me.txtCotizacion.Text = "00,00"
        Me.txtCotizacion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCotiz
        '
        Me.lblCotiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCotiz.AutoEllipsis = True
        Me.lblCotiz.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCotiz.ForeColor = System.Drawing.Color.White
        Me.lblCotiz.Location = New System.Drawing.Point(185, 6)
        Me.lblCotiz.Name = "lblCotiz"
        Me.lblCotiz.Size = New System.Drawing.Size(81, 13)
        Me.lblCotiz.TabIndex = 192
        Me.lblCotiz.Text = "Cotiz. Dolar:"
        Me.lblCotiz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlConcepto
        '
        Me.pnlConcepto.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlConcepto.Controls.Add(Me.txtCostoConcepto)
        Me.pnlConcepto.Controls.Add(Me.txtServicio)
        Me.pnlConcepto.Controls.Add(Me.Label15)
        Me.pnlConcepto.Controls.Add(Me.lblTitCostoConc)
        Me.pnlConcepto.Controls.Add(Me.btnAgregarConcepto)
        Me.pnlConcepto.Controls.Add(Me.cbxServicio)
        Me.pnlConcepto.Controls.Add(Me.lblConcepto)
        Me.pnlConcepto.Controls.Add(Me.cbxIvaConcepto)
        Me.pnlConcepto.Controls.Add(Me.lblIvaConcepto)
        Me.pnlConcepto.Controls.Add(Me.btnCancelarConcepto)
        Me.pnlConcepto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlConcepto.Location = New System.Drawing.Point(3, 3)
        Me.pnlConcepto.Name = "pnlConcepto"
        Me.pnlConcepto.Size = New System.Drawing.Size(755, 86)
        Me.pnlConcepto.TabIndex = 186
        '
        'txtCostoConcepto
        '
        Me.txtCostoConcepto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostoConcepto.Location = New System.Drawing.Point(633, 22)
        Me.txtCostoConcepto.Name = "txtCostoConcepto"
        Me.txtCostoConcepto.Size = New System.Drawing.Size(82, 21)
        Me.txtCostoConcepto.TabIndex = 189
        '
        'txtServicio
        '
        Me.txtServicio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServicio.Location = New System.Drawing.Point(87, 22)
        Me.txtServicio.Name = "txtServicio"
        Me.txtServicio.Size = New System.Drawing.Size(310, 21)
        Me.txtServicio.TabIndex = 177
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(3, 25)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(78, 13)
        Me.Label15.TabIndex = 191
        Me.Label15.Text = "Descripción:"
        '
        'lblTitCostoConc
        '
        Me.lblTitCostoConc.AutoEllipsis = True
        Me.lblTitCostoConc.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCostoConc.ForeColor = System.Drawing.Color.White
        Me.lblTitCostoConc.Location = New System.Drawing.Point(508, 25)
        Me.lblTitCostoConc.Name = "lblTitCostoConc"
        Me.lblTitCostoConc.Size = New System.Drawing.Size(123, 13)
        Me.lblTitCostoConc.TabIndex = 190
        Me.lblTitCostoConc.Text = "Importe c/Iva: U$S"
        Me.lblTitCostoConc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxServicio
        '
        Me.cbxServicio.DropDownHeight = 250
        Me.cbxServicio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxServicio.DropDownWidth = 250
        Me.cbxServicio.FormattingEnabled = True
        Me.cbxServicio.IntegralHeight = False
        Me.cbxServicio.Location = New System.Drawing.Point(87, 49)
        Me.cbxServicio.Name = "cbxServicio"
        Me.cbxServicio.Size = New System.Drawing.Size(248, 21)
        Me.cbxServicio.TabIndex = 174
        '
        'lblConcepto
        '
        Me.lblConcepto.AutoSize = True
        Me.lblConcepto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConcepto.ForeColor = System.Drawing.Color.White
        Me.lblConcepto.Location = New System.Drawing.Point(15, 53)
        Me.lblConcepto.Name = "lblConcepto"
        Me.lblConcepto.Size = New System.Drawing.Size(66, 13)
        Me.lblConcepto.TabIndex = 173
        Me.lblConcepto.Text = "Concepto:"
        '
        'cbxIvaConcepto
        '
        Me.cbxIvaConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxIvaConcepto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaConcepto.FormattingEnabled = True
        Me.cbxIvaConcepto.Location = New System.Drawing.Point(435, 22)
        Me.cbxIvaConcepto.Name = "cbxIvaConcepto"
        Me.cbxIvaConcepto.Size = New System.Drawing.Size(67, 21)
        Me.cbxIvaConcepto.TabIndex = 175
        '
        'lblIvaConcepto
        '
        Me.lblIvaConcepto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIvaConcepto.AutoSize = True
        Me.lblIvaConcepto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIvaConcepto.ForeColor = System.Drawing.Color.White
        Me.lblIvaConcepto.Location = New System.Drawing.Point(403, 25)
        Me.lblIvaConcepto.Name = "lblIvaConcepto"
        Me.lblIvaConcepto.Size = New System.Drawing.Size(31, 13)
        Me.lblIvaConcepto.TabIndex = 176
        Me.lblIvaConcepto.Text = "Iva:"
        '
        'pnlChequesRech
        '
        Me.pnlChequesRech.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlChequesRech.Controls.Add(Me.btnBuscarCheque)
        Me.pnlChequesRech.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChequesRech.Location = New System.Drawing.Point(3, 3)
        Me.pnlChequesRech.Name = "pnlChequesRech"
        Me.pnlChequesRech.Size = New System.Drawing.Size(755, 86)
        Me.pnlChequesRech.TabIndex = 189
        '
        'btnBuscarCheque
        '
        Me.btnBuscarCheque.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnBuscarCheque.Image = CType(resources.GetObject("btnBuscarCheque.Image"), System.Drawing.Image)
        Me.btnBuscarCheque.Location = New System.Drawing.Point(13, 30)
        Me.btnBuscarCheque.Name = "btnBuscarCheque"
        Me.btnBuscarCheque.Size = New System.Drawing.Size(131, 25)
        Me.btnBuscarCheque.TabIndex = 0
        Me.btnBuscarCheque.Text = "Buscar Cheque"
        Me.btnBuscarCheque.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarCheque.UseVisualStyleBackColor = True
        '
        'pnlGasto
        '
        Me.pnlGasto.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlGasto.Controls.Add(Me.cbxSucursalGasto)
        Me.pnlGasto.Controls.Add(Me.Label20)
        Me.pnlGasto.Controls.Add(Me.dtpVencimientoGastos)
        Me.pnlGasto.Controls.Add(Me.Label24)
        Me.pnlGasto.Controls.Add(Me.Label18)
        Me.pnlGasto.Controls.Add(Me.nudCantGasto)
        Me.pnlGasto.Controls.Add(Me.Label17)
        Me.pnlGasto.Controls.Add(Me.cbxCentroCosto)
        Me.pnlGasto.Controls.Add(Me.lblTitCostoGasto)
        Me.pnlGasto.Controls.Add(Me.txtCostoGasto)
        Me.pnlGasto.Controls.Add(Me.txtGasto)
        Me.pnlGasto.Controls.Add(Me.btnAgregarGasto)
        Me.pnlGasto.Controls.Add(Me.cbxGasto)
        Me.pnlGasto.Controls.Add(Me.cbxIvaGasto)
        Me.pnlGasto.Controls.Add(Me.lblIvaGasto)
        Me.pnlGasto.Controls.Add(Me.btnCancelarGasto)
        Me.pnlGasto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGasto.Location = New System.Drawing.Point(3, 3)
        Me.pnlGasto.Name = "pnlGasto"
        Me.pnlGasto.Size = New System.Drawing.Size(755, 86)
        Me.pnlGasto.TabIndex = 190
        '
        'Label20
        '
        Me.Label20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(518, 53)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(33, 13)
        Me.Label20.TabIndex = 204
        Me.Label20.Text = "Suc:"
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(371, 54)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(31, 13)
        Me.Label24.TabIndex = 202
        Me.Label24.Text = "Per:"
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(294, 25)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(43, 13)
        Me.Label18.TabIndex = 200
        Me.Label18.Text = "Cant.:"
        '
        'nudCantGasto
        '
        Me.nudCantGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCantGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudCantGasto.Location = New System.Drawing.Point(343, 22)
        Me.nudCantGasto.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudCantGasto.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCantGasto.Name = "nudCantGasto"
        Me.nudCantGasto.Size = New System.Drawing.Size(53, 21)
        Me.nudCantGasto.TabIndex = 199
        Me.nudCantGasto.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(3, 25)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(78, 13)
        Me.Label17.TabIndex = 193
        Me.Label17.Text = "Descripción:"
        '
        'cbxCentroCosto
        '
        Me.cbxCentroCosto.DropDownHeight = 250
        Me.cbxCentroCosto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCentroCosto.DropDownWidth = 250
        Me.cbxCentroCosto.FormattingEnabled = True
        Me.cbxCentroCosto.IntegralHeight = False
        Me.cbxCentroCosto.Location = New System.Drawing.Point(7, 50)
        Me.cbxCentroCosto.Name = "cbxCentroCosto"
        Me.cbxCentroCosto.Size = New System.Drawing.Size(170, 21)
        Me.cbxCentroCosto.TabIndex = 192
        '
        'lblTitCostoGasto
        '
        Me.lblTitCostoGasto.AutoEllipsis = True
        Me.lblTitCostoGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCostoGasto.ForeColor = System.Drawing.Color.White
        Me.lblTitCostoGasto.Location = New System.Drawing.Point(511, 25)
        Me.lblTitCostoGasto.Name = "lblTitCostoGasto"
        Me.lblTitCostoGasto.Size = New System.Drawing.Size(120, 13)
        Me.lblTitCostoGasto.TabIndex = 190
        Me.lblTitCostoGasto.Text = "Importe c/Iva: U$S"
        Me.lblTitCostoGasto.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCostoGasto
        '
        Me.txtCostoGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostoGasto.Location = New System.Drawing.Point(633, 22)
        Me.txtCostoGasto.Name = "txtCostoGasto"
        Me.txtCostoGasto.Size = New System.Drawing.Size(82, 21)
        Me.txtCostoGasto.TabIndex = 189
        '
        'txtGasto
        '
        Me.txtGasto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGasto.Location = New System.Drawing.Point(88, 22)
        Me.txtGasto.Name = "txtGasto"
        Me.txtGasto.Size = New System.Drawing.Size(200, 21)
        Me.txtGasto.TabIndex = 177
        '
        'cbxGasto
        '
        Me.cbxGasto.DropDownHeight = 250
        Me.cbxGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxGasto.DropDownWidth = 250
        Me.cbxGasto.FormattingEnabled = True
        Me.cbxGasto.IntegralHeight = False
        Me.cbxGasto.Location = New System.Drawing.Point(184, 49)
        Me.cbxGasto.Name = "cbxGasto"
        Me.cbxGasto.Size = New System.Drawing.Size(181, 21)
        Me.cbxGasto.TabIndex = 174
        '
        'cbxIvaGasto
        '
        Me.cbxIvaGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxIvaGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaGasto.FormattingEnabled = True
        Me.cbxIvaGasto.Location = New System.Drawing.Point(435, 22)
        Me.cbxIvaGasto.Name = "cbxIvaGasto"
        Me.cbxIvaGasto.Size = New System.Drawing.Size(75, 21)
        Me.cbxIvaGasto.TabIndex = 175
        '
        'lblIvaGasto
        '
        Me.lblIvaGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIvaGasto.AutoSize = True
        Me.lblIvaGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIvaGasto.ForeColor = System.Drawing.Color.White
        Me.lblIvaGasto.Location = New System.Drawing.Point(403, 25)
        Me.lblIvaGasto.Name = "lblIvaGasto"
        Me.lblIvaGasto.Size = New System.Drawing.Size(31, 13)
        Me.lblIvaGasto.TabIndex = 176
        Me.lblIvaGasto.Text = "Iva:"
        '
        'pnlRemito
        '
        Me.pnlRemito.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlRemito.Controls.Add(Me.btnBuscarRemito)
        Me.pnlRemito.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRemito.Location = New System.Drawing.Point(3, 3)
        Me.pnlRemito.Name = "pnlRemito"
        Me.pnlRemito.Size = New System.Drawing.Size(755, 86)
        Me.pnlRemito.TabIndex = 193
        '
        'btnBuscarRemito
        '
        Me.btnBuscarRemito.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarRemito.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarRemito.Image = CType(resources.GetObject("btnBuscarRemito.Image"), System.Drawing.Image)
        Me.btnBuscarRemito.Location = New System.Drawing.Point(13, 30)
        Me.btnBuscarRemito.Name = "btnBuscarRemito"
        Me.btnBuscarRemito.Size = New System.Drawing.Size(131, 25)
        Me.btnBuscarRemito.TabIndex = 169
        Me.btnBuscarRemito.Text = "Buscar Remito"
        Me.btnBuscarRemito.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarRemito.UseVisualStyleBackColor = True
        '
        'cmsFacturaImpuesto
        '
        Me.cmsFacturaImpuesto.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.cmsFacturaImpuesto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAgregarImpuesto, Me.btnModificarImpuesto, Me.btnQuitarImpuesto})
        Me.cmsFacturaImpuesto.Name = "cmsFacturaImpuesto"
        Me.cmsFacturaImpuesto.Size = New System.Drawing.Size(126, 70)
        '
        'btnAgregarImpuesto
        '
        Me.btnAgregarImpuesto.Name = "btnAgregarImpuesto"
        Me.btnAgregarImpuesto.Size = New System.Drawing.Size(125, 22)
        Me.btnAgregarImpuesto.Text = "Agregar"
        '
        'btnModificarImpuesto
        '
        Me.btnModificarImpuesto.Name = "btnModificarImpuesto"
        Me.btnModificarImpuesto.Size = New System.Drawing.Size(125, 22)
        Me.btnModificarImpuesto.Text = "Modificar"
        '
        'btnQuitarImpuesto
        '
        Me.btnQuitarImpuesto.Name = "btnQuitarImpuesto"
        Me.btnQuitarImpuesto.Size = New System.Drawing.Size(125, 22)
        Me.btnQuitarImpuesto.Text = "Quitar"
        '
        'lblTotalFactura
        '
        Me.lblTotalFactura.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalFactura.AutoSize = True
        Me.lblTotalFactura.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalFactura.Location = New System.Drawing.Point(626, 568)
        Me.lblTotalFactura.Name = "lblTotalFactura"
        Me.lblTotalFactura.Size = New System.Drawing.Size(119, 18)
        Me.lblTotalFactura.TabIndex = 198
        Me.lblTotalFactura.Text = "$123.354,00"
        '
        'Label22
        '
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(626, 544)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(125, 18)
        Me.Label22.TabIndex = 197
        Me.Label22.Text = "Total Factura"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.TableLayoutPanel6)
        Me.GroupBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(248, 527)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(236, 99)
        Me.GroupBox4.TabIndex = 196
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Totales"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Label23, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.lblTotalBruto, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.label234, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.lblTotIva, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Label21, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.lblTotImpuestos, 1, 2)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 3
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(230, 79)
        Me.TableLayoutPanel6.TabIndex = 192
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label23.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(3, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(86, 26)
        Me.Label23.TabIndex = 192
        Me.Label23.Text = "Bruto:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalBruto
        '
        Me.lblTotalBruto.AutoSize = True
        Me.lblTotalBruto.BackColor = System.Drawing.Color.Transparent
        Me.lblTotalBruto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotalBruto.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalBruto.ForeColor = System.Drawing.Color.White
        Me.lblTotalBruto.Location = New System.Drawing.Point(95, 0)
        Me.lblTotalBruto.Name = "lblTotalBruto"
        Me.lblTotalBruto.Size = New System.Drawing.Size(132, 26)
        Me.lblTotalBruto.TabIndex = 185
        Me.lblTotalBruto.Text = "$111.111.111"
        Me.lblTotalBruto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label234
        '
        Me.label234.AutoSize = True
        Me.label234.BackColor = System.Drawing.Color.Transparent
        Me.label234.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label234.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label234.ForeColor = System.Drawing.Color.White
        Me.label234.Location = New System.Drawing.Point(3, 26)
        Me.label234.Name = "label234"
        Me.label234.Size = New System.Drawing.Size(86, 26)
        Me.label234.TabIndex = 194
        Me.label234.Text = "Iva:"
        Me.label234.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotIva
        '
        Me.lblTotIva.AutoSize = True
        Me.lblTotIva.BackColor = System.Drawing.Color.Transparent
        Me.lblTotIva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotIva.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotIva.ForeColor = System.Drawing.Color.White
        Me.lblTotIva.Location = New System.Drawing.Point(95, 26)
        Me.lblTotIva.Name = "lblTotIva"
        Me.lblTotIva.Size = New System.Drawing.Size(132, 26)
        Me.lblTotIva.TabIndex = 195
        Me.lblTotIva.Text = "$111111"
        Me.lblTotIva.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label21.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(3, 52)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(86, 27)
        Me.Label21.TabIndex = 196
        Me.Label21.Text = "Impuestos:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotImpuestos
        '
        Me.lblTotImpuestos.AutoSize = True
        Me.lblTotImpuestos.BackColor = System.Drawing.Color.Transparent
        Me.lblTotImpuestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotImpuestos.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotImpuestos.ForeColor = System.Drawing.Color.White
        Me.lblTotImpuestos.Location = New System.Drawing.Point(95, 52)
        Me.lblTotImpuestos.Name = "lblTotImpuestos"
        Me.lblTotImpuestos.Size = New System.Drawing.Size(132, 27)
        Me.lblTotImpuestos.TabIndex = 197
        Me.lblTotImpuestos.Text = "$2345"
        Me.lblTotImpuestos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabOpciones
        '
        Me.tabOpciones.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabOpciones.Controls.Add(Me.tabProducto)
        Me.tabOpciones.Controls.Add(Me.tabServicio)
        Me.tabOpciones.Controls.Add(Me.tabGasto)
        Me.tabOpciones.Controls.Add(Me.tabRemito)
        Me.tabOpciones.Controls.Add(Me.tabCheque)
        Me.tabOpciones.Location = New System.Drawing.Point(12, 192)
        Me.tabOpciones.Name = "tabOpciones"
        Me.tabOpciones.SelectedIndex = 0
        Me.tabOpciones.Size = New System.Drawing.Size(769, 118)
        Me.tabOpciones.TabIndex = 1
        '
        'tabProducto
        '
        Me.tabProducto.Controls.Add(Me.pnlMercaderia)
        Me.tabProducto.Location = New System.Drawing.Point(4, 22)
        Me.tabProducto.Name = "tabProducto"
        Me.tabProducto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabProducto.Size = New System.Drawing.Size(761, 92)
        Me.tabProducto.TabIndex = 0
        Me.tabProducto.Text = "Producto"
        Me.tabProducto.UseVisualStyleBackColor = True
        '
        'tabServicio
        '
        Me.tabServicio.Controls.Add(Me.pnlConcepto)
        Me.tabServicio.Location = New System.Drawing.Point(4, 22)
        Me.tabServicio.Name = "tabServicio"
        Me.tabServicio.Padding = New System.Windows.Forms.Padding(3)
        Me.tabServicio.Size = New System.Drawing.Size(761, 92)
        Me.tabServicio.TabIndex = 1
        Me.tabServicio.Text = "Concepto"
        Me.tabServicio.UseVisualStyleBackColor = True
        '
        'tabGasto
        '
        Me.tabGasto.Controls.Add(Me.pnlGasto)
        Me.tabGasto.Location = New System.Drawing.Point(4, 22)
        Me.tabGasto.Name = "tabGasto"
        Me.tabGasto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGasto.Size = New System.Drawing.Size(761, 92)
        Me.tabGasto.TabIndex = 2
        Me.tabGasto.Text = "Gasto"
        Me.tabGasto.UseVisualStyleBackColor = True
        '
        'tabRemito
        '
        Me.tabRemito.Controls.Add(Me.pnlRemito)
        Me.tabRemito.Location = New System.Drawing.Point(4, 22)
        Me.tabRemito.Name = "tabRemito"
        Me.tabRemito.Padding = New System.Windows.Forms.Padding(3)
        Me.tabRemito.Size = New System.Drawing.Size(761, 92)
        Me.tabRemito.TabIndex = 3
        Me.tabRemito.Text = "Remito"
        Me.tabRemito.UseVisualStyleBackColor = True
        '
        'tabCheque
        '
        Me.tabCheque.Controls.Add(Me.pnlChequesRech)
        Me.tabCheque.Location = New System.Drawing.Point(4, 22)
        Me.tabCheque.Name = "tabCheque"
        Me.tabCheque.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCheque.Size = New System.Drawing.Size(761, 92)
        Me.tabCheque.TabIndex = 4
        Me.tabCheque.Text = "Cheque rechazado"
        Me.tabCheque.UseVisualStyleBackColor = True
        '
        'dgvLineas
        '
        Me.dgvLineas.AllowUserToAddRows = False
        Me.dgvLineas.AllowUserToDeleteRows = False
        Me.dgvLineas.AllowUserToResizeRows = False
        Me.dgvLineas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLineas.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.dgvLineas.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvLineas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.nro_remito, Me.cod_bar, Me.cantidad, Me.descripcion, Me.CostoSIVA, Me.vSubtotal, Me.periodo, Me.colBonifPosta, Me.colBonificacion, Me.colBonifPorc, Me.vMontoIvaPeso, Me.colUtilidad, Me.vPrecioVtaProdStock, Me.colSubtotal, Me.colSubtotalConIva})
        Me.dgvLineas.ContextMenuStrip = Me.cmsLineas
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(105, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLineas.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvLineas.Location = New System.Drawing.Point(12, 316)
        Me.dgvLineas.MultiSelect = False
        Me.dgvLineas.Name = "dgvLineas"
        Me.dgvLineas.ReadOnly = True
        Me.dgvLineas.RowHeadersVisible = False
        Me.dgvLineas.RowHeadersWidth = 20
        Me.dgvLineas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLineas.Size = New System.Drawing.Size(769, 208)
        Me.dgvLineas.TabIndex = 2
        '
        'nro_remito
        '
        Me.nro_remito.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.nro_remito.DataPropertyName = "nro_remito"
        Me.nro_remito.HeaderText = "Remito"
        Me.nro_remito.Name = "nro_remito"
        Me.nro_remito.ReadOnly = True
        Me.nro_remito.Width = 72
        '
        'cod_bar
        '
        Me.cod_bar.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cod_bar.DataPropertyName = "cod_bar"
        Me.cod_bar.HeaderText = "Codigo"
        Me.cod_bar.Name = "cod_bar"
        Me.cod_bar.ReadOnly = True
        Me.cod_bar.Width = 72
        '
        'cantidad
        '
        Me.cantidad.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cantidad.DataPropertyName = "cantidad"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.cantidad.DefaultCellStyle = DataGridViewCellStyle2
        Me.cantidad.HeaderText = "#"
        Me.cantidad.Name = "cantidad"
        Me.cantidad.ReadOnly = True
        Me.cantidad.Width = 41
        '
        'descripcion
        '
        Me.descripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.descripcion.DataPropertyName = "descripcion"
        Me.descripcion.HeaderText = "Descripción"
        Me.descripcion.Name = "descripcion"
        Me.descripcion.ReadOnly = True
        Me.descripcion.Width = 98
        '
        'CostoSIVA
        '
        Me.CostoSIVA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.CostoSIVA.DataPropertyName = "v_PrecioSinIva"
        DataGridViewCellStyle3.Format = "C2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.CostoSIVA.DefaultCellStyle = DataGridViewCellStyle3
        Me.CostoSIVA.HeaderText = "P.U. S/iva"
        Me.CostoSIVA.Name = "CostoSIVA"
        Me.CostoSIVA.ReadOnly = True
        Me.CostoSIVA.Width = 87
        '
        'vSubtotal
        '
        Me.vSubtotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.vSubtotal.DataPropertyName = "precio"
        DataGridViewCellStyle4.Format = "C2"
        DataGridViewCellStyle4.NullValue = "0,00"
        Me.vSubtotal.DefaultCellStyle = DataGridViewCellStyle4
        Me.vSubtotal.HeaderText = "P.U. C/iva"
        Me.vSubtotal.Name = "vSubtotal"
        Me.vSubtotal.ReadOnly = True
        Me.vSubtotal.Width = 88
        '
        'periodo
        '
        Me.periodo.DataPropertyName = "v_Vencimiento"
        Me.periodo.HeaderText = "Periodo"
        Me.periodo.Name = "periodo"
        Me.periodo.ReadOnly = True
        Me.periodo.Visible = False
        '
        'colBonifPosta
        '
        Me.colBonifPosta.DataPropertyName = "v_BonificacionSinIva"
        DataGridViewCellStyle5.Format = "C2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.colBonifPosta.DefaultCellStyle = DataGridViewCellStyle5
        Me.colBonifPosta.HeaderText = "Bonif. s/iva"
        Me.colBonifPosta.Name = "colBonifPosta"
        Me.colBonifPosta.ReadOnly = True
        '
        'colBonificacion
        '
        Me.colBonificacion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonificacion.DataPropertyName = "bonificacion"
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.colBonificacion.DefaultCellStyle = DataGridViewCellStyle6
        Me.colBonificacion.HeaderText = "Bonif. c/iva"
        Me.colBonificacion.Name = "colBonificacion"
        Me.colBonificacion.ReadOnly = True
        Me.colBonificacion.Width = 96
        '
        'colBonifPorc
        '
        Me.colBonifPorc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonifPorc.DataPropertyName = "v_BonificacionPorcentaje"
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = "0,00"
        Me.colBonifPorc.DefaultCellStyle = DataGridViewCellStyle7
        Me.colBonifPorc.HeaderText = "Bonif.%"
        Me.colBonifPorc.Name = "colBonifPorc"
        Me.colBonifPorc.ReadOnly = True
        Me.colBonifPorc.Width = 76
        '
        'vMontoIvaPeso
        '
        Me.vMontoIvaPeso.DataPropertyName = "iva"
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.vMontoIvaPeso.DefaultCellStyle = DataGridViewCellStyle8
        Me.vMontoIvaPeso.HeaderText = "I.V.A."
        Me.vMontoIvaPeso.Name = "vMontoIvaPeso"
        Me.vMontoIvaPeso.ReadOnly = True
        '
        'colUtilidad
        '
        Me.colUtilidad.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colUtilidad.DataPropertyName = "utilidad"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N2"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.colUtilidad.DefaultCellStyle = DataGridViewCellStyle9
        Me.colUtilidad.HeaderText = "Utilidad"
        Me.colUtilidad.Name = "colUtilidad"
        Me.colUtilidad.ReadOnly = True
        Me.colUtilidad.Width = 74
        '
        'vPrecioVtaProdStock
        '
        Me.vPrecioVtaProdStock.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.vPrecioVtaProdStock.DataPropertyName = "v_Subtotal"
        DataGridViewCellStyle10.Format = "C2"
        Me.vPrecioVtaProdStock.DefaultCellStyle = DataGridViewCellStyle10
        Me.vPrecioVtaProdStock.HeaderText = "Sub Total Posta"
        Me.vPrecioVtaProdStock.Name = "vPrecioVtaProdStock"
        Me.vPrecioVtaProdStock.ReadOnly = True
        Me.vPrecioVtaProdStock.Visible = False
        '
        'colSubtotal
        '
        Me.colSubtotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colSubtotal.DataPropertyName = "v_SubtotalBruto"
        DataGridViewCellStyle11.Format = "C2"
        DataGridViewCellStyle11.NullValue = Nothing
        Me.colSubtotal.DefaultCellStyle = DataGridViewCellStyle11
        Me.colSubtotal.HeaderText = "Sub Total"
        Me.colSubtotal.Name = "colSubtotal"
        Me.colSubtotal.ReadOnly = True
        Me.colSubtotal.Width = 85
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(80, 17)
        Me.ToolStripStatusLabel1.Text = "F10 = Aceptar"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(79, 17)
        Me.ToolStripStatusLabel2.Text = "F9 = Cancelar"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(68, 17)
        Me.ToolStripStatusLabel4.Text = "F3 = Buscar"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel4})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 665)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(789, 22)
        Me.StatusStrip1.TabIndex = 199
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pbxAutorizarActualizarCostos
        '
        Me.pbxAutorizarActualizarCostos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbxAutorizarActualizarCostos.Location = New System.Drawing.Point(578, 597)
        Me.pbxAutorizarActualizarCostos.Name = "pbxAutorizarActualizarCostos"
        Me.pbxAutorizarActualizarCostos.Size = New System.Drawing.Size(26, 26)
        Me.pbxAutorizarActualizarCostos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxAutorizarActualizarCostos.TabIndex = 201
        Me.pbxAutorizarActualizarCostos.TabStop = False
        '
        'cmsMonedas
        '
        Me.cmsMonedas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CargarLasMonedasToolStripMenuItem})
        Me.cmsMonedas.Name = "cmsMonedas"
        Me.cmsMonedas.Size = New System.Drawing.Size(179, 26)
        '
        'CargarLasMonedasToolStripMenuItem
        '
        Me.CargarLasMonedasToolStripMenuItem.Name = "CargarLasMonedasToolStripMenuItem"
        Me.CargarLasMonedasToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.CargarLasMonedasToolStripMenuItem.Text = "Cargar las monedas"
        '
        'pnlMoneda
        '
        Me.pnlMoneda.Controls.Add(Me.txtCotizacion)
        Me.pnlMoneda.Controls.Add(Me.lblCotiz)
        Me.pnlMoneda.Controls.Add(Me.btnMoneda)
        Me.pnlMoneda.Controls.Add(Me.lblTitMoneda)
        Me.pnlMoneda.Location = New System.Drawing.Point(413, 182)
        Me.pnlMoneda.Name = "pnlMoneda"
        Me.pnlMoneda.Size = New System.Drawing.Size(368, 27)
        Me.pnlMoneda.TabIndex = 202
        '
        'btnMoneda
        '
        Me.btnMoneda.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoneda.ForeColor = System.Drawing.Color.Black
        Me.btnMoneda.Location = New System.Drawing.Point(137, 1)
        Me.btnMoneda.Name = "btnMoneda"
        Me.btnMoneda.Size = New System.Drawing.Size(46, 25)
        Me.btnMoneda.TabIndex = 1
        Me.btnMoneda.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnMoneda.UseVisualStyleBackColor = True
        '
        'lblTitMoneda
        '
        Me.lblTitMoneda.AutoSize = True
        Me.lblTitMoneda.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitMoneda.ForeColor = System.Drawing.Color.White
        Me.lblTitMoneda.Location = New System.Drawing.Point(3, 6)
        Me.lblTitMoneda.Name = "lblTitMoneda"
        Me.lblTitMoneda.Size = New System.Drawing.Size(136, 13)
        Me.lblTitMoneda.TabIndex = 181
        Me.lblTitMoneda.Text = "Moneda para la carga:"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAceptar, Me.btnCancelar})
        Me.ToolStrip1.Location = New System.Drawing.Point(604, 634)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(175, 26)
        Me.ToolStrip1.TabIndex = 203
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnAceptar
        '
        Me.btnAceptar.AutoSize = False
        Me.btnAceptar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnGuardarParcial})
        Me.btnAceptar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(86, 23)
        Me.btnAceptar.Text = "Aceptar"
        '
        'btnGuardarParcial
        '
        Me.btnGuardarParcial.Name = "btnGuardarParcial"
        Me.btnGuardarParcial.Size = New System.Drawing.Size(180, 22)
        Me.btnGuardarParcial.Text = "Guardar Parcial"
        '
        'btnCancelar
        '
        Me.btnCancelar.AutoSize = False
        Me.btnCancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(86, 23)
        Me.btnCancelar.Text = "Cancelar"
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.ForeColor = System.Drawing.Color.Red
        Me.lblInfo.Location = New System.Drawing.Point(16, 633)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(435, 26)
        Me.lblInfo.TabIndex = 204
        Me.lblInfo.Text = "IMPORTANTE: Una vez que guarde la Factura, la misma quedará pendiente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "para que c" &
    "argue su Remito de Ingreso correspondiente."
        '
        'dgvFacturaImpuesto
        '
        Me.dgvFacturaImpuesto.AllowUserToAddRows = False
        Me.dgvFacturaImpuesto.AllowUserToDeleteRows = False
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
        Me.dgvFacturaImpuesto.Size = New System.Drawing.Size(223, 79)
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
        'Label45
        '
        Me.Label45.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(243, 78)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(82, 18)
        Me.Label45.TabIndex = 162
        Me.Label45.Text = "Total: $0"
        '
        'btnFacturaImpuesto
        '
        Me.btnFacturaImpuesto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFacturaImpuesto.Image = CType(resources.GetObject("btnFacturaImpuesto.Image"), System.Drawing.Image)
        Me.btnFacturaImpuesto.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFacturaImpuesto.Location = New System.Drawing.Point(191, 0)
        Me.btnFacturaImpuesto.Name = "btnFacturaImpuesto"
        Me.btnFacturaImpuesto.Size = New System.Drawing.Size(27, 20)
        Me.btnFacturaImpuesto.TabIndex = 166
        Me.btnFacturaImpuesto.UseVisualStyleBackColor = True
        Me.btnFacturaImpuesto.Visible = False
        '
        'gbxFacturaExtra
        '
        Me.gbxFacturaExtra.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbxFacturaExtra.Controls.Add(Me.btnFacturaImpuesto)
        Me.gbxFacturaExtra.Controls.Add(Me.Label45)
        Me.gbxFacturaExtra.Controls.Add(Me.dgvFacturaImpuesto)
        Me.gbxFacturaExtra.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxFacturaExtra.Location = New System.Drawing.Point(16, 527)
        Me.gbxFacturaExtra.Name = "gbxFacturaExtra"
        Me.gbxFacturaExtra.Size = New System.Drawing.Size(229, 99)
        Me.gbxFacturaExtra.TabIndex = 2
        Me.gbxFacturaExtra.TabStop = False
        Me.gbxFacturaExtra.Text = "Impuestos y Bonificaciones"
        '
        'GridFinder1
        '
        Me.GridFinder1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridFinder1.Location = New System.Drawing.Point(490, 322)
        Me.GridFinder1.Name = "GridFinder1"
        Me.GridFinder1.Size = New System.Drawing.Size(287, 54)
        Me.GridFinder1.TabIndex = 4
        '
        'FrmFacturaCompraCantidad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(789, 687)
        Me.Controls.Add(Me.GridFinder1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.pnlMoneda)
        Me.Controls.Add(Me.pbxAutorizarActualizarCostos)
        Me.Controls.Add(Me.chkActualizarCosto)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tabOpciones)
        Me.Controls.Add(Me.lblTotalFactura)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.gbxComprobante)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbxFacturaExtra)
        Me.Controls.Add(Me.dgvLineas)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmFacturaCompraCantidad"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Factura de Compra"
        Me.gbxComprobante.ResumeLayout(False)
        Me.gbxComprobante.PerformLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsLineas.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.cmsAccionesFactura.ResumeLayout(False)
        Me.pnlMercaderia.ResumeLayout(False)
        Me.pnlMercaderia.PerformLayout()
        Me.spcUtilDesc.Panel1.ResumeLayout(False)
        Me.spcUtilDesc.Panel1.PerformLayout()
        Me.spcUtilDesc.Panel2.ResumeLayout(False)
        Me.spcUtilDesc.Panel2.PerformLayout()
        CType(Me.spcUtilDesc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcUtilDesc.ResumeLayout(False)
        Me.pnlConcepto.ResumeLayout(False)
        Me.pnlConcepto.PerformLayout()
        Me.pnlChequesRech.ResumeLayout(False)
        Me.pnlGasto.ResumeLayout(False)
        Me.pnlGasto.PerformLayout()
        CType(Me.nudCantGasto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRemito.ResumeLayout(False)
        Me.cmsFacturaImpuesto.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.tabOpciones.ResumeLayout(False)
        Me.tabProducto.ResumeLayout(False)
        Me.tabServicio.ResumeLayout(False)
        Me.tabGasto.ResumeLayout(False)
        Me.tabRemito.ResumeLayout(False)
        Me.tabCheque.ResumeLayout(False)
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.pbxAutorizarActualizarCostos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsMonedas.ResumeLayout(False)
        Me.pnlMoneda.ResumeLayout(False)
        Me.pnlMoneda.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.dgvFacturaImpuesto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxFacturaExtra.ResumeLayout(False)
        Me.gbxFacturaExtra.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
