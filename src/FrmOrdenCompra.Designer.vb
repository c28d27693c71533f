Partial Class FrmOrdenCompra
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOrdenCompra))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxTipo = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpVencimiento = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblNroorden = New System.Windows.Forms.Label()
        Me.txtNroOrden = New System.Windows.Forms.TextBox()
        Me.gbxDatos = New System.Windows.Forms.GroupBox()
        Me.cbxCompra = New System.Windows.Forms.ComboBox()
        Me.cbxSolicita = New System.Windows.Forms.ComboBox()
        Me.chkCompra = New System.Windows.Forms.CheckBox()
        Me.chkSolicita = New System.Windows.Forms.CheckBox()
        Me.lblNroSuc = New System.Windows.Forms.Label()
        Me.lblFechahora = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmsLineas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnModificar = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEliminar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBonif1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnBonif2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnBonif3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnBonif4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.lblValorTotal = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.dgvOrdenCompraLinea = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.descripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecioSIva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGastoOServicio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEntidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVencimiento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSucursal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonif1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonif2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBoni3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonif4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vSubtotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSubtotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtObservaciones = New System.Windows.Forms.TextBox()
        Me.tmrBuscar = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbxSucursalGasto = New System.Windows.Forms.ComboBox()
        Me.cbxGasto = New Telerik.WinControls.UI.RadDropDownList()
        Me.cbxCentroCostos = New Telerik.WinControls.UI.RadDropDownList()
        Me.dtpVencimientoGastos = New System.Windows.Forms.DateTimePicker()
        Me.btnAgregarProducto = New System.Windows.Forms.Button()
        Me.btnCancelarProducto = New System.Windows.Forms.Button()
        Me.pbxInfoGasto = New System.Windows.Forms.PictureBox()
        Me.pbxInfoServ = New System.Windows.Forms.PictureBox()
        Me.tbpImpuesto = New System.Windows.Forms.TabPage()
        Me.txtImporteImp = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cbxImpuesto = New System.Windows.Forms.ComboBox()
        Me.btnCancelarImp = New System.Windows.Forms.Button()
        Me.btnAgregarImp = New System.Windows.Forms.Button()
        Me.tbpServicio = New System.Windows.Forms.TabPage()
        Me.btnCancelarServ = New System.Windows.Forms.Button()
        Me.btnAgregarServ = New System.Windows.Forms.Button()
        Me.nudCantServ = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cbxIvaServ = New System.Windows.Forms.ComboBox()
        Me.txtImporteServ = New System.Windows.Forms.TextBox()
        Me.txtDescripcionServ = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cbxServicio = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbpGasto = New System.Windows.Forms.TabPage()
        Me.nudCantGasto = New System.Windows.Forms.NumericUpDown()
        Me.lblSucGasto = New System.Windows.Forms.Label()
        Me.lblCantidad = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtDescripcionGasto = New System.Windows.Forms.TextBox()
        Me.txtImporteGasto = New System.Windows.Forms.TextBox()
        Me.lblLineaDesc = New System.Windows.Forms.Label()
        Me.lblIva = New System.Windows.Forms.Label()
        Me.cbxIvaGasto = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnCancelarGasto = New System.Windows.Forms.Button()
        Me.btnAgregarGasto = New System.Windows.Forms.Button()
        Me.tbpMercaderia = New System.Windows.Forms.TabPage()
        Me.pnlMercaderia = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtDescProd = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodigoProducto = New System.Windows.Forms.TextBox()
        Me.lblTitCosto = New System.Windows.Forms.Label()
        Me.txtCostoProducto = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.numCant = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.btnBuscarProducto = New System.Windows.Forms.Button()
        Me.cbxIvaProducto = New System.Windows.Forms.ComboBox()
        Me.tbcLinea = New System.Windows.Forms.TabControl()
        Me.gbxDatos.SuspendLayout()
        Me.cmsLineas.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvOrdenCompraLinea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxGasto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxCentroCostos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxInfoGasto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxInfoServ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpImpuesto.SuspendLayout()
        Me.tbpServicio.SuspendLayout()
        CType(Me.nudCantServ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpGasto.SuspendLayout()
        CType(Me.nudCantGasto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpMercaderia.SuspendLayout()
        Me.pnlMercaderia.SuspendLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcLinea.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(228, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Carga:"
        '
        'cbxTipo
        '
        Me.cbxTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipo.DropDownWidth = 250
        Me.cbxTipo.FormattingEnabled = True
        Me.cbxTipo.Location = New System.Drawing.Point(52, 44)
        Me.cbxTipo.Name = "cbxTipo"
        Me.cbxTipo.Size = New System.Drawing.Size(163, 21)
        Me.cbxTipo.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Tipo:"
        '
        'dtpVencimiento
        '
        Me.dtpVencimiento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimiento.Location = New System.Drawing.Point(281, 44)
        Me.dtpVencimiento.Name = "dtpVencimiento"
        Me.dtpVencimiento.Size = New System.Drawing.Size(116, 21)
        Me.dtpVencimiento.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(219, 47)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Entrega:"
        '
        'lblNroorden
        '
        Me.lblNroorden.AutoSize = True
        Me.lblNroorden.Location = New System.Drawing.Point(18, 22)
        Me.lblNroorden.Name = "lblNroorden"
        Me.lblNroorden.Size = New System.Drawing.Size(32, 13)
        Me.lblNroorden.TabIndex = 8
        Me.lblNroorden.Text = "Nro:"
        '
        'txtNroOrden
        '
        Me.txtNroOrden.Location = New System.Drawing.Point(94, 17)
        Me.txtNroOrden.Name = "txtNroOrden"
        Me.txtNroOrden.Size = New System.Drawing.Size(121, 21)
        Me.txtNroOrden.TabIndex = 0
        '
        'gbxDatos
        '
        Me.gbxDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxDatos.Controls.Add(Me.cbxCompra)
        Me.gbxDatos.Controls.Add(Me.cbxSolicita)
        Me.gbxDatos.Controls.Add(Me.chkCompra)
        Me.gbxDatos.Controls.Add(Me.chkSolicita)
        Me.gbxDatos.Controls.Add(Me.lblNroSuc)
        Me.gbxDatos.Controls.Add(Me.txtNroOrden)
        Me.gbxDatos.Controls.Add(Me.lblFechahora)
        Me.gbxDatos.Controls.Add(Me.Label2)
        Me.gbxDatos.Controls.Add(Me.cbxTipo)
        Me.gbxDatos.Controls.Add(Me.Label5)
        Me.gbxDatos.Controls.Add(Me.lblNroorden)
        Me.gbxDatos.Controls.Add(Me.dtpVencimiento)
        Me.gbxDatos.Controls.Add(Me.Label3)
        Me.gbxDatos.Controls.Add(Me.Label4)
        Me.gbxDatos.Location = New System.Drawing.Point(12, 12)
        Me.gbxDatos.Name = "gbxDatos"
        Me.gbxDatos.Size = New System.Drawing.Size(760, 78)
        Me.gbxDatos.TabIndex = 0
        Me.gbxDatos.TabStop = False
        Me.gbxDatos.Text = "Datos Orden Compra"
        '
        'cbxCompra
        '
        Me.cbxCompra.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCompra.DropDownWidth = 250
        Me.cbxCompra.FormattingEnabled = True
        Me.cbxCompra.Location = New System.Drawing.Point(499, 44)
        Me.cbxCompra.Name = "cbxCompra"
        Me.cbxCompra.Size = New System.Drawing.Size(249, 21)
        Me.cbxCompra.TabIndex = 5
        '
        'cbxSolicita
        '
        Me.cbxSolicita.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSolicita.DropDownWidth = 250
        Me.cbxSolicita.FormattingEnabled = True
        Me.cbxSolicita.Location = New System.Drawing.Point(499, 17)
        Me.cbxSolicita.Name = "cbxSolicita"
        Me.cbxSolicita.Size = New System.Drawing.Size(249, 21)
        Me.cbxSolicita.TabIndex = 2
        '
        'chkCompra
        '
        Me.chkCompra.AutoSize = True
        Me.chkCompra.Location = New System.Drawing.Point(419, 46)
        Me.chkCompra.Name = "chkCompra"
        Me.chkCompra.Size = New System.Drawing.Size(77, 17)
        Me.chkCompra.TabIndex = 11
        Me.chkCompra.Text = "Compra:"
        Me.chkCompra.UseVisualStyleBackColor = True
        '
        'chkSolicita
        '
        Me.chkSolicita.AutoSize = True
        Me.chkSolicita.Location = New System.Drawing.Point(419, 19)
        Me.chkSolicita.Name = "chkSolicita"
        Me.chkSolicita.Size = New System.Drawing.Size(72, 17)
        Me.chkSolicita.TabIndex = 5
        Me.chkSolicita.Text = "Solicita:"
        Me.chkSolicita.UseVisualStyleBackColor = True
        '
        'lblNroSuc
        '
        Me.lblNroSuc.AutoSize = True
        Me.lblNroSuc.Location = New System.Drawing.Point(49, 22)
        Me.lblNroSuc.Name = "lblNroSuc"
        Me.lblNroSuc.Size = New System.Drawing.Size(35, 13)
        Me.lblNroSuc.TabIndex = 0
        Me.lblNroSuc.Text = "0001"
        '
        'lblFechahora
        '
        Me.lblFechahora.AutoEllipsis = True
        Me.lblFechahora.Location = New System.Drawing.Point(278, 20)
        Me.lblFechahora.Name = "lblFechahora"
        Me.lblFechahora.Size = New System.Drawing.Size(136, 13)
        Me.lblFechahora.TabIndex = 3
        Me.lblFechahora.Text = "01/01/1900"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(80, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "-"
        '
        'cmsLineas
        '
        Me.cmsLineas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificar, Me.btnEliminar, Me.ToolStripSeparator1, Me.btnBonif1, Me.btnBonif2, Me.btnBonif3, Me.btnBonif4})
        Me.cmsLineas.Name = "cmsLineas"
        Me.cmsLineas.Size = New System.Drawing.Size(126, 142)
        '
        'btnModificar
        '
        Me.btnModificar.Name = "btnModificar"
        Me.btnModificar.Size = New System.Drawing.Size(125, 22)
        Me.btnModificar.Text = "Modificar"
        '
        'btnEliminar
        '
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(125, 22)
        Me.btnEliminar.Text = "Eliminar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(122, 6)
        '
        'btnBonif1
        '
        Me.btnBonif1.Name = "btnBonif1"
        Me.btnBonif1.Size = New System.Drawing.Size(125, 22)
        Me.btnBonif1.Text = "Bonif. 1"
        '
        'btnBonif2
        '
        Me.btnBonif2.Name = "btnBonif2"
        Me.btnBonif2.Size = New System.Drawing.Size(125, 22)
        Me.btnBonif2.Text = "Bonif. 2"
        '
        'btnBonif3
        '
        Me.btnBonif3.Name = "btnBonif3"
        Me.btnBonif3.Size = New System.Drawing.Size(125, 22)
        Me.btnBonif3.Text = "Bonif. 3"
        '
        'btnBonif4
        '
        Me.btnBonif4.Name = "btnBonif4"
        Me.btnBonif4.Size = New System.Drawing.Size(125, 22)
        Me.btnBonif4.Text = "Bonif. 4"
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.ForeColor = System.Drawing.Color.Black
        Me.btnAceptar.Location = New System.Drawing.Point(616, 507)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 39)
        Me.btnAceptar.TabIndex = 2
        Me.btnAceptar.Text = "&Confirmar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.ForeColor = System.Drawing.Color.Black
        Me.btnCancelar.Location = New System.Drawing.Point(697, 507)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 39)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotal.Location = New System.Drawing.Point(413, 518)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(53, 17)
        Me.lblTotal.TabIndex = 3
        Me.lblTotal.Text = "Total:"
        '
        'lblValorTotal
        '
        Me.lblValorTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblValorTotal.AutoEllipsis = True
        Me.lblValorTotal.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorTotal.Location = New System.Drawing.Point(461, 518)
        Me.lblValorTotal.Name = "lblValorTotal"
        Me.lblValorTotal.Size = New System.Drawing.Size(153, 16)
        Me.lblValorTotal.TabIndex = 4
        Me.lblValorTotal.Text = "999999999999"
        Me.lblValorTotal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'dgvOrdenCompraLinea
        '
        Me.dgvOrdenCompraLinea.AllowUserToAddRows = False
        Me.dgvOrdenCompraLinea.AllowUserToDeleteRows = False
        Me.dgvOrdenCompraLinea.AllowUserToResizeRows = False
        Me.dgvOrdenCompraLinea.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvOrdenCompraLinea.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvOrdenCompraLinea.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.dgvOrdenCompraLinea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvOrdenCompraLinea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.descripcion, Me.colPrecioSIva, Me.colGastoOServicio, Me.colEntidad, Me.colVencimiento, Me.colSucursal, Me.colBonif1, Me.colBonif2, Me.colBoni3, Me.colBonif4, Me.colIva, Me.vSubtotal, Me.colSubtotal})
        Me.dgvOrdenCompraLinea.ContextMenuStrip = Me.cmsLineas
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvOrdenCompraLinea.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvOrdenCompraLinea.Location = New System.Drawing.Point(12, 202)
        Me.dgvOrdenCompraLinea.MultiSelect = False
        Me.dgvOrdenCompraLinea.Name = "dgvOrdenCompraLinea"
        Me.dgvOrdenCompraLinea.ReadOnly = True
        Me.dgvOrdenCompraLinea.RowHeadersVisible = False
        Me.dgvOrdenCompraLinea.RowHeadersWidth = 20
        Me.dgvOrdenCompraLinea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOrdenCompraLinea.Size = New System.Drawing.Size(760, 286)
        Me.dgvOrdenCompraLinea.TabIndex = 0
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "cantidad"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn2.HeaderText = "#"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 41
        '
        'descripcion
        '
        Me.descripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.descripcion.DataPropertyName = "vDescripcion"
        Me.descripcion.HeaderText = "Descripción"
        Me.descripcion.Name = "descripcion"
        Me.descripcion.ReadOnly = True
        Me.descripcion.Width = 98
        '
        'colPrecioSIva
        '
        Me.colPrecioSIva.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPrecioSIva.DataPropertyName = "v_PrecioSinIva"
        DataGridViewCellStyle3.Format = "C2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.colPrecioSIva.DefaultCellStyle = DataGridViewCellStyle3
        Me.colPrecioSIva.HeaderText = "Precio"
        Me.colPrecioSIva.Name = "colPrecioSIva"
        Me.colPrecioSIva.ReadOnly = True
        Me.colPrecioSIva.Width = 67
        '
        'colGastoOServicio
        '
        Me.colGastoOServicio.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colGastoOServicio.DataPropertyName = "vGastoOServicio"
        Me.colGastoOServicio.HeaderText = "Gasto/Concepto"
        Me.colGastoOServicio.Name = "colGastoOServicio"
        Me.colGastoOServicio.ReadOnly = True
        Me.colGastoOServicio.Width = 124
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
        Me.colVencimiento.DataPropertyName = "vPeriodo"
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.colVencimiento.DefaultCellStyle = DataGridViewCellStyle4
        Me.colVencimiento.HeaderText = "Período"
        Me.colVencimiento.Name = "colVencimiento"
        Me.colVencimiento.ReadOnly = True
        Me.colVencimiento.Width = 75
        '
        'colSucursal
        '
        Me.colSucursal.DataPropertyName = "vSucursal"
        Me.colSucursal.HeaderText = "Sucursal"
        Me.colSucursal.Name = "colSucursal"
        Me.colSucursal.ReadOnly = True
        Me.colSucursal.Width = 81
        '
        'colBonif1
        '
        Me.colBonif1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonif1.DataPropertyName = "bonif1"
        DataGridViewCellStyle5.Format = "N2"
        Me.colBonif1.DefaultCellStyle = DataGridViewCellStyle5
        Me.colBonif1.HeaderText = "Bonif.1%"
        Me.colBonif1.Name = "colBonif1"
        Me.colBonif1.ReadOnly = True
        Me.colBonif1.Width = 83
        '
        'colBonif2
        '
        Me.colBonif2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonif2.DataPropertyName = "bonif2"
        DataGridViewCellStyle6.Format = "N2"
        Me.colBonif2.DefaultCellStyle = DataGridViewCellStyle6
        Me.colBonif2.HeaderText = "Bonif.2%"
        Me.colBonif2.Name = "colBonif2"
        Me.colBonif2.ReadOnly = True
        Me.colBonif2.Width = 83
        '
        'colBoni3
        '
        Me.colBoni3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBoni3.DataPropertyName = "bonif3"
        DataGridViewCellStyle7.Format = "N2"
        Me.colBoni3.DefaultCellStyle = DataGridViewCellStyle7
        Me.colBoni3.HeaderText = "Bonif.3%"
        Me.colBoni3.Name = "colBoni3"
        Me.colBoni3.ReadOnly = True
        Me.colBoni3.Width = 83
        '
        'colBonif4
        '
        Me.colBonif4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonif4.DataPropertyName = "bonif4"
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.colBonif4.DefaultCellStyle = DataGridViewCellStyle8
        Me.colBonif4.HeaderText = "Bonif.4%"
        Me.colBonif4.Name = "colBonif4"
        Me.colBonif4.ReadOnly = True
        Me.colBonif4.Width = 83
        '
        'colIva
        '
        Me.colIva.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colIva.DataPropertyName = "iva"
        Me.colIva.HeaderText = "Iva"
        Me.colIva.Name = "colIva"
        Me.colIva.ReadOnly = True
        Me.colIva.Width = 51
        '
        'vSubtotal
        '
        Me.vSubtotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.vSubtotal.DataPropertyName = "v_PrecioFinal"
        DataGridViewCellStyle9.Format = "C2"
        DataGridViewCellStyle9.NullValue = "0,00"
        Me.vSubtotal.DefaultCellStyle = DataGridViewCellStyle9
        Me.vSubtotal.HeaderText = "Pcio.Final"
        Me.vSubtotal.Name = "vSubtotal"
        Me.vSubtotal.ReadOnly = True
        Me.vSubtotal.Width = 85
        '
        'colSubtotal
        '
        Me.colSubtotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colSubtotal.DataPropertyName = "v_totallinea"
        DataGridViewCellStyle10.Format = "C2"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.colSubtotal.DefaultCellStyle = DataGridViewCellStyle10
        Me.colSubtotal.HeaderText = "Sub Total"
        Me.colSubtotal.Name = "colSubtotal"
        Me.colSubtotal.ReadOnly = True
        Me.colSubtotal.Width = 85
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 491)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Observaciones:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtObservaciones
        '
        Me.txtObservaciones.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtObservaciones.Location = New System.Drawing.Point(12, 507)
        Me.txtObservaciones.Multiline = True
        Me.txtObservaciones.Name = "txtObservaciones"
        Me.txtObservaciones.Size = New System.Drawing.Size(380, 39)
        Me.txtObservaciones.TabIndex = 1
        '
        'tmrBuscar
        '
        Me.tmrBuscar.Interval = 5000
        '
        'cbxSucursalGasto
        '
        Me.cbxSucursalGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSucursalGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSucursalGasto.DropDownWidth = 250
        Me.cbxSucursalGasto.FormattingEnabled = True
        Me.cbxSucursalGasto.Location = New System.Drawing.Point(565, 43)
        Me.cbxSucursalGasto.Name = "cbxSucursalGasto"
        Me.cbxSucursalGasto.Size = New System.Drawing.Size(127, 21)
        Me.cbxSucursalGasto.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cbxSucursalGasto, "Sucursal")
        '
        'cbxGasto
        '
        Me.cbxGasto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxGasto.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cbxGasto.DropDownHeight = 250
        Me.cbxGasto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxGasto.Location = New System.Drawing.Point(190, 44)
        Me.cbxGasto.Name = "cbxGasto"
        '
        '
        '
        Me.cbxGasto.RootElement.ControlBounds = New System.Drawing.Rectangle(190, 44, 125, 20)
        Me.cbxGasto.RootElement.StretchVertically = True
        Me.cbxGasto.Size = New System.Drawing.Size(175, 21)
        Me.cbxGasto.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cbxGasto, "Concepto del Gasto")
        '
        'cbxCentroCostos
        '
        Me.cbxCentroCostos.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cbxCentroCostos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxCentroCostos.Location = New System.Drawing.Point(7, 44)
        Me.cbxCentroCostos.Name = "cbxCentroCostos"
        '
        '
        '
        Me.cbxCentroCostos.RootElement.ControlBounds = New System.Drawing.Rectangle(7, 44, 125, 20)
        Me.cbxCentroCostos.RootElement.StretchVertically = True
        Me.cbxCentroCostos.Size = New System.Drawing.Size(175, 21)
        Me.cbxCentroCostos.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cbxCentroCostos, "Centro de Costos")
        '
        'dtpVencimientoGastos
        '
        Me.dtpVencimientoGastos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpVencimientoGastos.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimientoGastos.Location = New System.Drawing.Point(416, 43)
        Me.dtpVencimientoGastos.Name = "dtpVencimientoGastos"
        Me.dtpVencimientoGastos.Size = New System.Drawing.Size(104, 21)
        Me.dtpVencimientoGastos.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.dtpVencimientoGastos, "Período")
        '
        'btnAgregarProducto
        '
        Me.btnAgregarProducto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarProducto.Image = CType(resources.GetObject("btnAgregarProducto.Image"), System.Drawing.Image)
        Me.btnAgregarProducto.Location = New System.Drawing.Point(712, 8)
        Me.btnAgregarProducto.Name = "btnAgregarProducto"
        Me.btnAgregarProducto.Size = New System.Drawing.Size(31, 25)
        Me.btnAgregarProducto.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.btnAgregarProducto, "Agregar")
        Me.btnAgregarProducto.UseVisualStyleBackColor = True
        '
        'btnCancelarProducto
        '
        Me.btnCancelarProducto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarProducto.Image = CType(resources.GetObject("btnCancelarProducto.Image"), System.Drawing.Image)
        Me.btnCancelarProducto.Location = New System.Drawing.Point(712, 39)
        Me.btnCancelarProducto.Name = "btnCancelarProducto"
        Me.btnCancelarProducto.Size = New System.Drawing.Size(31, 25)
        Me.btnCancelarProducto.TabIndex = 11
        Me.btnCancelarProducto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnCancelarProducto, "Cancelar")
        Me.btnCancelarProducto.UseVisualStyleBackColor = True
        '
        'pbxInfoGasto
        '
        Me.pbxInfoGasto.Location = New System.Drawing.Point(666, 11)
        Me.pbxInfoGasto.Name = "pbxInfoGasto"
        Me.pbxInfoGasto.Size = New System.Drawing.Size(22, 22)
        Me.pbxInfoGasto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxInfoGasto.TabIndex = 197
        Me.pbxInfoGasto.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbxInfoGasto, "Si el valor es un reintegro, colocar en negativo. ")
        '
        'pbxInfoServ
        '
        Me.pbxInfoServ.Location = New System.Drawing.Point(666, 11)
        Me.pbxInfoServ.Name = "pbxInfoServ"
        Me.pbxInfoServ.Size = New System.Drawing.Size(22, 22)
        Me.pbxInfoServ.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxInfoServ.TabIndex = 196
        Me.pbxInfoServ.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbxInfoServ, "Si el valor es un reintegro, colocar en negativo. ")
        '
        'tbpImpuesto
        '
        Me.tbpImpuesto.Controls.Add(Me.txtImporteImp)
        Me.tbpImpuesto.Controls.Add(Me.Label16)
        Me.tbpImpuesto.Controls.Add(Me.Label15)
        Me.tbpImpuesto.Controls.Add(Me.cbxImpuesto)
        Me.tbpImpuesto.Controls.Add(Me.btnCancelarImp)
        Me.tbpImpuesto.Controls.Add(Me.btnAgregarImp)
        Me.tbpImpuesto.Location = New System.Drawing.Point(4, 22)
        Me.tbpImpuesto.Name = "tbpImpuesto"
        Me.tbpImpuesto.Size = New System.Drawing.Size(752, 74)
        Me.tbpImpuesto.TabIndex = 2
        Me.tbpImpuesto.Text = "Impuesto"
        Me.tbpImpuesto.UseVisualStyleBackColor = True
        '
        'txtImporteImp
        '
        Me.txtImporteImp.Location = New System.Drawing.Point(495, 11)
        Me.txtImporteImp.Name = "txtImporteImp"
        Me.txtImporteImp.Size = New System.Drawing.Size(99, 21)
        Me.txtImporteImp.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(18, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 13)
        Me.Label16.TabIndex = 198
        Me.Label16.Text = "Impuesto:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(429, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(58, 13)
        Me.Label15.TabIndex = 198
        Me.Label15.Text = "Importe:"
        '
        'cbxImpuesto
        '
        Me.cbxImpuesto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxImpuesto.FormattingEnabled = True
        Me.cbxImpuesto.Location = New System.Drawing.Point(90, 12)
        Me.cbxImpuesto.Name = "cbxImpuesto"
        Me.cbxImpuesto.Size = New System.Drawing.Size(333, 21)
        Me.cbxImpuesto.TabIndex = 0
        '
        'btnCancelarImp
        '
        Me.btnCancelarImp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarImp.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarImp.Image = CType(resources.GetObject("btnCancelarImp.Image"), System.Drawing.Image)
        Me.btnCancelarImp.Location = New System.Drawing.Point(709, 39)
        Me.btnCancelarImp.Name = "btnCancelarImp"
        Me.btnCancelarImp.Size = New System.Drawing.Size(34, 29)
        Me.btnCancelarImp.TabIndex = 3
        Me.btnCancelarImp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancelarImp.UseVisualStyleBackColor = True
        '
        'btnAgregarImp
        '
        Me.btnAgregarImp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarImp.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarImp.Image = CType(resources.GetObject("btnAgregarImp.Image"), System.Drawing.Image)
        Me.btnAgregarImp.Location = New System.Drawing.Point(709, 6)
        Me.btnAgregarImp.Name = "btnAgregarImp"
        Me.btnAgregarImp.Size = New System.Drawing.Size(34, 29)
        Me.btnAgregarImp.TabIndex = 2
        Me.btnAgregarImp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAgregarImp.UseVisualStyleBackColor = True
        '
        'tbpServicio
        '
        Me.tbpServicio.Controls.Add(Me.pbxInfoServ)
        Me.tbpServicio.Controls.Add(Me.btnCancelarServ)
        Me.tbpServicio.Controls.Add(Me.btnAgregarServ)
        Me.tbpServicio.Controls.Add(Me.nudCantServ)
        Me.tbpServicio.Controls.Add(Me.Label12)
        Me.tbpServicio.Controls.Add(Me.Label13)
        Me.tbpServicio.Controls.Add(Me.cbxIvaServ)
        Me.tbpServicio.Controls.Add(Me.txtImporteServ)
        Me.tbpServicio.Controls.Add(Me.txtDescripcionServ)
        Me.tbpServicio.Controls.Add(Me.Label14)
        Me.tbpServicio.Controls.Add(Me.cbxServicio)
        Me.tbpServicio.Controls.Add(Me.Label11)
        Me.tbpServicio.Controls.Add(Me.Label7)
        Me.tbpServicio.Location = New System.Drawing.Point(4, 22)
        Me.tbpServicio.Name = "tbpServicio"
        Me.tbpServicio.Size = New System.Drawing.Size(752, 74)
        Me.tbpServicio.TabIndex = 3
        Me.tbpServicio.Text = "Concepto"
        Me.tbpServicio.UseVisualStyleBackColor = True
        '
        'btnCancelarServ
        '
        Me.btnCancelarServ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarServ.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarServ.Image = CType(resources.GetObject("btnCancelarServ.Image"), System.Drawing.Image)
        Me.btnCancelarServ.Location = New System.Drawing.Point(708, 39)
        Me.btnCancelarServ.Name = "btnCancelarServ"
        Me.btnCancelarServ.Size = New System.Drawing.Size(35, 29)
        Me.btnCancelarServ.TabIndex = 6
        Me.btnCancelarServ.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancelarServ.UseVisualStyleBackColor = True
        '
        'btnAgregarServ
        '
        Me.btnAgregarServ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarServ.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarServ.Image = CType(resources.GetObject("btnAgregarServ.Image"), System.Drawing.Image)
        Me.btnAgregarServ.Location = New System.Drawing.Point(708, 6)
        Me.btnAgregarServ.Name = "btnAgregarServ"
        Me.btnAgregarServ.Size = New System.Drawing.Size(35, 29)
        Me.btnAgregarServ.TabIndex = 5
        Me.btnAgregarServ.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAgregarServ.UseVisualStyleBackColor = True
        '
        'nudCantServ
        '
        Me.nudCantServ.Location = New System.Drawing.Point(365, 12)
        Me.nudCantServ.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudCantServ.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCantServ.Name = "nudCantServ"
        Me.nudCantServ.Size = New System.Drawing.Size(54, 21)
        Me.nudCantServ.TabIndex = 1
        Me.nudCantServ.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(321, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(39, 13)
        Me.Label12.TabIndex = 192
        Me.Label12.Text = "Cant:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(424, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(31, 13)
        Me.Label13.TabIndex = 190
        Me.Label13.Text = "Iva:"
        '
        'cbxIvaServ
        '
        Me.cbxIvaServ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaServ.FormattingEnabled = True
        Me.cbxIvaServ.Location = New System.Drawing.Point(460, 12)
        Me.cbxIvaServ.Name = "cbxIvaServ"
        Me.cbxIvaServ.Size = New System.Drawing.Size(55, 21)
        Me.cbxIvaServ.TabIndex = 2
        '
        'txtImporteServ
        '
        Me.txtImporteServ.Location = New System.Drawing.Point(583, 12)
        Me.txtImporteServ.Name = "txtImporteServ"
        Me.txtImporteServ.Size = New System.Drawing.Size(78, 21)
        Me.txtImporteServ.TabIndex = 3
        '
        'txtDescripcionServ
        '
        Me.txtDescripcionServ.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDescripcionServ.Location = New System.Drawing.Point(90, 12)
        Me.txtDescripcionServ.Name = "txtDescripcionServ"
        Me.txtDescripcionServ.Size = New System.Drawing.Size(224, 21)
        Me.txtDescripcionServ.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(520, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 13)
        Me.Label14.TabIndex = 189
        Me.Label14.Text = "Importe:"
        '
        'cbxServicio
        '
        Me.cbxServicio.FormattingEnabled = True
        Me.cbxServicio.Location = New System.Drawing.Point(90, 43)
        Me.cbxServicio.Name = "cbxServicio"
        Me.cbxServicio.Size = New System.Drawing.Size(329, 21)
        Me.cbxServicio.TabIndex = 4
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(19, 47)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(66, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Concepto:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoEllipsis = True
        Me.Label7.Location = New System.Drawing.Point(3, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Descripción:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbpGasto
        '
        Me.tbpGasto.Controls.Add(Me.pbxInfoGasto)
        Me.tbpGasto.Controls.Add(Me.nudCantGasto)
        Me.tbpGasto.Controls.Add(Me.lblSucGasto)
        Me.tbpGasto.Controls.Add(Me.lblCantidad)
        Me.tbpGasto.Controls.Add(Me.Label24)
        Me.tbpGasto.Controls.Add(Me.dtpVencimientoGastos)
        Me.tbpGasto.Controls.Add(Me.cbxCentroCostos)
        Me.tbpGasto.Controls.Add(Me.txtDescripcionGasto)
        Me.tbpGasto.Controls.Add(Me.txtImporteGasto)
        Me.tbpGasto.Controls.Add(Me.cbxGasto)
        Me.tbpGasto.Controls.Add(Me.cbxSucursalGasto)
        Me.tbpGasto.Controls.Add(Me.lblLineaDesc)
        Me.tbpGasto.Controls.Add(Me.lblIva)
        Me.tbpGasto.Controls.Add(Me.cbxIvaGasto)
        Me.tbpGasto.Controls.Add(Me.Label8)
        Me.tbpGasto.Controls.Add(Me.btnCancelarGasto)
        Me.tbpGasto.Controls.Add(Me.btnAgregarGasto)
        Me.tbpGasto.Location = New System.Drawing.Point(4, 22)
        Me.tbpGasto.Name = "tbpGasto"
        Me.tbpGasto.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpGasto.Size = New System.Drawing.Size(752, 74)
        Me.tbpGasto.TabIndex = 1
        Me.tbpGasto.Text = "Gasto"
        Me.tbpGasto.UseVisualStyleBackColor = True
        '
        'nudCantGasto
        '
        Me.nudCantGasto.Location = New System.Drawing.Point(365, 12)
        Me.nudCantGasto.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudCantGasto.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCantGasto.Name = "nudCantGasto"
        Me.nudCantGasto.Size = New System.Drawing.Size(54, 21)
        Me.nudCantGasto.TabIndex = 1
        Me.nudCantGasto.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblSucGasto
        '
        Me.lblSucGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSucGasto.AutoSize = True
        Me.lblSucGasto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSucGasto.Location = New System.Drawing.Point(526, 47)
        Me.lblSucGasto.Name = "lblSucGasto"
        Me.lblSucGasto.Size = New System.Drawing.Size(33, 13)
        Me.lblSucGasto.TabIndex = 184
        Me.lblSucGasto.Text = "Suc:"
        '
        'lblCantidad
        '
        Me.lblCantidad.AutoSize = True
        Me.lblCantidad.Location = New System.Drawing.Point(321, 16)
        Me.lblCantidad.Name = "lblCantidad"
        Me.lblCantidad.Size = New System.Drawing.Size(39, 13)
        Me.lblCantidad.TabIndex = 186
        Me.lblCantidad.Text = "Cant:"
        Me.lblCantidad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(379, 47)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(31, 13)
        Me.Label24.TabIndex = 183
        Me.Label24.Text = "Per:"
        '
        'txtDescripcionGasto
        '
        Me.txtDescripcionGasto.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDescripcionGasto.Location = New System.Drawing.Point(90, 12)
        Me.txtDescripcionGasto.Name = "txtDescripcionGasto"
        Me.txtDescripcionGasto.Size = New System.Drawing.Size(224, 21)
        Me.txtDescripcionGasto.TabIndex = 0
        '
        'txtImporteGasto
        '
        Me.txtImporteGasto.Location = New System.Drawing.Point(583, 12)
        Me.txtImporteGasto.Name = "txtImporteGasto"
        Me.txtImporteGasto.Size = New System.Drawing.Size(78, 21)
        Me.txtImporteGasto.TabIndex = 3
        '
        'lblLineaDesc
        '
        Me.lblLineaDesc.AutoEllipsis = True
        Me.lblLineaDesc.Location = New System.Drawing.Point(3, 16)
        Me.lblLineaDesc.Name = "lblLineaDesc"
        Me.lblLineaDesc.Size = New System.Drawing.Size(82, 13)
        Me.lblLineaDesc.TabIndex = 0
        Me.lblLineaDesc.Text = "Descripción:"
        Me.lblLineaDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblIva
        '
        Me.lblIva.AutoSize = True
        Me.lblIva.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIva.Location = New System.Drawing.Point(424, 16)
        Me.lblIva.Name = "lblIva"
        Me.lblIva.Size = New System.Drawing.Size(31, 13)
        Me.lblIva.TabIndex = 10
        Me.lblIva.Text = "Iva:"
        '
        'cbxIvaGasto
        '
        Me.cbxIvaGasto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaGasto.FormattingEnabled = True
        Me.cbxIvaGasto.Location = New System.Drawing.Point(460, 12)
        Me.cbxIvaGasto.Name = "cbxIvaGasto"
        Me.cbxIvaGasto.Size = New System.Drawing.Size(55, 21)
        Me.cbxIvaGasto.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(520, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Importe:"
        '
        'btnCancelarGasto
        '
        Me.btnCancelarGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarGasto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarGasto.Image = CType(resources.GetObject("btnCancelarGasto.Image"), System.Drawing.Image)
        Me.btnCancelarGasto.Location = New System.Drawing.Point(706, 39)
        Me.btnCancelarGasto.Name = "btnCancelarGasto"
        Me.btnCancelarGasto.Size = New System.Drawing.Size(37, 29)
        Me.btnCancelarGasto.TabIndex = 9
        Me.btnCancelarGasto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancelarGasto.UseVisualStyleBackColor = True
        '
        'btnAgregarGasto
        '
        Me.btnAgregarGasto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarGasto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarGasto.Image = CType(resources.GetObject("btnAgregarGasto.Image"), System.Drawing.Image)
        Me.btnAgregarGasto.Location = New System.Drawing.Point(706, 6)
        Me.btnAgregarGasto.Name = "btnAgregarGasto"
        Me.btnAgregarGasto.Size = New System.Drawing.Size(37, 29)
        Me.btnAgregarGasto.TabIndex = 8
        Me.btnAgregarGasto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAgregarGasto.UseVisualStyleBackColor = True
        '
        'tbpMercaderia
        '
        Me.tbpMercaderia.Controls.Add(Me.pnlMercaderia)
        Me.tbpMercaderia.Location = New System.Drawing.Point(4, 22)
        Me.tbpMercaderia.Name = "tbpMercaderia"
        Me.tbpMercaderia.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpMercaderia.Size = New System.Drawing.Size(752, 74)
        Me.tbpMercaderia.TabIndex = 0
        Me.tbpMercaderia.Text = "Producto"
        Me.tbpMercaderia.UseVisualStyleBackColor = True
        '
        'pnlMercaderia
        '
        Me.pnlMercaderia.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlMercaderia.Controls.Add(Me.Label17)
        Me.pnlMercaderia.Controls.Add(Me.txtDescProd)
        Me.pnlMercaderia.Controls.Add(Me.Label1)
        Me.pnlMercaderia.Controls.Add(Me.txtCodigoProducto)
        Me.pnlMercaderia.Controls.Add(Me.lblTitCosto)
        Me.pnlMercaderia.Controls.Add(Me.btnAgregarProducto)
        Me.pnlMercaderia.Controls.Add(Me.txtCostoProducto)
        Me.pnlMercaderia.Controls.Add(Me.Label18)
        Me.pnlMercaderia.Controls.Add(Me.numCant)
        Me.pnlMercaderia.Controls.Add(Me.Label21)
        Me.pnlMercaderia.Controls.Add(Me.btnBuscarProducto)
        Me.pnlMercaderia.Controls.Add(Me.cbxIvaProducto)
        Me.pnlMercaderia.Controls.Add(Me.btnCancelarProducto)
        Me.pnlMercaderia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMercaderia.Location = New System.Drawing.Point(3, 3)
        Me.pnlMercaderia.Name = "pnlMercaderia"
        Me.pnlMercaderia.Size = New System.Drawing.Size(746, 68)
        Me.pnlMercaderia.TabIndex = 200
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(419, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(43, 13)
        Me.Label17.TabIndex = 193
        Me.Label17.Text = "Cant.:"
        '
        'txtDescProd
        '
        Me.txtDescProd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescProd.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescProd.Location = New System.Drawing.Point(227, 41)
        Me.txtDescProd.Name = "txtDescProd"
        Me.txtDescProd.Size = New System.Drawing.Size(300, 21)
        Me.txtDescProd.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(146, 45)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 174
        Me.Label1.Text = "Descripción:"
        '
        'txtCodigoProducto
        '
        Me.txtCodigoProducto.Location = New System.Drawing.Point(69, 11)
        Me.txtCodigoProducto.Name = "txtCodigoProducto"
        Me.txtCodigoProducto.Size = New System.Drawing.Size(304, 21)
        Me.txtCodigoProducto.TabIndex = 0
        '
        'lblTitCosto
        '
        Me.lblTitCosto.AutoEllipsis = True
        Me.lblTitCosto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCosto.ForeColor = System.Drawing.Color.White
        Me.lblTitCosto.Location = New System.Drawing.Point(542, 15)
        Me.lblTitCosto.Name = "lblTitCosto"
        Me.lblTitCosto.Size = New System.Drawing.Size(67, 16)
        Me.lblTitCosto.TabIndex = 189
        Me.lblTitCosto.Text = "Costo Br:"
        Me.lblTitCosto.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCostoProducto
        '
        Me.txtCostoProducto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostoProducto.Location = New System.Drawing.Point(615, 12)
        Me.txtCostoProducto.Name = "txtCostoProducto"
        Me.txtCostoProducto.Size = New System.Drawing.Size(89, 21)
        Me.txtCostoProducto.TabIndex = 3
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(10, 14)
        Me.Label18.Margin = New System.Windows.Forms.Padding(0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(52, 13)
        Me.Label18.TabIndex = 173
        Me.Label18.Text = "Código:"
        '
        'numCant
        '
        Me.numCant.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numCant.Location = New System.Drawing.Point(468, 12)
        Me.numCant.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.numCant.Name = "numCant"
        Me.numCant.Size = New System.Drawing.Size(59, 21)
        Me.numCant.TabIndex = 2
        Me.numCant.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(31, 44)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(31, 13)
        Me.Label21.TabIndex = 176
        Me.Label21.Text = "Iva:"
        '
        'btnBuscarProducto
        '
        Me.btnBuscarProducto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarProducto.Image = CType(resources.GetObject("btnBuscarProducto.Image"), System.Drawing.Image)
        Me.btnBuscarProducto.Location = New System.Drawing.Point(379, 9)
        Me.btnBuscarProducto.Name = "btnBuscarProducto"
        Me.btnBuscarProducto.Size = New System.Drawing.Size(25, 25)
        Me.btnBuscarProducto.TabIndex = 1
        Me.btnBuscarProducto.UseVisualStyleBackColor = True
        '
        'cbxIvaProducto
        '
        Me.cbxIvaProducto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaProducto.FormattingEnabled = True
        Me.cbxIvaProducto.Location = New System.Drawing.Point(69, 41)
        Me.cbxIvaProducto.Name = "cbxIvaProducto"
        Me.cbxIvaProducto.Size = New System.Drawing.Size(64, 21)
        Me.cbxIvaProducto.TabIndex = 6
        '
        'tbcLinea
        '
        Me.tbcLinea.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcLinea.Controls.Add(Me.tbpMercaderia)
        Me.tbcLinea.Controls.Add(Me.tbpGasto)
        Me.tbcLinea.Controls.Add(Me.tbpServicio)
        Me.tbcLinea.Controls.Add(Me.tbpImpuesto)
        Me.tbcLinea.Location = New System.Drawing.Point(12, 96)
        Me.tbcLinea.Name = "tbcLinea"
        Me.tbcLinea.SelectedIndex = 0
        Me.tbcLinea.Size = New System.Drawing.Size(760, 100)
        Me.tbcLinea.TabIndex = 0
        '
        'FrmOrdenCompra
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.tbcLinea)
        Me.Controls.Add(Me.txtObservaciones)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.dgvOrdenCompraLinea)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.gbxDatos)
        Me.Controls.Add(Me.lblValorTotal)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 601)
        Me.Name = "FrmOrdenCompra"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Orden Compra"
        Me.gbxDatos.ResumeLayout(False)
        Me.gbxDatos.PerformLayout()
        Me.cmsLineas.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvOrdenCompraLinea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxGasto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxCentroCostos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxInfoGasto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxInfoServ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpImpuesto.ResumeLayout(False)
        Me.tbpImpuesto.PerformLayout()
        Me.tbpServicio.ResumeLayout(False)
        Me.tbpServicio.PerformLayout()
        CType(Me.nudCantServ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpGasto.ResumeLayout(False)
        Me.tbpGasto.PerformLayout()
        CType(Me.nudCantGasto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpMercaderia.ResumeLayout(False)
        Me.pnlMercaderia.ResumeLayout(False)
        Me.pnlMercaderia.PerformLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcLinea.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
