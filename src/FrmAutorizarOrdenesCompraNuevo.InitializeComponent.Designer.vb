' InitializeComponent of FrmAutorizarOrdenesCompraNuevo: builds and lays out the controls that
' the form's pieces declare.
Partial Class FrmAutorizarOrdenesCompraNuevo

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.colCantPendienteRemito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVencimiento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSucursal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecioUnitarioLinea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroRemitos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroFacturas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTotalLinea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridFinder1 = New modFunciones.GridFinder()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnExportarExcel = New System.Windows.Forms.Button()
        Me.btnModificarFechaRecepcion = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSeparadorFacturas = New System.Windows.Forms.ToolStripSeparator()
        Me.tabGLineaImpuesto = New System.Windows.Forms.TabControl()
        Me.tabGLinea = New System.Windows.Forms.TabPage()
        Me.tabImpuesto = New System.Windows.Forms.TabPage()
        Me.dgvImpuestos = New System.Windows.Forms.DataGridView()
        Me.colImpuestoImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cbxSucursal = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlLeyendaVencida = New System.Windows.Forms.Panel()
        Me.lblLeyendaVencidas = New System.Windows.Forms.Label()
        Me.btnHabilitarVencida = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tbcPestanias = New System.Windows.Forms.TabControl()
        Me.tbpGestionDeCompras = New System.Windows.Forms.TabPage()
        Me.cbxCompAsociado = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ToolStripUno = New System.Windows.Forms.ToolStrip()
        Me.tsddBtnAgregar = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btnNuevaFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlFechaDesde = New System.Windows.Forms.Panel()
        Me.pnlFechaHasta = New System.Windows.Forms.Panel()
        Me.pnlSucursal = New System.Windows.Forms.Panel()
        Me.pnlCompAsociado = New System.Windows.Forms.Panel()
        Me.pnlBuscar = New System.Windows.Forms.Panel()
        Me.btnCargarRemito = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabRemitoLinea = New System.Windows.Forms.TabPage()
        Me.dgvRemitoLinea = New System.Windows.Forms.DataGridView()
        Me.colFechaRemito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroRemito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodigo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lklRecibidas = New System.Windows.Forms.LinkLabel()
        Me.colOrdVencida = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sucursalDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fechaDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProveedor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroComprobante = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombSucursal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.usuarioDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EstadoDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEstadoEntrega = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantPendienteRemitoOC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRenglonesPendientes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colObservaciones = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFechaFact = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroFactura = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImporteGasto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ivaDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFacLinGasto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFacLinEntidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SubtotalDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vencimientoDataGridView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cantidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGasto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEntidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantRecibida = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantPendienteFact = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.btnAutorizar = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxFiltros = New System.Windows.Forms.GroupBox()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lklNuevas = New System.Windows.Forms.LinkLabel()
        Me.lklAutorizadas = New System.Windows.Forms.LinkLabel()
        Me.spcTodo = New System.Windows.Forms.SplitContainer()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnImprimirOC = New System.Windows.Forms.ToolStripMenuItem()
        Me.spcDerecha = New System.Windows.Forms.SplitContainer()
        Me.dgvOrdenCompraLinea = New System.Windows.Forms.DataGridView()
        Me.pnlOrden = New System.Windows.Forms.Panel()
        Me.lblUsuAuth = New System.Windows.Forms.Label()
        Me.lblTitUsuarioAuth = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblEntregada = New System.Windows.Forms.Label()
        Me.lblFecha = New System.Windows.Forms.Label()
        Me.lblProveedor = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblOrdenCompra = New System.Windows.Forms.Label()
        Me.lblGasto = New System.Windows.Forms.Label()
        Me.pnlGasto = New System.Windows.Forms.Panel()
        Me.lblGDescripcion = New System.Windows.Forms.Label()
        Me.lblGTitDescripcion = New System.Windows.Forms.Label()
        Me.lblGTotal = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblGVencimiento = New System.Windows.Forms.Label()
        Me.lblGFecha = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.dgvGastoCompraLinea = New System.Windows.Forms.DataGridView()
        Me.lblGDiferencia = New System.Windows.Forms.Label()
        Me.lblSucursal = New System.Windows.Forms.Label()
        Me.lklVerComprobante = New System.Windows.Forms.LinkLabel()
        Me.btnCargarFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCargarFacturaPrueba = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCargarGastoCaja = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCargarGastoCajaPru = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEliminarOrdenCompra = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnUsuarioCompra = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnUsuarioRecibe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblPagado = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblUsuSolicito = New System.Windows.Forms.Label()
        Me.lblUsuRecibio = New System.Windows.Forms.Label()
        Me.lblUsuCompro = New System.Windows.Forms.Label()
        Me.cmsLineasAuth = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnModificarOC = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgvOrdenesCompra = New System.Windows.Forms.DataGridView()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.tabGLineaImpuesto.SuspendLayout()
        Me.tabGLinea.SuspendLayout()
        Me.tabImpuesto.SuspendLayout()
        Me.pnlLeyendaVencida.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tbcPestanias.SuspendLayout()
        Me.tbpGestionDeCompras.SuspendLayout()
        Me.ToolStripUno.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.pnlFechaDesde.SuspendLayout()
        Me.pnlFechaHasta.SuspendLayout()
        Me.pnlSucursal.SuspendLayout()
        Me.pnlCompAsociado.SuspendLayout()
        Me.pnlBuscar.SuspendLayout()
        Me.tabRemitoLinea.SuspendLayout()
        Me.gbxFiltros.SuspendLayout()
        Me.pnlOrden.SuspendLayout()
        Me.pnlGasto.SuspendLayout()
        Me.cmsLineasAuth.SuspendLayout()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcTodo.Panel1.SuspendLayout()
        Me.spcTodo.Panel2.SuspendLayout()
        Me.spcTodo.SuspendLayout()
        CType(Me.spcDerecha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcDerecha.Panel1.SuspendLayout()
        Me.spcDerecha.Panel2.SuspendLayout()
        Me.spcDerecha.SuspendLayout()
        CType(Me.dgvImpuestos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvRemitoLinea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvOrdenCompraLinea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvGastoCompraLinea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvOrdenesCompra, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'colCantPendienteRemito
        '
        Me.colCantPendienteRemito.Name = "colCantPendienteRemito"
        Me.colCantPendienteRemito.DataPropertyName = "v_CantidadPendienteRemitoLinea"
        Me.colCantPendienteRemito.HeaderText = "Pend. remitir"
        Me.colCantPendienteRemito.ReadOnly = True
        Me.colCantPendienteRemito.DefaultCellStyle.Format = "N2"
        Me.colCantPendienteRemito.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colCantPendienteRemito.Width = 60
        '
        'colVencimiento
        '
        Me.colVencimiento.Name = "colVencimiento"
        Me.colVencimiento.DataPropertyName = "vencimiento"
        Me.colVencimiento.HeaderText = "Vencimiento"
        Me.colVencimiento.ReadOnly = True
        Me.colVencimiento.DefaultCellStyle.Format = "d"
        Me.colVencimiento.Width = 80
        Me.colVencimiento.Visible = False
        '
        'colSucursal
        '
        Me.colSucursal.Name = "colSucursal"
        Me.colSucursal.DataPropertyName = "vSucursal"
        Me.colSucursal.HeaderText = "Sucursal"
        Me.colSucursal.ReadOnly = True
        Me.colSucursal.Width = 90
        Me.colSucursal.Visible = False
        '
        'colPrecioUnitarioLinea
        '
        Me.colPrecioUnitarioLinea.Name = "colPrecioUnitarioLinea"
        Me.colPrecioUnitarioLinea.DataPropertyName = "precio"
        Me.colPrecioUnitarioLinea.HeaderText = "Precio"
        Me.colPrecioUnitarioLinea.ReadOnly = True
        Me.colPrecioUnitarioLinea.DefaultCellStyle.Format = "N2"
        Me.colPrecioUnitarioLinea.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colPrecioUnitarioLinea.Width = 70
        '
        'colNroRemitos
        '
        Me.colNroRemitos.Name = "colNroRemitos"
        Me.colNroRemitos.DataPropertyName = "vNroRemitos"
        Me.colNroRemitos.HeaderText = "Remitos"
        Me.colNroRemitos.ReadOnly = True
        Me.colNroRemitos.Width = 90
        '
        'colNroFacturas
        '
        Me.colNroFacturas.Name = "colNroFacturas"
        Me.colNroFacturas.DataPropertyName = "vNroFacturas"
        Me.colNroFacturas.HeaderText = "Facturas"
        Me.colNroFacturas.ReadOnly = True
        Me.colNroFacturas.Width = 90
        '
        'colTotalLinea
        '
        Me.colTotalLinea.Name = "colTotalLinea"
        Me.colTotalLinea.DataPropertyName = "v_totallinea"
        Me.colTotalLinea.HeaderText = "Total"
        Me.colTotalLinea.ReadOnly = True
        Me.colTotalLinea.DefaultCellStyle.Format = "N2"
        Me.colTotalLinea.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colTotalLinea.Width = 80
        '
        'GridFinder1
        '
        Me.GridFinder1.Name = "GridFinder1"
        Me.GridFinder1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridFinder1.Size = New System.Drawing.Size(640, 30)
        Me.GridFinder1.Visible = False
        '
        'ToolTip1
        '
        '
        'btnExportarExcel
        '
        Me.btnExportarExcel.Name = "btnExportarExcel"
        Me.btnExportarExcel.Location = New System.Drawing.Point(978, 6)
        Me.btnExportarExcel.Size = New System.Drawing.Size(90, 25)
        Me.btnExportarExcel.Text = "Exportar"
        Me.btnExportarExcel.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnExportarExcel.UseVisualStyleBackColor = True
        Me.btnExportarExcel.TabIndex = 0
        '
        'btnModificarFechaRecepcion
        '
        Me.btnModificarFechaRecepcion.Name = "btnModificarFechaRecepcion"
        Me.btnModificarFechaRecepcion.Size = New System.Drawing.Size(259, 22)
        Me.btnModificarFechaRecepcion.Text = "Modificar fecha de recepción"
        '
        'btnSeparadorFacturas
        '
        Me.btnSeparadorFacturas.Name = "btnSeparadorFacturas"
        Me.btnSeparadorFacturas.Size = New System.Drawing.Size(256, 6)
        '
        'tabGLineaImpuesto
        '
        Me.tabGLineaImpuesto.Name = "tabGLineaImpuesto"
        Me.tabGLineaImpuesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabGLineaImpuesto.SelectedIndex = 0
        Me.tabGLineaImpuesto.Controls.Add(Me.tabGLinea)
        Me.tabGLineaImpuesto.Controls.Add(Me.tabImpuesto)
        Me.tabGLineaImpuesto.Controls.Add(Me.tabRemitoLinea)
        '
        'tabGLinea
        '
        Me.tabGLinea.Name = "tabGLinea"
        Me.tabGLinea.Text = "Detalles Gasto"
        Me.tabGLinea.UseVisualStyleBackColor = True
        Me.tabGLinea.Controls.Add(Me.dgvGastoCompraLinea)
        '
        'tabImpuesto
        '
        Me.tabImpuesto.Name = "tabImpuesto"
        Me.tabImpuesto.Text = "Impuestos"
        Me.tabImpuesto.UseVisualStyleBackColor = True
        Me.tabImpuesto.Controls.Add(Me.dgvImpuestos)
        '
        'dgvImpuestos
        '
        Me.dgvImpuestos.Name = "dgvImpuestos"
        Me.dgvImpuestos.AllowUserToAddRows = False
        Me.dgvImpuestos.AllowUserToDeleteRows = False
        Me.dgvImpuestos.AllowUserToResizeRows = False
        Me.dgvImpuestos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvImpuestos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colImpuestoImporte})
        Me.dgvImpuestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvImpuestos.ReadOnly = True
        Me.dgvImpuestos.RowHeadersVisible = False
        Me.dgvImpuestos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'colImpuestoImporte
        '
        Me.colImpuestoImporte.Name = "colImpuestoImporte"
        Me.colImpuestoImporte.DataPropertyName = "v_ImpuestoImporte"
        Me.colImpuestoImporte.HeaderText = "Impuesto"
        Me.colImpuestoImporte.ReadOnly = True
        Me.colImpuestoImporte.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'cbxSucursal
        '
        Me.cbxSucursal.Name = "cbxSucursal"
        Me.cbxSucursal.Location = New System.Drawing.Point(3, 18)
        Me.cbxSucursal.Size = New System.Drawing.Size(150, 21)
        Me.cbxSucursal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label9
        '
        Me.Label9.Name = "Label9"
        Me.Label9.Location = New System.Drawing.Point(3, 2)
        Me.Label9.Text = "Sucursal"
        Me.Label9.AutoSize = True
        '
        'pnlLeyendaVencida
        '
        Me.pnlLeyendaVencida.Name = "pnlLeyendaVencida"
        Me.pnlLeyendaVencida.Location = New System.Drawing.Point(6, 10)
        Me.pnlLeyendaVencida.Size = New System.Drawing.Size(16, 16)
        Me.pnlLeyendaVencida.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'lblLeyendaVencidas
        '
        Me.lblLeyendaVencidas.Name = "lblLeyendaVencidas"
        Me.lblLeyendaVencidas.Location = New System.Drawing.Point(26, 11)
        Me.lblLeyendaVencidas.Text = "Órdenes vencidas"
        Me.lblLeyendaVencidas.AutoSize = True
        Me.lblLeyendaVencidas.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'btnHabilitarVencida
        '
        Me.btnHabilitarVencida.Name = "btnHabilitarVencida"
        Me.btnHabilitarVencida.Size = New System.Drawing.Size(259, 22)
        Me.btnHabilitarVencida.Text = "Habilitar orden vencida"
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Size = New System.Drawing.Size(1170, 36)
        Me.Panel1.TabIndex = 2
        Me.Panel1.Controls.Add(Me.pnlLeyendaVencida)
        Me.Panel1.Controls.Add(Me.lblLeyendaVencidas)
        Me.Panel1.Controls.Add(Me.btnExportarExcel)
        Me.Panel1.Controls.Add(Me.btnCerrar)
        '
        'tbcPestanias
        '
        Me.tbcPestanias.Name = "tbcPestanias"
        Me.tbcPestanias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcPestanias.Location = New System.Drawing.Point(0, 0)
        Me.tbcPestanias.Size = New System.Drawing.Size(1184, 661)
        Me.tbcPestanias.SelectedIndex = 0
        Me.tbcPestanias.TabIndex = 0
        Me.tbcPestanias.Controls.Add(Me.tbpGestionDeCompras)
        '
        'tbpGestionDeCompras
        '
        Me.tbpGestionDeCompras.Name = "tbpGestionDeCompras"
        Me.tbpGestionDeCompras.Location = New System.Drawing.Point(4, 22)
        Me.tbpGestionDeCompras.Size = New System.Drawing.Size(1176, 635)
        Me.tbpGestionDeCompras.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpGestionDeCompras.Text = "Gestión de Compras"
        Me.tbpGestionDeCompras.UseVisualStyleBackColor = True
        Me.tbpGestionDeCompras.Controls.Add(Me.spcTodo)
        Me.tbpGestionDeCompras.Controls.Add(Me.Panel1)
        Me.tbpGestionDeCompras.Controls.Add(Me.ToolStripUno)
        '
        'cbxCompAsociado
        '
        Me.cbxCompAsociado.Name = "cbxCompAsociado"
        Me.cbxCompAsociado.Location = New System.Drawing.Point(3, 18)
        Me.cbxCompAsociado.Size = New System.Drawing.Size(80, 21)
        Me.cbxCompAsociado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCompAsociado.Items.AddRange(New Object() {"AMBOS", "SI", "NO"})
        '
        'Label10
        '
        Me.Label10.Name = "Label10"
        Me.Label10.Location = New System.Drawing.Point(3, 2)
        Me.Label10.Text = "Comp. asociado"
        Me.Label10.AutoSize = True
        '
        'ToolStripUno
        '
        Me.ToolStripUno.Name = "ToolStripUno"
        Me.ToolStripUno.Location = New System.Drawing.Point(3, 3)
        Me.ToolStripUno.Size = New System.Drawing.Size(1170, 25)
        Me.ToolStripUno.TabIndex = 0
        Me.ToolStripUno.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsddBtnAgregar})
        '
        'tsddBtnAgregar
        '
        Me.tsddBtnAgregar.Name = "tsddBtnAgregar"
        Me.tsddBtnAgregar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNuevaFactura})
        Me.tsddBtnAgregar.Text = "Agregar"
        Me.tsddBtnAgregar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'btnNuevaFactura
        '
        Me.btnNuevaFactura.Name = "btnNuevaFactura"
        Me.btnNuevaFactura.Text = "Nueva Orden de Compra"
        Me.btnNuevaFactura.Size = New System.Drawing.Size(200, 22)
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(6, 16)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(628, 48)
        Me.FlowLayoutPanel1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlFechaDesde)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlFechaHasta)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlSucursal)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlCompAsociado)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlBuscar)
        '
        'pnlFechaDesde
        '
        Me.pnlFechaDesde.Name = "pnlFechaDesde"
        Me.pnlFechaDesde.Size = New System.Drawing.Size(106, 44)
        Me.pnlFechaDesde.Controls.Add(Me.Label2)
        Me.pnlFechaDesde.Controls.Add(Me.dtpDesde)
        '
        'pnlFechaHasta
        '
        Me.pnlFechaHasta.Name = "pnlFechaHasta"
        Me.pnlFechaHasta.Size = New System.Drawing.Size(106, 44)
        Me.pnlFechaHasta.Controls.Add(Me.Label3)
        Me.pnlFechaHasta.Controls.Add(Me.dtpHasta)
        '
        'pnlSucursal
        '
        Me.pnlSucursal.Name = "pnlSucursal"
        Me.pnlSucursal.Size = New System.Drawing.Size(156, 44)
        Me.pnlSucursal.Controls.Add(Me.Label9)
        Me.pnlSucursal.Controls.Add(Me.cbxSucursal)
        '
        'pnlCompAsociado
        '
        Me.pnlCompAsociado.Name = "pnlCompAsociado"
        Me.pnlCompAsociado.Size = New System.Drawing.Size(86, 44)
        Me.pnlCompAsociado.Controls.Add(Me.Label10)
        Me.pnlCompAsociado.Controls.Add(Me.cbxCompAsociado)
        '
        'pnlBuscar
        '
        Me.pnlBuscar.Name = "pnlBuscar"
        Me.pnlBuscar.Size = New System.Drawing.Size(86, 44)
        Me.pnlBuscar.Controls.Add(Me.btnBuscar)
        '
        'btnCargarRemito
        '
        Me.btnCargarRemito.Name = "btnCargarRemito"
        Me.btnCargarRemito.Size = New System.Drawing.Size(259, 22)
        Me.btnCargarRemito.Text = "Cargar remito"
        '
        'tabRemitoLinea
        '
        Me.tabRemitoLinea.Name = "tabRemitoLinea"
        Me.tabRemitoLinea.Text = "Detalle Remitos"
        Me.tabRemitoLinea.UseVisualStyleBackColor = True
        Me.tabRemitoLinea.Controls.Add(Me.dgvRemitoLinea)
        '
        'dgvRemitoLinea
        '
        Me.dgvRemitoLinea.Name = "dgvRemitoLinea"
        Me.dgvRemitoLinea.AllowUserToAddRows = False
        Me.dgvRemitoLinea.AllowUserToDeleteRows = False
        Me.dgvRemitoLinea.AllowUserToResizeRows = False
        Me.dgvRemitoLinea.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRemitoLinea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFechaRemito, Me.colNroRemito, Me.colCodigo, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn13})
        Me.dgvRemitoLinea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRemitoLinea.ReadOnly = True
        Me.dgvRemitoLinea.RowHeadersVisible = False
        Me.dgvRemitoLinea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'colFechaRemito
        '
        Me.colFechaRemito.Name = "colFechaRemito"
        Me.colFechaRemito.DataPropertyName = "fechahora"
        Me.colFechaRemito.HeaderText = "Fecha"
        Me.colFechaRemito.ReadOnly = True
        Me.colFechaRemito.DefaultCellStyle.Format = "d"
        Me.colFechaRemito.Width = 75
        '
        'colNroRemito
        '
        Me.colNroRemito.Name = "colNroRemito"
        Me.colNroRemito.DataPropertyName = "num_remito"
        Me.colNroRemito.HeaderText = "Remito"
        Me.colNroRemito.ReadOnly = True
        Me.colNroRemito.Width = 90
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "descripcion"
        Me.DataGridViewTextBoxColumn5.HeaderText = "Descripción"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colCodigo
        '
        Me.colCodigo.Name = "colCodigo"
        Me.colCodigo.DataPropertyName = "cod_bar"
        Me.colCodigo.HeaderText = "Código"
        Me.colCodigo.ReadOnly = True
        Me.colCodigo.Width = 90
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "cantidad"
        Me.DataGridViewTextBoxColumn8.HeaderText = "Cantidad"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle.Format = "N2"
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn8.Width = 60
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.DataPropertyName = "nombre"
        Me.DataGridViewTextBoxColumn13.HeaderText = "Depósito"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 90
        '
        'lklRecibidas
        '
        Me.lklRecibidas.Name = "lklRecibidas"
        Me.lklRecibidas.Location = New System.Drawing.Point(228, 68)
        Me.lklRecibidas.AutoSize = True
        Me.lklRecibidas.Text = "Recibidas"
        Me.lklRecibidas.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular)
        '
        'colOrdVencida
        '
        Me.colOrdVencida.Name = "colOrdVencida"
        Me.colOrdVencida.DataPropertyName = "id"
        Me.colOrdVencida.HeaderText = "Id"
        Me.colOrdVencida.ReadOnly = True
        Me.colOrdVencida.Width = 50
        '
        'sucursalDataGridView
        '
        Me.sucursalDataGridView.Name = "sucursalDataGridView"
        Me.sucursalDataGridView.DataPropertyName = "sucursal_id"
        Me.sucursalDataGridView.HeaderText = "Sucursal Id"
        Me.sucursalDataGridView.ReadOnly = True
        Me.sucursalDataGridView.Visible = False
        '
        'fechaDataGridView
        '
        Me.fechaDataGridView.Name = "fechaDataGridView"
        Me.fechaDataGridView.DataPropertyName = "fecha"
        Me.fechaDataGridView.HeaderText = "Fecha"
        Me.fechaDataGridView.ReadOnly = True
        Me.fechaDataGridView.DefaultCellStyle.Format = "g"
        Me.fechaDataGridView.Width = 110
        '
        'colTotal
        '
        Me.colTotal.Name = "colTotal"
        Me.colTotal.DataPropertyName = "v_total"
        Me.colTotal.HeaderText = "Total"
        Me.colTotal.ReadOnly = True
        Me.colTotal.DefaultCellStyle.Format = "N2"
        Me.colTotal.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colTotal.Width = 80
        '
        'colProveedor
        '
        Me.colProveedor.Name = "colProveedor"
        Me.colProveedor.DataPropertyName = "vProveedor"
        Me.colProveedor.HeaderText = "Proveedor"
        Me.colProveedor.ReadOnly = True
        Me.colProveedor.Width = 150
        '
        'colNroComprobante
        '
        Me.colNroComprobante.Name = "colNroComprobante"
        Me.colNroComprobante.DataPropertyName = "vPrefNro"
        Me.colNroComprobante.HeaderText = "Número"
        Me.colNroComprobante.ReadOnly = True
        Me.colNroComprobante.Width = 90
        '
        'colNombSucursal
        '
        Me.colNombSucursal.Name = "colNombSucursal"
        Me.colNombSucursal.DataPropertyName = "vSucursal"
        Me.colNombSucursal.HeaderText = "Sucursal"
        Me.colNombSucursal.ReadOnly = True
        Me.colNombSucursal.Width = 100
        '
        'usuarioDataGridView
        '
        Me.usuarioDataGridView.Name = "usuarioDataGridView"
        Me.usuarioDataGridView.DataPropertyName = "vSolicitaAyN"
        Me.usuarioDataGridView.HeaderText = "Solicitó"
        Me.usuarioDataGridView.ReadOnly = True
        Me.usuarioDataGridView.Width = 100
        '
        'EstadoDataGridView
        '
        Me.EstadoDataGridView.Name = "EstadoDataGridView"
        Me.EstadoDataGridView.DataPropertyName = "estado"
        Me.EstadoDataGridView.HeaderText = "Estado"
        Me.EstadoDataGridView.ReadOnly = True
        Me.EstadoDataGridView.Width = 80
        '
        'colEstadoEntrega
        '
        Me.colEstadoEntrega.Name = "colEstadoEntrega"
        Me.colEstadoEntrega.DataPropertyName = "vEstadoEntrega"
        Me.colEstadoEntrega.HeaderText = "Entrega"
        Me.colEstadoEntrega.ReadOnly = True
        Me.colEstadoEntrega.Width = 80
        '
        'colCantPendienteRemitoOC
        '
        Me.colCantPendienteRemitoOC.Name = "colCantPendienteRemitoOC"
        Me.colCantPendienteRemitoOC.DataPropertyName = "vCantidadPendienteARecibirRemito"
        Me.colCantPendienteRemitoOC.HeaderText = "Pend. remitir"
        Me.colCantPendienteRemitoOC.ReadOnly = True
        Me.colCantPendienteRemitoOC.Width = 70
        '
        'colRenglonesPendientes
        '
        Me.colRenglonesPendientes.Name = "colRenglonesPendientes"
        Me.colRenglonesPendientes.DataPropertyName = "vProductosPendientes"
        Me.colRenglonesPendientes.HeaderText = "Renglones pend."
        Me.colRenglonesPendientes.ReadOnly = True
        Me.colRenglonesPendientes.Width = 70
        '
        'colObservaciones
        '
        Me.colObservaciones.Name = "colObservaciones"
        Me.colObservaciones.DataPropertyName = "observaciones"
        Me.colObservaciones.HeaderText = "Observaciones"
        Me.colObservaciones.ReadOnly = True
        Me.colObservaciones.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colFechaFact
        '
        Me.colFechaFact.Name = "colFechaFact"
        Me.colFechaFact.DataPropertyName = "fecha"
        Me.colFechaFact.HeaderText = "Fecha"
        Me.colFechaFact.ReadOnly = True
        Me.colFechaFact.DefaultCellStyle.Format = "d"
        Me.colFechaFact.Width = 75
        '
        'colNroFactura
        '
        Me.colNroFactura.Name = "colNroFactura"
        Me.colNroFactura.DataPropertyName = "nro_factura"
        Me.colNroFactura.HeaderText = "Factura"
        Me.colNroFactura.ReadOnly = True
        Me.colNroFactura.Width = 90
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "cantidad"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Cantidad"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle.Format = "N2"
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn2.Width = 60
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "descripcion"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Descripción"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colImporteGasto
        '
        Me.colImporteGasto.Name = "colImporteGasto"
        Me.colImporteGasto.DataPropertyName = "vSimboloImporte"
        Me.colImporteGasto.HeaderText = "Importe"
        Me.colImporteGasto.ReadOnly = True
        Me.colImporteGasto.Width = 80
        '
        'ivaDataGridView
        '
        Me.ivaDataGridView.Name = "ivaDataGridView"
        Me.ivaDataGridView.DataPropertyName = "v_iva"
        Me.ivaDataGridView.HeaderText = "IVA"
        Me.ivaDataGridView.ReadOnly = True
        Me.ivaDataGridView.Width = 50
        '
        'colFacLinGasto
        '
        Me.colFacLinGasto.Name = "colFacLinGasto"
        Me.colFacLinGasto.DataPropertyName = "vGastoOServicio"
        Me.colFacLinGasto.HeaderText = "Gasto/Servicio"
        Me.colFacLinGasto.ReadOnly = True
        Me.colFacLinGasto.Width = 100
        Me.colFacLinGasto.Visible = False
        '
        'colFacLinEntidad
        '
        Me.colFacLinEntidad.Name = "colFacLinEntidad"
        Me.colFacLinEntidad.DataPropertyName = "vEntidad"
        Me.colFacLinEntidad.HeaderText = "Entidad"
        Me.colFacLinEntidad.ReadOnly = True
        Me.colFacLinEntidad.Width = 100
        Me.colFacLinEntidad.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "sucursal_nombre"
        Me.DataGridViewTextBoxColumn6.HeaderText = "Sucursal"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 90
        '
        'SubtotalDataGridView
        '
        Me.SubtotalDataGridView.Name = "SubtotalDataGridView"
        Me.SubtotalDataGridView.DataPropertyName = "vSubtotalPeso"
        Me.SubtotalDataGridView.HeaderText = "Subtotal"
        Me.SubtotalDataGridView.ReadOnly = True
        Me.SubtotalDataGridView.DefaultCellStyle.Format = "N2"
        Me.SubtotalDataGridView.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.SubtotalDataGridView.Width = 80
        '
        'vencimientoDataGridView
        '
        Me.vencimientoDataGridView.Name = "vencimientoDataGridView"
        Me.vencimientoDataGridView.DataPropertyName = "v_vto"
        Me.vencimientoDataGridView.HeaderText = "Vencimiento"
        Me.vencimientoDataGridView.ReadOnly = True
        Me.vencimientoDataGridView.DefaultCellStyle.Format = "d"
        Me.vencimientoDataGridView.Width = 80
        '
        'Cantidad
        '
        Me.Cantidad.Name = "Cantidad"
        Me.Cantidad.DataPropertyName = "cantidad"
        Me.Cantidad.HeaderText = "Cantidad"
        Me.Cantidad.ReadOnly = True
        Me.Cantidad.DefaultCellStyle.Format = "N2"
        Me.Cantidad.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Cantidad.Width = 60
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "descripcion"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Descripción"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 200
        '
        'colGasto
        '
        Me.colGasto.Name = "colGasto"
        Me.colGasto.DataPropertyName = "vGastoOServicio"
        Me.colGasto.HeaderText = "Gasto/Servicio"
        Me.colGasto.ReadOnly = True
        Me.colGasto.Width = 100
        '
        'colEntidad
        '
        Me.colEntidad.Name = "colEntidad"
        Me.colEntidad.DataPropertyName = "vEntidad"
        Me.colEntidad.HeaderText = "Entidad"
        Me.colEntidad.ReadOnly = True
        Me.colEntidad.Width = 100
        '
        'colCantRecibida
        '
        Me.colCantRecibida.Name = "colCantRecibida"
        Me.colCantRecibida.DataPropertyName = "vCantRecibida"
        Me.colCantRecibida.HeaderText = "Recibido"
        Me.colCantRecibida.ReadOnly = True
        Me.colCantRecibida.DefaultCellStyle.Format = "N2"
        Me.colCantRecibida.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colCantRecibida.Width = 60
        '
        'colCantPendienteFact
        '
        Me.colCantPendienteFact.Name = "colCantPendienteFact"
        Me.colCantPendienteFact.DataPropertyName = "v_CantidadPendienteFacturaLinea"
        Me.colCantPendienteFact.HeaderText = "Pend. facturar"
        Me.colCantPendienteFact.ReadOnly = True
        Me.colCantPendienteFact.DefaultCellStyle.Format = "N2"
        Me.colCantPendienteFact.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colCantPendienteFact.Width = 60
        '
        'btnCerrar
        '
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Location = New System.Drawing.Point(1074, 6)
        Me.btnCerrar.Size = New System.Drawing.Size(90, 25)
        Me.btnCerrar.Text = "Cerrar"
        Me.btnCerrar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.UseVisualStyleBackColor = True
        Me.btnCerrar.TabIndex = 1
        '
        'btnAutorizar
        '
        Me.btnAutorizar.Name = "btnAutorizar"
        Me.btnAutorizar.Size = New System.Drawing.Size(259, 22)
        Me.btnAutorizar.Text = "Autorizar"
        '
        'gbxFiltros
        '
        Me.gbxFiltros.Name = "gbxFiltros"
        Me.gbxFiltros.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbxFiltros.Size = New System.Drawing.Size(640, 92)
        Me.gbxFiltros.Text = "Filtros"
        Me.gbxFiltros.TabIndex = 0
        Me.gbxFiltros.Controls.Add(Me.FlowLayoutPanel1)
        Me.gbxFiltros.Controls.Add(Me.lklNuevas)
        Me.gbxFiltros.Controls.Add(Me.lklAutorizadas)
        Me.gbxFiltros.Controls.Add(Me.lklRecibidas)
        '
        'dtpHasta
        '
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Location = New System.Drawing.Point(3, 18)
        Me.dtpHasta.Size = New System.Drawing.Size(100, 21)
        Me.dtpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        '
        'dtpDesde
        '
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Location = New System.Drawing.Point(3, 18)
        Me.dtpDesde.Size = New System.Drawing.Size(100, 21)
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(3, 2)
        Me.Label2.Text = "Desde"
        Me.Label2.AutoSize = True
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New System.Drawing.Point(3, 2)
        Me.Label3.Text = "Hasta"
        Me.Label3.AutoSize = True
        '
        'lklNuevas
        '
        Me.lklNuevas.Name = "lklNuevas"
        Me.lklNuevas.Location = New System.Drawing.Point(8, 68)
        Me.lklNuevas.AutoSize = True
        Me.lklNuevas.Text = "Nuevas"
        Me.lklNuevas.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lklNuevas.LinkVisited = True
        '
        'lklAutorizadas
        '
        Me.lklAutorizadas.Name = "lklAutorizadas"
        Me.lklAutorizadas.Location = New System.Drawing.Point(118, 68)
        Me.lklAutorizadas.AutoSize = True
        Me.lklAutorizadas.Text = "Autorizadas"
        Me.lklAutorizadas.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular)
        '
        'spcTodo
        '
        Me.spcTodo.Name = "spcTodo"
        Me.spcTodo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcTodo.Size = New System.Drawing.Size(1170, 572)
        Me.spcTodo.SplitterDistance = 700
        Me.spcTodo.TabIndex = 1
        Me.spcTodo.Panel1.Controls.Add(Me.dgvOrdenesCompra)
        Me.spcTodo.Panel1.Controls.Add(Me.GridFinder1)
        Me.spcTodo.Panel1.Controls.Add(Me.gbxFiltros)
        Me.spcTodo.Panel2.Controls.Add(Me.spcDerecha)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(256, 6)
        '
        'btnImprimirOC
        '
        Me.btnImprimirOC.Name = "btnImprimirOC"
        Me.btnImprimirOC.Size = New System.Drawing.Size(259, 22)
        Me.btnImprimirOC.Text = "Imprimir"
        '
        'spcDerecha
        '
        Me.spcDerecha.Name = "spcDerecha"
        Me.spcDerecha.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcDerecha.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.spcDerecha.Size = New System.Drawing.Size(466, 572)
        Me.spcDerecha.SplitterDistance = 300
        Me.spcDerecha.TabIndex = 0
        Me.spcDerecha.Panel1.Controls.Add(Me.dgvOrdenCompraLinea)
        Me.spcDerecha.Panel1.Controls.Add(Me.pnlOrden)
        Me.spcDerecha.Panel2.Controls.Add(Me.tabGLineaImpuesto)
        Me.spcDerecha.Panel2.Controls.Add(Me.pnlGasto)
        '
        'dgvOrdenCompraLinea
        '
        Me.dgvOrdenCompraLinea.Name = "dgvOrdenCompraLinea"
        Me.dgvOrdenCompraLinea.AllowUserToAddRows = False
        Me.dgvOrdenCompraLinea.AllowUserToDeleteRows = False
        Me.dgvOrdenCompraLinea.AllowUserToResizeRows = False
        Me.dgvOrdenCompraLinea.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOrdenCompraLinea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.colGasto, Me.colEntidad, Me.Cantidad, Me.colCantRecibida, Me.colCantPendienteFact, Me.colCantPendienteRemito, Me.colPrecioUnitarioLinea, Me.colTotalLinea, Me.colVencimiento, Me.colSucursal, Me.colNroRemitos, Me.colNroFacturas})
        Me.dgvOrdenCompraLinea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvOrdenCompraLinea.ReadOnly = True
        Me.dgvOrdenCompraLinea.RowHeadersVisible = False
        Me.dgvOrdenCompraLinea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'pnlOrden
        '
        Me.pnlOrden.Name = "pnlOrden"
        Me.pnlOrden.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOrden.Size = New System.Drawing.Size(530, 120)
        Me.pnlOrden.Controls.Add(Me.lblOrdenCompra)
        Me.pnlOrden.Controls.Add(Me.Label4)
        Me.pnlOrden.Controls.Add(Me.lblProveedor)
        Me.pnlOrden.Controls.Add(Me.Label6)
        Me.pnlOrden.Controls.Add(Me.lblFecha)
        Me.pnlOrden.Controls.Add(Me.Label5)
        Me.pnlOrden.Controls.Add(Me.lblEntregada)
        Me.pnlOrden.Controls.Add(Me.lblSucursal)
        Me.pnlOrden.Controls.Add(Me.Label1)
        Me.pnlOrden.Controls.Add(Me.lblUsuSolicito)
        Me.pnlOrden.Controls.Add(Me.lblTitUsuarioAuth)
        Me.pnlOrden.Controls.Add(Me.lblUsuAuth)
        Me.pnlOrden.Controls.Add(Me.Label7)
        Me.pnlOrden.Controls.Add(Me.lblUsuCompro)
        Me.pnlOrden.Controls.Add(Me.Label8)
        Me.pnlOrden.Controls.Add(Me.lblUsuRecibio)
        Me.pnlOrden.Controls.Add(Me.lklVerComprobante)
        '
        'lblUsuAuth
        '
        Me.lblUsuAuth.Name = "lblUsuAuth"
        Me.lblUsuAuth.Location = New System.Drawing.Point(330, 80)
        Me.lblUsuAuth.Text = ""
        Me.lblUsuAuth.Size = New System.Drawing.Size(200, 15)
        Me.lblUsuAuth.AutoEllipsis = True
        '
        'lblTitUsuarioAuth
        '
        Me.lblTitUsuarioAuth.Name = "lblTitUsuarioAuth"
        Me.lblTitUsuarioAuth.Location = New System.Drawing.Point(260, 80)
        Me.lblTitUsuarioAuth.Text = "Autorizó:"
        Me.lblTitUsuarioAuth.AutoSize = True
        Me.lblTitUsuarioAuth.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Location = New System.Drawing.Point(260, 44)
        Me.Label5.Text = "Entrega:"
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'lblEntregada
        '
        Me.lblEntregada.Name = "lblEntregada"
        Me.lblEntregada.Location = New System.Drawing.Point(330, 44)
        Me.lblEntregada.Text = ""
        Me.lblEntregada.Size = New System.Drawing.Size(100, 15)
        Me.lblEntregada.AutoEllipsis = True
        '
        'lblFecha
        '
        Me.lblFecha.Name = "lblFecha"
        Me.lblFecha.Location = New System.Drawing.Point(90, 44)
        Me.lblFecha.Text = ""
        Me.lblFecha.Size = New System.Drawing.Size(160, 15)
        Me.lblFecha.AutoEllipsis = True
        '
        'lblProveedor
        '
        Me.lblProveedor.Name = "lblProveedor"
        Me.lblProveedor.Location = New System.Drawing.Point(90, 26)
        Me.lblProveedor.Text = ""
        Me.lblProveedor.Size = New System.Drawing.Size(430, 15)
        Me.lblProveedor.AutoEllipsis = True
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Location = New System.Drawing.Point(3, 44)
        Me.Label6.Text = "Fecha:"
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(3, 26)
        Me.Label4.Text = "Proveedor:"
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'lblOrdenCompra
        '
        Me.lblOrdenCompra.Name = "lblOrdenCompra"
        Me.lblOrdenCompra.Location = New System.Drawing.Point(3, 3)
        Me.lblOrdenCompra.Size = New System.Drawing.Size(400, 18)
        Me.lblOrdenCompra.Text = "Orden de Compra"
        Me.lblOrdenCompra.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold)
        '
        'lblGasto
        '
        Me.lblGasto.Name = "lblGasto"
        Me.lblGasto.Location = New System.Drawing.Point(3, 3)
        Me.lblGasto.Size = New System.Drawing.Size(330, 18)
        Me.lblGasto.Text = "Gasto"
        Me.lblGasto.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold)
        '
        'pnlGasto
        '
        Me.pnlGasto.Name = "pnlGasto"
        Me.pnlGasto.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGasto.Size = New System.Drawing.Size(530, 96)
        Me.pnlGasto.Controls.Add(Me.lblGasto)
        Me.pnlGasto.Controls.Add(Me.lblPagado)
        Me.pnlGasto.Controls.Add(Me.Label21)
        Me.pnlGasto.Controls.Add(Me.lblGFecha)
        Me.pnlGasto.Controls.Add(Me.Label16)
        Me.pnlGasto.Controls.Add(Me.lblGVencimiento)
        Me.pnlGasto.Controls.Add(Me.lblGTitDescripcion)
        Me.pnlGasto.Controls.Add(Me.lblGDescripcion)
        Me.pnlGasto.Controls.Add(Me.Label13)
        Me.pnlGasto.Controls.Add(Me.lblGTotal)
        Me.pnlGasto.Controls.Add(Me.lblGDiferencia)
        '
        'lblGDescripcion
        '
        Me.lblGDescripcion.Name = "lblGDescripcion"
        Me.lblGDescripcion.Location = New System.Drawing.Point(90, 44)
        Me.lblGDescripcion.Text = ""
        Me.lblGDescripcion.Size = New System.Drawing.Size(430, 15)
        Me.lblGDescripcion.AutoEllipsis = True
        '
        'lblGTitDescripcion
        '
        Me.lblGTitDescripcion.Name = "lblGTitDescripcion"
        Me.lblGTitDescripcion.Location = New System.Drawing.Point(3, 44)
        Me.lblGTitDescripcion.Text = "Descripción:"
        Me.lblGTitDescripcion.AutoSize = True
        Me.lblGTitDescripcion.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'lblGTotal
        '
        Me.lblGTotal.Name = "lblGTotal"
        Me.lblGTotal.Location = New System.Drawing.Point(90, 62)
        Me.lblGTotal.Text = ""
        Me.lblGTotal.Size = New System.Drawing.Size(120, 15)
        Me.lblGTotal.AutoEllipsis = True
        '
        'Label13
        '
        Me.Label13.Name = "Label13"
        Me.Label13.Location = New System.Drawing.Point(3, 62)
        Me.Label13.Text = "Total:"
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label16
        '
        Me.Label16.Name = "Label16"
        Me.Label16.Location = New System.Drawing.Point(200, 26)
        Me.Label16.Text = "Vencimiento:"
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'lblGVencimiento
        '
        Me.lblGVencimiento.Name = "lblGVencimiento"
        Me.lblGVencimiento.Location = New System.Drawing.Point(300, 26)
        Me.lblGVencimiento.Text = ""
        Me.lblGVencimiento.Size = New System.Drawing.Size(100, 15)
        Me.lblGVencimiento.AutoEllipsis = True
        '
        'lblGFecha
        '
        Me.lblGFecha.Name = "lblGFecha"
        Me.lblGFecha.Location = New System.Drawing.Point(90, 26)
        Me.lblGFecha.Text = ""
        Me.lblGFecha.Size = New System.Drawing.Size(100, 15)
        Me.lblGFecha.AutoEllipsis = True
        '
        'Label21
        '
        Me.Label21.Name = "Label21"
        Me.Label21.Location = New System.Drawing.Point(3, 26)
        Me.Label21.Text = "Fecha:"
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'dgvGastoCompraLinea
        '
        Me.dgvGastoCompraLinea.Name = "dgvGastoCompraLinea"
        Me.dgvGastoCompraLinea.AllowUserToAddRows = False
        Me.dgvGastoCompraLinea.AllowUserToDeleteRows = False
        Me.dgvGastoCompraLinea.AllowUserToResizeRows = False
        Me.dgvGastoCompraLinea.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGastoCompraLinea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFechaFact, Me.colNroFactura, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.colFacLinGasto, Me.colFacLinEntidad, Me.colImporteGasto, Me.ivaDataGridView, Me.SubtotalDataGridView, Me.vencimientoDataGridView, Me.DataGridViewTextBoxColumn6})
        Me.dgvGastoCompraLinea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvGastoCompraLinea.ReadOnly = True
        Me.dgvGastoCompraLinea.RowHeadersVisible = False
        Me.dgvGastoCompraLinea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'lblGDiferencia
        '
        Me.lblGDiferencia.Name = "lblGDiferencia"
        Me.lblGDiferencia.Location = New System.Drawing.Point(3, 80)
        Me.lblGDiferencia.Text = "Diferencia:"
        Me.lblGDiferencia.Size = New System.Drawing.Size(430, 15)
        Me.lblGDiferencia.AutoEllipsis = True
        '
        'lblSucursal
        '
        Me.lblSucursal.Name = "lblSucursal"
        Me.lblSucursal.Location = New System.Drawing.Point(3, 62)
        Me.lblSucursal.Text = "Sucursal:"
        Me.lblSucursal.Size = New System.Drawing.Size(260, 15)
        Me.lblSucursal.AutoEllipsis = True
        '
        'lklVerComprobante
        '
        Me.lklVerComprobante.Name = "lklVerComprobante"
        Me.lklVerComprobante.Location = New System.Drawing.Point(410, 3)
        Me.lklVerComprobante.AutoSize = True
        Me.lklVerComprobante.Text = "Ver Comprobante"
        Me.lklVerComprobante.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'btnCargarFactura
        '
        Me.btnCargarFactura.Name = "btnCargarFactura"
        Me.btnCargarFactura.Size = New System.Drawing.Size(259, 22)
        Me.btnCargarFactura.Text = "Cargar factura"
        '
        'btnCargarFacturaPrueba
        '
        Me.btnCargarFacturaPrueba.Name = "btnCargarFacturaPrueba"
        Me.btnCargarFacturaPrueba.Size = New System.Drawing.Size(259, 22)
        Me.btnCargarFacturaPrueba.Text = "Cargar factura (prueba)"
        '
        'btnCargarGastoCaja
        '
        Me.btnCargarGastoCaja.Name = "btnCargarGastoCaja"
        Me.btnCargarGastoCaja.Size = New System.Drawing.Size(259, 22)
        Me.btnCargarGastoCaja.Text = "Cargar gasto de caja"
        '
        'btnCargarGastoCajaPru
        '
        Me.btnCargarGastoCajaPru.Name = "btnCargarGastoCajaPru"
        Me.btnCargarGastoCajaPru.Size = New System.Drawing.Size(259, 22)
        Me.btnCargarGastoCajaPru.Text = "Cargar gasto de caja (prueba)"
        '
        'btnEliminarOrdenCompra
        '
        Me.btnEliminarOrdenCompra.Name = "btnEliminarOrdenCompra"
        Me.btnEliminarOrdenCompra.Size = New System.Drawing.Size(259, 22)
        Me.btnEliminarOrdenCompra.Text = "Eliminar"
        '
        'btnUsuarioCompra
        '
        Me.btnUsuarioCompra.Name = "btnUsuarioCompra"
        Me.btnUsuarioCompra.Size = New System.Drawing.Size(259, 22)
        Me.btnUsuarioCompra.Text = "Responsable de la compra"
        '
        'btnUsuarioRecibe
        '
        Me.btnUsuarioRecibe.Name = "btnUsuarioRecibe"
        Me.btnUsuarioRecibe.Size = New System.Drawing.Size(259, 22)
        Me.btnUsuarioRecibe.Text = "Recibir compra"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(256, 6)
        '
        'lblPagado
        '
        Me.lblPagado.Name = "lblPagado"
        Me.lblPagado.Location = New System.Drawing.Point(340, 3)
        Me.lblPagado.AutoSize = True
        Me.lblPagado.Text = "PAGADO"
        Me.lblPagado.ForeColor = System.Drawing.Color.Green
        Me.lblPagado.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPagado.Visible = False
        '
        'Label8
        '
        Me.Label8.Name = "Label8"
        Me.Label8.Location = New System.Drawing.Point(260, 98)
        Me.Label8.Text = "Recibió:"
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label7
        '
        Me.Label7.Name = "Label7"
        Me.Label7.Location = New System.Drawing.Point(3, 98)
        Me.Label7.Text = "Compró:"
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(3, 80)
        Me.Label1.Text = "Solicitó:"
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        '
        'lblUsuSolicito
        '
        Me.lblUsuSolicito.Name = "lblUsuSolicito"
        Me.lblUsuSolicito.Location = New System.Drawing.Point(90, 80)
        Me.lblUsuSolicito.Text = ""
        Me.lblUsuSolicito.Size = New System.Drawing.Size(160, 15)
        Me.lblUsuSolicito.AutoEllipsis = True
        '
        'lblUsuRecibio
        '
        Me.lblUsuRecibio.Name = "lblUsuRecibio"
        Me.lblUsuRecibio.Location = New System.Drawing.Point(330, 98)
        Me.lblUsuRecibio.Text = ""
        Me.lblUsuRecibio.Size = New System.Drawing.Size(200, 15)
        Me.lblUsuRecibio.AutoEllipsis = True
        '
        'lblUsuCompro
        '
        Me.lblUsuCompro.Name = "lblUsuCompro"
        Me.lblUsuCompro.Location = New System.Drawing.Point(90, 98)
        Me.lblUsuCompro.Text = ""
        Me.lblUsuCompro.Size = New System.Drawing.Size(160, 15)
        Me.lblUsuCompro.AutoEllipsis = True
        '
        'cmsLineasAuth
        '
        Me.cmsLineasAuth.Name = "cmsLineasAuth"
        Me.cmsLineasAuth.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAutorizar, Me.btnHabilitarVencida, Me.btnModificarOC, Me.btnEliminarOrdenCompra, Me.ToolStripSeparator1, Me.btnImprimirOC, Me.btnSeparadorFacturas, Me.btnCargarFactura, Me.btnCargarFacturaPrueba, Me.btnCargarGastoCaja, Me.btnCargarGastoCajaPru, Me.btnCargarRemito, Me.ToolStripSeparator3, Me.btnUsuarioCompra, Me.btnUsuarioRecibe, Me.btnModificarFechaRecepcion})
        Me.cmsLineasAuth.Size = New System.Drawing.Size(260, 320)
        '
        'btnModificarOC
        '
        Me.btnModificarOC.Name = "btnModificarOC"
        Me.btnModificarOC.Size = New System.Drawing.Size(259, 22)
        Me.btnModificarOC.Text = "Modificar"
        '
        'dgvOrdenesCompra
        '
        Me.dgvOrdenesCompra.Name = "dgvOrdenesCompra"
        Me.dgvOrdenesCompra.AllowUserToAddRows = False
        Me.dgvOrdenesCompra.AllowUserToDeleteRows = False
        Me.dgvOrdenesCompra.AllowUserToResizeRows = False
        Me.dgvOrdenesCompra.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOrdenesCompra.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOrdVencida, Me.colNroComprobante, Me.fechaDataGridView, Me.colProveedor, Me.colNombSucursal, Me.sucursalDataGridView, Me.usuarioDataGridView, Me.colTotal, Me.EstadoDataGridView, Me.colEstadoEntrega, Me.colCantPendienteRemitoOC, Me.colRenglonesPendientes, Me.colObservaciones})
        Me.dgvOrdenesCompra.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvOrdenesCompra.ReadOnly = True
        Me.dgvOrdenesCompra.RowHeadersVisible = False
        Me.dgvOrdenesCompra.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOrdenesCompra.ContextMenuStrip = Me.cmsLineasAuth
        Me.dgvOrdenesCompra.MultiSelect = False
        Me.dgvOrdenesCompra.TabIndex = 1
        '
        'btnBuscar
        '
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Location = New System.Drawing.Point(3, 16)
        Me.btnBuscar.Size = New System.Drawing.Size(80, 24)
        Me.btnBuscar.Text = "Buscar"
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'FrmAutorizarOrdenesCompraNuevo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 661)
        Me.Controls.Add(Me.tbcPestanias)
        Me.KeyPreview = True
        Me.Name = "FrmAutorizarOrdenesCompraNuevo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Autorizar Órdenes de Compra"
        CType(Me.dgvImpuestos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvRemitoLinea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvOrdenCompraLinea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvGastoCompraLinea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvOrdenesCompra, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.Panel1.ResumeLayout(False)
        Me.spcTodo.Panel2.ResumeLayout(False)
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.ResumeLayout(False)
        Me.spcDerecha.Panel1.ResumeLayout(False)
        Me.spcDerecha.Panel2.ResumeLayout(False)
        CType(Me.spcDerecha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcDerecha.ResumeLayout(False)
        Me.cmsLineasAuth.ResumeLayout(False)
        Me.pnlGasto.ResumeLayout(False)
        Me.pnlGasto.PerformLayout()
        Me.pnlOrden.ResumeLayout(False)
        Me.pnlOrden.PerformLayout()
        Me.gbxFiltros.ResumeLayout(False)
        Me.gbxFiltros.PerformLayout()
        Me.tabRemitoLinea.ResumeLayout(False)
        Me.tabRemitoLinea.PerformLayout()
        Me.pnlBuscar.ResumeLayout(False)
        Me.pnlBuscar.PerformLayout()
        Me.pnlCompAsociado.ResumeLayout(False)
        Me.pnlCompAsociado.PerformLayout()
        Me.pnlSucursal.ResumeLayout(False)
        Me.pnlSucursal.PerformLayout()
        Me.pnlFechaHasta.ResumeLayout(False)
        Me.pnlFechaHasta.PerformLayout()
        Me.pnlFechaDesde.ResumeLayout(False)
        Me.pnlFechaDesde.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ToolStripUno.ResumeLayout(False)
        Me.ToolStripUno.PerformLayout()
        Me.tbpGestionDeCompras.ResumeLayout(False)
        Me.tbpGestionDeCompras.PerformLayout()
        Me.tbcPestanias.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlLeyendaVencida.ResumeLayout(False)
        Me.pnlLeyendaVencida.PerformLayout()
        Me.tabImpuesto.ResumeLayout(False)
        Me.tabImpuesto.PerformLayout()
        Me.tabGLinea.ResumeLayout(False)
        Me.tabGLinea.PerformLayout()
        Me.tabGLineaImpuesto.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
