Partial Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFacturasCompra))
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
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tbpFacturasCompra = New System.Windows.Forms.TabPage()
        Me.pnlBuscar = New System.Windows.Forms.Panel()
        Me.ToolStripUno = New System.Windows.Forms.ToolStrip()
        Me.tsddBtnAgregar = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btnNuevaFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnNuevaFactuarPrueba = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnFacturaAzul = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCajaChica = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCajaChicaPrueba = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNuevaNotaCredito = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnNuevaNotaCreditoPrueba = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNuevaNotaDebito = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnNuevaNotaDebitoPrueba = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnDevolverCheques = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxRangoDesdeHasta = New System.Windows.Forms.GroupBox()
        Me.txtNumero = New System.Windows.Forms.TextBox()
        Me.lblNumero = New System.Windows.Forms.Label()
        Me.cbxSucursales = New System.Windows.Forms.ComboBox()
        Me.lblFechaHasta = New System.Windows.Forms.Label()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.lblFechaDesde = New System.Windows.Forms.Label()
        Me.btnBuscarFacturas = New System.Windows.Forms.Button()
        Me.splPrincipal = New System.Windows.Forms.SplitContainer()
        Me.gbxComprobantes = New System.Windows.Forms.GroupBox()
        Me.dgvFacturas = New System.Windows.Forms.DataGridView()
        Me.colFacAzul = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProveedor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTotalFactura = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMonedaCarga = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCotizacion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegistro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMarcado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colObs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colExcluirControl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsFactura = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnGenerarRemitoIngr = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnGenerarRemitoEgr = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnGenerarRemitoVNL = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnMarcar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnImprimirComprobante = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAnularFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEliminarFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSuperUsuario = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnReasiento = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnConciliarFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnNotaCreditoFcCompra = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSeguirCargandoFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnFacturaAsociada = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnActCostosProd = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnExcluirControlRemitos = New System.Windows.Forms.ToolStripMenuItem()
        Me.spcDcha = New System.Windows.Forms.SplitContainer()
        Me.gbxLineaFactura = New System.Windows.Forms.GroupBox()
        Me.dgvFacturaLinea = New System.Windows.Forms.DataGridView()
        Me.cmsFacturaLinea = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnModificarConcepto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarCentroCosto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModificarPeriodoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEtiquetaCompra = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxImpuestos = New System.Windows.Forms.GroupBox()
        Me.dgvFacturaImpuesto = New System.Windows.Forms.DataGridView()
        Me.colImpuestoImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbcFacturas = New System.Windows.Forms.TabControl()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GridFinder1 = New modTesoreria.GridFinder()
        Me.colCantidadLineas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecioNeto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecioCotiz = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPeriodo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonif = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonifPorc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSubtotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSubTotalNeto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroRemito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantidadPendienteRL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNrosRemitos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProductoId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbpFacturasCompra.SuspendLayout()
        Me.pnlBuscar.SuspendLayout()
        Me.ToolStripUno.SuspendLayout()
        Me.gbxRangoDesdeHasta.SuspendLayout()
        CType(Me.splPrincipal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splPrincipal.Panel1.SuspendLayout()
        Me.splPrincipal.Panel2.SuspendLayout()
        Me.splPrincipal.SuspendLayout()
        Me.gbxComprobantes.SuspendLayout()
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsFactura.SuspendLayout()
        CType(Me.spcDcha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcDcha.Panel1.SuspendLayout()
        Me.spcDcha.Panel2.SuspendLayout()
        Me.spcDcha.SuspendLayout()
        Me.gbxLineaFactura.SuspendLayout()
        CType(Me.dgvFacturaLinea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsFacturaLinea.SuspendLayout()
        Me.gbxImpuestos.SuspendLayout()
        CType(Me.dgvFacturaImpuesto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcFacturas.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbpFacturasCompra
        '
        Me.tbpFacturasCompra.Controls.Add(Me.pnlBuscar)
        Me.tbpFacturasCompra.Controls.Add(Me.splPrincipal)
        Me.tbpFacturasCompra.Location = New System.Drawing.Point(4, 22)
        Me.tbpFacturasCompra.Name = "tbpFacturasCompra"
        Me.tbpFacturasCompra.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpFacturasCompra.Size = New System.Drawing.Size(893, 430)
        Me.tbpFacturasCompra.TabIndex = 0
        Me.tbpFacturasCompra.Text = "Facturas de Compra"
        Me.tbpFacturasCompra.UseVisualStyleBackColor = True
        '
        'pnlBuscar
        '
        Me.pnlBuscar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBuscar.Controls.Add(Me.ToolStripUno)
        Me.pnlBuscar.Controls.Add(Me.gbxRangoDesdeHasta)
        Me.pnlBuscar.Location = New System.Drawing.Point(6, 3)
        Me.pnlBuscar.Name = "pnlBuscar"
        Me.pnlBuscar.Size = New System.Drawing.Size(884, 46)
        Me.pnlBuscar.TabIndex = 1
        '
        'ToolStripUno
        '
        Me.ToolStripUno.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripUno.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.ToolStripUno.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsddBtnAgregar})
        Me.ToolStripUno.Location = New System.Drawing.Point(736, 9)
        Me.ToolStripUno.Name = "ToolStripUno"
        Me.ToolStripUno.Size = New System.Drawing.Size(74, 25)
        Me.ToolStripUno.TabIndex = 0
        Me.ToolStripUno.Text = "Agregar"
        '
        'tsddBtnAgregar
        '
        Me.tsddBtnAgregar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsddBtnAgregar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNuevaFactura, Me.btnNuevaFactuarPrueba, Me.btnFacturaAzul, Me.ToolStripSeparator1, Me.btnCajaChica, Me.btnCajaChicaPrueba, Me.ToolStripSeparator5, Me.btnNuevaNotaCredito, Me.btnNuevaNotaCreditoPrueba, Me.ToolStripSeparator2, Me.btnNuevaNotaDebito, Me.btnNuevaNotaDebitoPrueba, Me.ToolStripSeparator6, Me.btnDevolverCheques})
        Me.tsddBtnAgregar.ForeColor = System.Drawing.Color.Black
        Me.tsddBtnAgregar.Image = CType(resources.GetObject("tsddBtnAgregar.Image"), System.Drawing.Image)
        Me.tsddBtnAgregar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsddBtnAgregar.Name = "tsddBtnAgregar"
        Me.tsddBtnAgregar.Size = New System.Drawing.Size(62, 22)
        Me.tsddBtnAgregar.Text = "Agregar"
        '
        'btnNuevaFactura
        '
        Me.btnNuevaFactura.Image = Global.modCompras.My.Resources.Resources.add
        Me.btnNuevaFactura.Name = "btnNuevaFactura"
        Me.btnNuevaFactura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnNuevaFactura.Size = New System.Drawing.Size(206, 22)
        Me.btnNuevaFactura.Text = "Factura"
        '
        'btnNuevaFactuarPrueba
        '
        Me.btnNuevaFactuarPrueba.Image = Global.modCompras.My.Resources.Resources.add
        Me.btnNuevaFactuarPrueba.Name = "btnNuevaFactuarPrueba"
        Me.btnNuevaFactuarPrueba.Size = New System.Drawing.Size(206, 22)
        Me.btnNuevaFactuarPrueba.Text = "Factura (Prueba)"
        '
        'btnFacturaAzul
        '
        Me.btnFacturaAzul.Name = "btnFacturaAzul"
        Me.btnFacturaAzul.Size = New System.Drawing.Size(206, 22)
        Me.btnFacturaAzul.Text = "Factura*"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(203, 6)
        '
        'btnCajaChica
        '
        Me.btnCajaChica.Enabled = False
        Me.btnCajaChica.Image = Global.modCompras.My.Resources.Resources.add_caja2
        Me.btnCajaChica.Name = "btnCajaChica"
        Me.btnCajaChica.Size = New System.Drawing.Size(206, 22)
        Me.btnCajaChica.Text = "Caja Chica"
        '
        'btnCajaChicaPrueba
        '
        Me.btnCajaChicaPrueba.Enabled = False
        Me.btnCajaChicaPrueba.Image = Global.modCompras.My.Resources.Resources.add_caja2
        Me.btnCajaChicaPrueba.Name = "btnCajaChicaPrueba"
        Me.btnCajaChicaPrueba.Size = New System.Drawing.Size(206, 22)
        Me.btnCajaChicaPrueba.Text = "Caja Chica Prueba"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(203, 6)
        '
        'btnNuevaNotaCredito
        '
        Me.btnNuevaNotaCredito.Image = Global.modCompras.My.Resources.Resources.add
        Me.btnNuevaNotaCredito.Name = "btnNuevaNotaCredito"
        Me.btnNuevaNotaCredito.Size = New System.Drawing.Size(206, 22)
        Me.btnNuevaNotaCredito.Text = "Nota de Credito"
        '
        'btnNuevaNotaCreditoPrueba
        '
        Me.btnNuevaNotaCreditoPrueba.Image = Global.modCompras.My.Resources.Resources.add
        Me.btnNuevaNotaCreditoPrueba.Name = "btnNuevaNotaCreditoPrueba"
        Me.btnNuevaNotaCreditoPrueba.Size = New System.Drawing.Size(206, 22)
        Me.btnNuevaNotaCreditoPrueba.Text = "Nota de Credito (Prueba)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(203, 6)
        '
        'btnNuevaNotaDebito
        '
        Me.btnNuevaNotaDebito.Image = Global.modCompras.My.Resources.Resources.add
        Me.btnNuevaNotaDebito.Name = "btnNuevaNotaDebito"
        Me.btnNuevaNotaDebito.Size = New System.Drawing.Size(206, 22)
        Me.btnNuevaNotaDebito.Text = "Nota de Debito"
        '
        'btnNuevaNotaDebitoPrueba
        '
        Me.btnNuevaNotaDebitoPrueba.Image = Global.modCompras.My.Resources.Resources.add
        Me.btnNuevaNotaDebitoPrueba.Name = "btnNuevaNotaDebitoPrueba"
        Me.btnNuevaNotaDebitoPrueba.Size = New System.Drawing.Size(206, 22)
        Me.btnNuevaNotaDebitoPrueba.Text = "Nota de Debito (Prueba)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(203, 6)
        '
        'btnDevolverCheques
        '
        Me.btnDevolverCheques.Image = CType(resources.GetObject("btnDevolverCheques.Image"), System.Drawing.Image)
        Me.btnDevolverCheques.Name = "btnDevolverCheques"
        Me.btnDevolverCheques.Size = New System.Drawing.Size(206, 22)
        Me.btnDevolverCheques.Text = "Devolver Cheques"
        '
        'gbxRangoDesdeHasta
        '
        Me.gbxRangoDesdeHasta.Controls.Add(Me.txtNumero)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblNumero)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.cbxSucursales)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblFechaHasta)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.dtpHasta)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.dtpDesde)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblFechaDesde)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.btnBuscarFacturas)
        Me.gbxRangoDesdeHasta.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.gbxRangoDesdeHasta.Location = New System.Drawing.Point(3, 3)
        Me.gbxRangoDesdeHasta.Name = "gbxRangoDesdeHasta"
        Me.gbxRangoDesdeHasta.Size = New System.Drawing.Size(730, 37)
        Me.gbxRangoDesdeHasta.TabIndex = 0
        Me.gbxRangoDesdeHasta.TabStop = False
        Me.gbxRangoDesdeHasta.Text = "Buscar"
        '
        'txtNumero
        '
        Me.txtNumero.Location = New System.Drawing.Point(538, 13)
        Me.txtNumero.Name = "txtNumero"
        Me.txtNumero.Size = New System.Drawing.Size(152, 21)
        Me.txtNumero.TabIndex = 185
        '
        'lblNumero
        '
        Me.lblNumero.AutoSize = True
        Me.lblNumero.ForeColor = System.Drawing.Color.Black
        Me.lblNumero.Location = New System.Drawing.Point(496, 18)
        Me.lblNumero.Name = "lblNumero"
        Me.lblNumero.Size = New System.Drawing.Size(36, 13)
        Me.lblNumero.TabIndex = 184
        Me.lblNumero.Text = "Nro.:"
        '
        'cbxSucursales
        '
        Me.cbxSucursales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSucursales.DropDownWidth = 200
        Me.cbxSucursales.FormattingEnabled = True
        Me.cbxSucursales.Location = New System.Drawing.Point(299, 12)
        Me.cbxSucursales.Name = "cbxSucursales"
        Me.cbxSucursales.Size = New System.Drawing.Size(191, 21)
        Me.cbxSucursales.TabIndex = 182
        '
        'lblFechaHasta
        '
        Me.lblFechaHasta.AutoSize = True
        Me.lblFechaHasta.ForeColor = System.Drawing.Color.Black
        Me.lblFechaHasta.Location = New System.Drawing.Point(154, 16)
        Me.lblFechaHasta.Name = "lblFechaHasta"
        Me.lblFechaHasta.Size = New System.Drawing.Size(39, 13)
        Me.lblFechaHasta.TabIndex = 178
        Me.lblFechaHasta.Text = "Hasta"
        '
        'dtpHasta
        '
        Me.dtpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpHasta.Location = New System.Drawing.Point(195, 12)
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Size = New System.Drawing.Size(98, 21)
        Me.dtpHasta.TabIndex = 177
        '
        'dtpDesde
        '
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDesde.Location = New System.Drawing.Point(50, 12)
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Size = New System.Drawing.Size(98, 21)
        Me.dtpDesde.TabIndex = 175
        '
        'lblFechaDesde
        '
        Me.lblFechaDesde.AutoSize = True
        Me.lblFechaDesde.ForeColor = System.Drawing.Color.Black
        Me.lblFechaDesde.Location = New System.Drawing.Point(6, 16)
        Me.lblFechaDesde.Name = "lblFechaDesde"
        Me.lblFechaDesde.Size = New System.Drawing.Size(43, 13)
        Me.lblFechaDesde.TabIndex = 176
        Me.lblFechaDesde.Text = "Desde"
        '
        'btnBuscarFacturas
        '
        Me.btnBuscarFacturas.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarFacturas.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarFacturas.Image = Global.modCompras.My.Resources.Resources.buscar
        Me.btnBuscarFacturas.Location = New System.Drawing.Point(696, 10)
        Me.btnBuscarFacturas.Name = "btnBuscarFacturas"
        Me.btnBuscarFacturas.Size = New System.Drawing.Size(25, 25)
        Me.btnBuscarFacturas.TabIndex = 174
        Me.btnBuscarFacturas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnBuscarFacturas, "Presione F3 para buscar entre los comprobantes ya cargados.")
        Me.btnBuscarFacturas.UseVisualStyleBackColor = True
        '
        'splPrincipal
        '
        Me.splPrincipal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.splPrincipal.Location = New System.Drawing.Point(6, 49)
        Me.splPrincipal.Name = "splPrincipal"
        '
        'splPrincipal.Panel1
        '
        Me.splPrincipal.Panel1.Controls.Add(Me.gbxComprobantes)
        '
        'splPrincipal.Panel2
        '
        Me.splPrincipal.Panel2.Controls.Add(Me.spcDcha)
        Me.splPrincipal.Size = New System.Drawing.Size(884, 375)
        Me.splPrincipal.SplitterDistance = 343
        Me.splPrincipal.TabIndex = 0
        '
        'gbxComprobantes
        '
        Me.gbxComprobantes.Controls.Add(Me.dgvFacturas)
        Me.gbxComprobantes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxComprobantes.Location = New System.Drawing.Point(0, 0)
        Me.gbxComprobantes.Name = "gbxComprobantes"
        Me.gbxComprobantes.Size = New System.Drawing.Size(343, 375)
        Me.gbxComprobantes.TabIndex = 0
        Me.gbxComprobantes.TabStop = False
        Me.gbxComprobantes.Text = "Comprobantes"
        '
        'dgvFacturas
        '
        Me.dgvFacturas.AllowUserToAddRows = False
        Me.dgvFacturas.AllowUserToDeleteRows = False
        Me.dgvFacturas.AllowUserToOrderColumns = True
        Me.dgvFacturas.AllowUserToResizeRows = False
        Me.dgvFacturas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFacturas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFacAzul, Me.colProveedor, Me.colTipo, Me.colFecha, Me.colVto, Me.colTotalFactura, Me.colMonedaCarga, Me.colCotizacion, Me.colRegistro, Me.colMarcado, Me.colObs, Me.colId, Me.colExcluirControl})
        Me.dgvFacturas.ContextMenuStrip = Me.cmsFactura
        Me.dgvFacturas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFacturas.Location = New System.Drawing.Point(3, 16)
        Me.dgvFacturas.Name = "dgvFacturas"
        Me.dgvFacturas.ReadOnly = True
        Me.dgvFacturas.RowHeadersVisible = False
        Me.dgvFacturas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFacturas.Size = New System.Drawing.Size(337, 356)
        Me.dgvFacturas.TabIndex = 0
        '
        'colFacAzul
        '
        Me.colFacAzul.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colFacAzul.DefaultCellStyle = DataGridViewCellStyle1
        Me.colFacAzul.HeaderText = ""
        Me.colFacAzul.Name = "colFacAzul"
        Me.colFacAzul.ReadOnly = True
        Me.colFacAzul.Width = 19
        '
        'colProveedor
        '
        Me.colProveedor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colProveedor.DataPropertyName = "AyNentidad"
        Me.colProveedor.HeaderText = "Proveedor"
        Me.colProveedor.Name = "colProveedor"
        Me.colProveedor.ReadOnly = True
        Me.colProveedor.Visible = False
        '
        'colTipo
        '
        Me.colTipo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTipo.DataPropertyName = "v_PrefijoTipoNro"
        Me.colTipo.HeaderText = "Tipo-Nro."
        Me.colTipo.Name = "colTipo"
        Me.colTipo.ReadOnly = True
        Me.colTipo.ToolTipText = "Tipo de Factura"
        Me.colTipo.Width = 76
        '
        'colFecha
        '
        Me.colFecha.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFecha.DataPropertyName = "fecha"
        DataGridViewCellStyle2.Format = "d"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.colFecha.DefaultCellStyle = DataGridViewCellStyle2
        Me.colFecha.HeaderText = "Fecha"
        Me.colFecha.Name = "colFecha"
        Me.colFecha.ReadOnly = True
        Me.colFecha.Width = 62
        '
        'colVto
        '
        Me.colVto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colVto.DataPropertyName = "vencimiento"
        DataGridViewCellStyle3.Format = "d"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.colVto.DefaultCellStyle = DataGridViewCellStyle3
        Me.colVto.HeaderText = "Venc."
        Me.colVto.Name = "colVto"
        Me.colVto.ReadOnly = True
        Me.colVto.ToolTipText = "Vencimiento"
        Me.colVto.Width = 60
        '
        'colTotalFactura
        '
        Me.colTotalFactura.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTotalFactura.DataPropertyName = "v_TotalFactura"
        DataGridViewCellStyle4.Format = "C2"
        DataGridViewCellStyle4.NullValue = "0"
        Me.colTotalFactura.DefaultCellStyle = DataGridViewCellStyle4
        Me.colTotalFactura.HeaderText = "Total"
        Me.colTotalFactura.Name = "colTotalFactura"
        Me.colTotalFactura.ReadOnly = True
        Me.colTotalFactura.Width = 56
        '
        'colMonedaCarga
        '
        Me.colMonedaCarga.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colMonedaCarga.DataPropertyName = "vMonedaCargaNombreAdic"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMonedaCarga.DefaultCellStyle = DataGridViewCellStyle5
        Me.colMonedaCarga.HeaderText = "Moneda"
        Me.colMonedaCarga.Name = "colMonedaCarga"
        Me.colMonedaCarga.ReadOnly = True
        Me.colMonedaCarga.Width = 71
        '
        'colCotizacion
        '
        Me.colCotizacion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCotizacion.DataPropertyName = "vCotizacionAdic"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCotizacion.DefaultCellStyle = DataGridViewCellStyle6
        Me.colCotizacion.HeaderText = "Cotización"
        Me.colCotizacion.Name = "colCotizacion"
        Me.colCotizacion.ReadOnly = True
        Me.colCotizacion.Width = 81
        '
        'colRegistro
        '
        Me.colRegistro.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colRegistro.DataPropertyName = "v_Registro"
        Me.colRegistro.HeaderText = "Registró"
        Me.colRegistro.Name = "colRegistro"
        Me.colRegistro.ReadOnly = True
        Me.colRegistro.ToolTipText = "Creador de la factura"
        Me.colRegistro.Width = 71
        '
        'colMarcado
        '
        Me.colMarcado.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colMarcado.DataPropertyName = "v_Marcado"
        Me.colMarcado.HeaderText = "Marcado"
        Me.colMarcado.Name = "colMarcado"
        Me.colMarcado.ReadOnly = True
        Me.colMarcado.Visible = False
        '
        'colObs
        '
        Me.colObs.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colObs.DataPropertyName = "observacion"
        Me.colObs.HeaderText = "Observación"
        Me.colObs.Name = "colObs"
        Me.colObs.ReadOnly = True
        Me.colObs.Visible = False
        '
        'colId
        '
        Me.colId.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colId.DataPropertyName = "id"
        Me.colId.HeaderText = "Id"
        Me.colId.Name = "colId"
        Me.colId.ReadOnly = True
        Me.colId.Visible = False
        '
        'colExcluirControl
        '
        Me.colExcluirControl.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colExcluirControl.DataPropertyName = "vExcluirControl"
        Me.colExcluirControl.HeaderText = "Excluir del Control de Rem. Pend."
        Me.colExcluirControl.Name = "colExcluirControl"
        Me.colExcluirControl.ReadOnly = True
        Me.colExcluirControl.Width = 123
        '
        'cmsFactura
        '
        Me.cmsFactura.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.cmsFactura.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnGenerarRemitoIngr, Me.btnGenerarRemitoEgr, Me.btnGenerarRemitoVNL, Me.btnMarcar, Me.ToolStripSeparator4, Me.btnImprimirComprobante, Me.btnAnularFactura, Me.btnEliminarFactura, Me.ToolStripSeparator3, Me.btnSuperUsuario, Me.btnConciliarFactura, Me.btnModificarFactura, Me.btnNotaCreditoFcCompra, Me.btnSeguirCargandoFactura, Me.btnFacturaAsociada, Me.btnActCostosProd, Me.btnExcluirControlRemitos})
        Me.cmsFactura.Name = "cmsFactura"
        Me.cmsFactura.Size = New System.Drawing.Size(268, 376)
        '
        'btnGenerarRemitoIngr
        '
        Me.btnGenerarRemitoIngr.Image = CType(resources.GetObject("btnGenerarRemitoIngr.Image"), System.Drawing.Image)
        Me.btnGenerarRemitoIngr.Name = "btnGenerarRemitoIngr"
        Me.btnGenerarRemitoIngr.Size = New System.Drawing.Size(267, 24)
        Me.btnGenerarRemitoIngr.Text = "Generar Remito Ingr."
        '
        'btnGenerarRemitoEgr
        '
        Me.btnGenerarRemitoEgr.Image = CType(resources.GetObject("btnGenerarRemitoEgr.Image"), System.Drawing.Image)
        Me.btnGenerarRemitoEgr.Name = "btnGenerarRemitoEgr"
        Me.btnGenerarRemitoEgr.Size = New System.Drawing.Size(267, 24)
        Me.btnGenerarRemitoEgr.Text = "Generar Remito Egr."
        '
        'btnGenerarRemitoVNL
        '
        Me.btnGenerarRemitoVNL.Image = CType(resources.GetObject("btnGenerarRemitoVNL.Image"), System.Drawing.Image)
        Me.btnGenerarRemitoVNL.Name = "btnGenerarRemitoVNL"
        Me.btnGenerarRemitoVNL.Size = New System.Drawing.Size(267, 24)
        Me.btnGenerarRemitoVNL.Text = "Generar Remito VNL"
        '
        'btnMarcar
        '
        Me.btnMarcar.Name = "btnMarcar"
        Me.btnMarcar.Size = New System.Drawing.Size(267, 24)
        Me.btnMarcar.Text = "Marcar"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(264, 6)
        '
        'btnImprimirComprobante
        '
        Me.btnImprimirComprobante.Name = "btnImprimirComprobante"
        Me.btnImprimirComprobante.Size = New System.Drawing.Size(267, 24)
        Me.btnImprimirComprobante.Text = "Imprimir Comprobante"
        '
        'btnAnularFactura
        '
        Me.btnAnularFactura.Image = CType(resources.GetObject("btnAnularFactura.Image"), System.Drawing.Image)
        Me.btnAnularFactura.Name = "btnAnularFactura"
        Me.btnAnularFactura.Size = New System.Drawing.Size(267, 24)
        Me.btnAnularFactura.Text = "Anular Factura"
        Me.btnAnularFactura.Visible = False
        '
        'btnEliminarFactura
        '
        Me.btnEliminarFactura.Image = CType(resources.GetObject("btnEliminarFactura.Image"), System.Drawing.Image)
        Me.btnEliminarFactura.Name = "btnEliminarFactura"
        Me.btnEliminarFactura.Size = New System.Drawing.Size(267, 24)
        Me.btnEliminarFactura.Text = "Eliminar Factura"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(264, 6)
        '
        'btnSuperUsuario
        '
        Me.btnSuperUsuario.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnReasiento})
        Me.btnSuperUsuario.Name = "btnSuperUsuario"
        Me.btnSuperUsuario.Size = New System.Drawing.Size(267, 24)
        Me.btnSuperUsuario.Text = "Funciones Restringidas"
        '
        'btnReasiento
        '
        Me.btnReasiento.Name = "btnReasiento"
        Me.btnReasiento.Size = New System.Drawing.Size(125, 22)
        Me.btnReasiento.Text = "Reasiento"
        '
        'btnConciliarFactura
        '
        Me.btnConciliarFactura.Name = "btnConciliarFactura"
        Me.btnConciliarFactura.Size = New System.Drawing.Size(267, 24)
        Me.btnConciliarFactura.Text = "Conciliar"
        '
        'btnModificarFactura
        '
        Me.btnModificarFactura.Name = "btnModificarFactura"
        Me.btnModificarFactura.Size = New System.Drawing.Size(267, 24)
        Me.btnModificarFactura.Text = "Modificar Factura"
        '
        'btnNotaCreditoFcCompra
        '
        Me.btnNotaCreditoFcCompra.Name = "btnNotaCreditoFcCompra"
        Me.btnNotaCreditoFcCompra.Size = New System.Drawing.Size(267, 24)
        Me.btnNotaCreditoFcCompra.Text = "Nota de Credito"
        '
        'btnSeguirCargandoFactura
        '
        Me.btnSeguirCargandoFactura.Image = CType(resources.GetObject("btnSeguirCargandoFactura.Image"), System.Drawing.Image)
        Me.btnSeguirCargandoFactura.Name = "btnSeguirCargandoFactura"
        Me.btnSeguirCargandoFactura.Size = New System.Drawing.Size(267, 24)
        Me.btnSeguirCargandoFactura.Text = "Seguir Cargando Factura"
        '
        'btnFacturaAsociada
        '
        Me.btnFacturaAsociada.Name = "btnFacturaAsociada"
        Me.btnFacturaAsociada.Size = New System.Drawing.Size(267, 24)
        Me.btnFacturaAsociada.Text = "Cargar Factura Asociada"
        '
        'btnActCostosProd
        '
        Me.btnActCostosProd.Image = CType(resources.GetObject("btnActCostosProd.Image"), System.Drawing.Image)
        Me.btnActCostosProd.Name = "btnActCostosProd"
        Me.btnActCostosProd.Size = New System.Drawing.Size(267, 24)
        Me.btnActCostosProd.Text = "Actualizar Costos Productos"
        '
        'btnExcluirControlRemitos
        '
        Me.btnExcluirControlRemitos.Image = CType(resources.GetObject("btnExcluirControlRemitos.Image"), System.Drawing.Image)
        Me.btnExcluirControlRemitos.Name = "btnExcluirControlRemitos"
        Me.btnExcluirControlRemitos.Size = New System.Drawing.Size(267, 24)
        Me.btnExcluirControlRemitos.Text = "Excluir del Control de Remitos Pend."
        '
        'spcDcha
        '
        Me.spcDcha.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcDcha.Location = New System.Drawing.Point(0, 0)
        Me.spcDcha.Name = "spcDcha"
        Me.spcDcha.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcDcha.Panel1
        '
        Me.spcDcha.Panel1.Controls.Add(Me.gbxLineaFactura)
        '
        'spcDcha.Panel2
        '
        Me.spcDcha.Panel2.Controls.Add(Me.gbxImpuestos)
        Me.spcDcha.Size = New System.Drawing.Size(537, 375)
        Me.spcDcha.SplitterDistance = 216
        Me.spcDcha.SplitterWidth = 8
        Me.spcDcha.TabIndex = 1
        '
        'gbxLineaFactura
        '
        Me.gbxLineaFactura.Controls.Add(Me.dgvFacturaLinea)
        Me.gbxLineaFactura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxLineaFactura.Location = New System.Drawing.Point(0, 0)
        Me.gbxLineaFactura.Name = "gbxLineaFactura"
        Me.gbxLineaFactura.Size = New System.Drawing.Size(537, 216)
        Me.gbxLineaFactura.TabIndex = 0
        Me.gbxLineaFactura.TabStop = False
        Me.gbxLineaFactura.Text = "Detalle"
        '
        'dgvFacturaLinea
        '
        Me.dgvFacturaLinea.AllowUserToAddRows = False
        Me.dgvFacturaLinea.AllowUserToDeleteRows = False
        Me.dgvFacturaLinea.AllowUserToOrderColumns = True
        Me.dgvFacturaLinea.AllowUserToResizeRows = False
        Me.dgvFacturaLinea.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFacturaLinea.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturaLinea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCantidadLineas, Me.colCod, Me.colDescripcion, Me.colPrecio, Me.colPrecioNeto, Me.colPrecioCotiz, Me.colPeriodo, Me.colBonif, Me.colBonifPorc, Me.colIva, Me.colSubtotal, Me.colSubTotalNeto, Me.colNroRemito, Me.colCantidadPendienteRL, Me.colNrosRemitos, Me.colProductoId})
        Me.dgvFacturaLinea.ContextMenuStrip = Me.cmsFacturaLinea
        Me.dgvFacturaLinea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFacturaLinea.Location = New System.Drawing.Point(3, 16)
        Me.dgvFacturaLinea.Name = "dgvFacturaLinea"
        Me.dgvFacturaLinea.ReadOnly = True
        Me.dgvFacturaLinea.RowHeadersVisible = False
        Me.dgvFacturaLinea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFacturaLinea.Size = New System.Drawing.Size(531, 197)
        Me.dgvFacturaLinea.TabIndex = 0
        '
        'cmsFacturaLinea
        '
        Me.cmsFacturaLinea.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.cmsFacturaLinea.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificarConcepto, Me.btnModificarCentroCosto, Me.ModificarPeriodoToolStripMenuItem, Me.btnEtiquetaCompra})
        Me.cmsFacturaLinea.Name = "cmsFacturaLinea"
        Me.cmsFacturaLinea.Size = New System.Drawing.Size(215, 92)
        '
        'btnModificarConcepto
        '
        Me.btnModificarConcepto.Name = "btnModificarConcepto"
        Me.btnModificarConcepto.Size = New System.Drawing.Size(214, 22)
        Me.btnModificarConcepto.Text = "Modificar Concepto"
        '
        'btnModificarCentroCosto
        '
        Me.btnModificarCentroCosto.Name = "btnModificarCentroCosto"
        Me.btnModificarCentroCosto.Size = New System.Drawing.Size(214, 22)
        Me.btnModificarCentroCosto.Text = "Modificar Centro de Costo"
        '
        'ModificarPeriodoToolStripMenuItem
        '
        Me.ModificarPeriodoToolStripMenuItem.Name = "ModificarPeriodoToolStripMenuItem"
        Me.ModificarPeriodoToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.ModificarPeriodoToolStripMenuItem.Text = "Modificar Periodo"
        '
        'btnEtiquetaCompra
        '
        Me.btnEtiquetaCompra.Name = "btnEtiquetaCompra"
        Me.btnEtiquetaCompra.Size = New System.Drawing.Size(214, 22)
        Me.btnEtiquetaCompra.Text = "Imprimir Etiqueta"
        Me.btnEtiquetaCompra.Visible = False
        '
        'gbxImpuestos
        '
        Me.gbxImpuestos.Controls.Add(Me.dgvFacturaImpuesto)
        Me.gbxImpuestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxImpuestos.Location = New System.Drawing.Point(0, 0)
        Me.gbxImpuestos.Name = "gbxImpuestos"
        Me.gbxImpuestos.Size = New System.Drawing.Size(537, 151)
        Me.gbxImpuestos.TabIndex = 0
        Me.gbxImpuestos.TabStop = False
        Me.gbxImpuestos.Text = "Otros Impuestos"
        '
        'dgvFacturaImpuesto
        '
        Me.dgvFacturaImpuesto.AllowUserToAddRows = False
        Me.dgvFacturaImpuesto.AllowUserToDeleteRows = False
        Me.dgvFacturaImpuesto.AllowUserToOrderColumns = True
        Me.dgvFacturaImpuesto.AllowUserToResizeRows = False
        Me.dgvFacturaImpuesto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFacturaImpuesto.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturaImpuesto.ColumnHeadersVisible = False
        Me.dgvFacturaImpuesto.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colImpuestoImporte})
        Me.dgvFacturaImpuesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFacturaImpuesto.Location = New System.Drawing.Point(3, 16)
        Me.dgvFacturaImpuesto.Name = "dgvFacturaImpuesto"
        Me.dgvFacturaImpuesto.ReadOnly = True
        Me.dgvFacturaImpuesto.RowHeadersVisible = False
        Me.dgvFacturaImpuesto.Size = New System.Drawing.Size(531, 132)
        Me.dgvFacturaImpuesto.TabIndex = 1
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
        'tbcFacturas
        '
        Me.tbcFacturas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcFacturas.Controls.Add(Me.tbpFacturasCompra)
        Me.tbcFacturas.Location = New System.Drawing.Point(2, 3)
        Me.tbcFacturas.MinimumSize = New System.Drawing.Size(778, 456)
        Me.tbcFacturas.Name = "tbcFacturas"
        Me.tbcFacturas.SelectedIndex = 0
        Me.tbcFacturas.Size = New System.Drawing.Size(901, 456)
        Me.tbcFacturas.TabIndex = 0
        '
        'ToolTip1
        '
        Me.ToolTip1.ToolTipTitle = "Buscar en Comprobantes"
        '
        'GridFinder1
        '
        Me.GridFinder1.Location = New System.Drawing.Point(0, 0)
        Me.GridFinder1.Name = "GridFinder1"
        Me.GridFinder1.Size = New System.Drawing.Size(255, 61)
        Me.GridFinder1.TabIndex = 0
        '
        'colCantidadLineas
        '
        Me.colCantidadLineas.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCantidadLineas.DataPropertyName = "cantidad"
        DataGridViewCellStyle7.Format = "N0"
        DataGridViewCellStyle7.NullValue = "0"
        Me.colCantidadLineas.DefaultCellStyle = DataGridViewCellStyle7
        Me.colCantidadLineas.HeaderText = "#"
        Me.colCantidadLineas.Name = "colCantidadLineas"
        Me.colCantidadLineas.ReadOnly = True
        Me.colCantidadLineas.ToolTipText = "Cantidad"
        Me.colCantidadLineas.Width = 39
        '
        'colCod
        '
        Me.colCod.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCod.DataPropertyName = "cod_bar"
        Me.colCod.HeaderText = "Cód."
        Me.colCod.Name = "colCod"
        Me.colCod.ReadOnly = True
        Me.colCod.Width = 54
        '
        'colDescripcion
        '
        Me.colDescripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colDescripcion.DataPropertyName = "vDescripcionCompleta"
        Me.colDescripcion.HeaderText = "Descripción"
        Me.colDescripcion.Name = "colDescripcion"
        Me.colDescripcion.ReadOnly = True
        Me.colDescripcion.Width = 88
        '
        'colPrecio
        '
        Me.colPrecio.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPrecio.DataPropertyName = "v_PrecioSinIva"
        DataGridViewCellStyle8.Format = "C2"
        DataGridViewCellStyle8.NullValue = "0"
        Me.colPrecio.DefaultCellStyle = DataGridViewCellStyle8
        Me.colPrecio.HeaderText = "Precio B."
        Me.colPrecio.Name = "colPrecio"
        Me.colPrecio.ReadOnly = True
        Me.colPrecio.ToolTipText = "Precio sin I.V.A. (Precio Neto = Precio bruto + impuestos)"
        Me.colPrecio.Width = 75
        '
        'colPrecioNeto
        '
        Me.colPrecioNeto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPrecioNeto.DataPropertyName = "precio"
        DataGridViewCellStyle9.Format = "C2"
        DataGridViewCellStyle9.NullValue = "0"
        Me.colPrecioNeto.DefaultCellStyle = DataGridViewCellStyle9
        Me.colPrecioNeto.HeaderText = "Precio N."
        Me.colPrecioNeto.Name = "colPrecioNeto"
        Me.colPrecioNeto.ReadOnly = True
        Me.colPrecioNeto.ToolTipText = "Precio con I.V.A. (Precio Neto = Precio bruto + impuestos)"
        Me.colPrecioNeto.Width = 76
        '
        'colPrecioCotiz
        '
        Me.colPrecioCotiz.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPrecioCotiz.DataPropertyName = "vStrPrecioCotizadoSinIva"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colPrecioCotiz.DefaultCellStyle = DataGridViewCellStyle10
        Me.colPrecioCotiz.HeaderText = "Precio Cotiz"
        Me.colPrecioCotiz.Name = "colPrecioCotiz"
        Me.colPrecioCotiz.ReadOnly = True
        Me.colPrecioCotiz.Width = 88
        '
        'colPeriodo
        '
        Me.colPeriodo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPeriodo.DataPropertyName = "v_Vencimiento"
        Me.colPeriodo.HeaderText = "Periodo"
        Me.colPeriodo.Name = "colPeriodo"
        Me.colPeriodo.ReadOnly = True
        Me.colPeriodo.Width = 68
        '
        'colBonif
        '
        Me.colBonif.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonif.DataPropertyName = "v_BonificacionSinIva"
        DataGridViewCellStyle11.Format = "C2"
        DataGridViewCellStyle11.NullValue = "0"
        Me.colBonif.DefaultCellStyle = DataGridViewCellStyle11
        Me.colBonif.HeaderText = "Bonif."
        Me.colBonif.Name = "colBonif"
        Me.colBonif.ReadOnly = True
        Me.colBonif.ToolTipText = "Bonificación sin I.V.A."
        Me.colBonif.Width = 59
        '
        'colBonifPorc
        '
        Me.colBonifPorc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonifPorc.DataPropertyName = "vBonificacionPorcentaje"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N2"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.colBonifPorc.DefaultCellStyle = DataGridViewCellStyle12
        Me.colBonifPorc.HeaderText = "Bonif. %"
        Me.colBonifPorc.Name = "colBonifPorc"
        Me.colBonifPorc.ReadOnly = True
        Me.colBonifPorc.ToolTipText = "Porcentaje de Bonificación"
        Me.colBonifPorc.Width = 70
        '
        'colIva
        '
        Me.colIva.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colIva.DataPropertyName = "vImporteIva"
        DataGridViewCellStyle13.Format = "N2"
        DataGridViewCellStyle13.NullValue = "0"
        Me.colIva.DefaultCellStyle = DataGridViewCellStyle13
        Me.colIva.HeaderText = "I.V.A."
        Me.colIva.Name = "colIva"
        Me.colIva.ReadOnly = True
        Me.colIva.Width = 58
        '
        'colSubtotal
        '
        Me.colSubtotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colSubtotal.DataPropertyName = "v_SubtotalBruto"
        DataGridViewCellStyle14.Format = "C2"
        DataGridViewCellStyle14.NullValue = "0"
        Me.colSubtotal.DefaultCellStyle = DataGridViewCellStyle14
        Me.colSubtotal.HeaderText = "Sub Tot. B."
        Me.colSubtotal.Name = "colSubtotal"
        Me.colSubtotal.ReadOnly = True
        Me.colSubtotal.Width = 86
        '
        'colSubTotalNeto
        '
        Me.colSubTotalNeto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colSubTotalNeto.DataPropertyName = "v_Subtotal"
        DataGridViewCellStyle15.Format = "C2"
        DataGridViewCellStyle15.NullValue = "0"
        Me.colSubTotalNeto.DefaultCellStyle = DataGridViewCellStyle15
        Me.colSubTotalNeto.HeaderText = "Sub Tot. N."
        Me.colSubTotalNeto.Name = "colSubTotalNeto"
        Me.colSubTotalNeto.ReadOnly = True
        Me.colSubTotalNeto.Width = 87
        '
        'colNroRemito
        '
        Me.colNroRemito.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colNroRemito.DataPropertyName = "nro_remito"
        Me.colNroRemito.HeaderText = "Rem. a Recibir"
        Me.colNroRemito.Name = "colNroRemito"
        Me.colNroRemito.ReadOnly = True
        Me.colNroRemito.ToolTipText = "Indica con que remito se debería recibir."
        Me.colNroRemito.Visible = False
        Me.colNroRemito.Width = 102
        '
        'colCantidadPendienteRL
        '
        Me.colCantidadPendienteRL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCantidadPendienteRL.DataPropertyName = "vCantPendiente"
        Me.colCantidadPendienteRL.HeaderText = "# Pend. Remitir"
        Me.colCantidadPendienteRL.Name = "colCantidadPendienteRL"
        Me.colCantidadPendienteRL.ReadOnly = True
        Me.colCantidadPendienteRL.ToolTipText = "Cantidad pendiente a Remitir"
        Me.colCantidadPendienteRL.Width = 96
        '
        'colNrosRemitos
        '
        Me.colNrosRemitos.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colNrosRemitos.DataPropertyName = "v_RemitosNros"
        Me.colNrosRemitos.HeaderText = "Nro. Remitos"
        Me.colNrosRemitos.Name = "colNrosRemitos"
        Me.colNrosRemitos.ReadOnly = True
        Me.colNrosRemitos.ToolTipText = "Nros. de Remitos asociados a la línea"
        Me.colNrosRemitos.Width = 86
        '
        'colProductoId
        '
        Me.colProductoId.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colProductoId.DataPropertyName = "id"
        Me.colProductoId.HeaderText = "producto_id"
        Me.colProductoId.Name = "colProductoId"
        Me.colProductoId.ReadOnly = True
        Me.colProductoId.Visible = False
        Me.colProductoId.Width = 88
        '
        'FrmFacturasCompra
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(904, 462)
        Me.Controls.Add(Me.tbcFacturas)
        Me.KeyPreview = True
        Me.Name = "FrmFacturasCompra"
        Me.Text = "Gestión Facturas de compras"
        Me.tbpFacturasCompra.ResumeLayout(False)
        Me.pnlBuscar.ResumeLayout(False)
        Me.pnlBuscar.PerformLayout()
        Me.ToolStripUno.ResumeLayout(False)
        Me.ToolStripUno.PerformLayout()
        Me.gbxRangoDesdeHasta.ResumeLayout(False)
        Me.gbxRangoDesdeHasta.PerformLayout()
        Me.splPrincipal.Panel1.ResumeLayout(False)
        Me.splPrincipal.Panel2.ResumeLayout(False)
        CType(Me.splPrincipal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splPrincipal.ResumeLayout(False)
        Me.gbxComprobantes.ResumeLayout(False)
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsFactura.ResumeLayout(False)
        Me.spcDcha.Panel1.ResumeLayout(False)
        Me.spcDcha.Panel2.ResumeLayout(False)
        CType(Me.spcDcha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcDcha.ResumeLayout(False)
        Me.gbxLineaFactura.ResumeLayout(False)
        CType(Me.dgvFacturaLinea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsFacturaLinea.ResumeLayout(False)
        Me.gbxImpuestos.ResumeLayout(False)
        CType(Me.dgvFacturaImpuesto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcFacturas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
