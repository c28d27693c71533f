<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRemitosProveedor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRemitosProveedor))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tbpRemitos = New System.Windows.Forms.TabPage()
        Me.SplitContainerUno = New System.Windows.Forms.SplitContainer()
        Me.gbxComprobantes = New System.Windows.Forms.GroupBox()
        Me.dgvRemitos = New System.Windows.Forms.DataGridView()
        Me.numeroRemitoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fechaRemitoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.descripcionRemitoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.importeRemitoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.depositoRemitoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sucursalRemitoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUsuario = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colObservaciones = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colExcluirControl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsRemito = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnGenerarFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnGenerarFacturaPrueba = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemNCPrueba = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRemReimprimir = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEnviarPorMail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAnularRemito = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarObservaciones = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarRemito = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnReingresarProductos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSimpleCommerce = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnVerVencimientos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnExcluirDelControlDeFactPend = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxDetalle = New System.Windows.Forms.GroupBox()
        Me.spcDcha = New System.Windows.Forms.SplitContainer()
        Me.chkAgruparPorProducto = New System.Windows.Forms.CheckBox()
        Me.splDetalleRemito = New System.Windows.Forms.SplitContainer()
        Me.dgvRemitoLineaAgrupado = New System.Windows.Forms.DataGridView()
        Me.colNroOrden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cantidadDetalleCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodigo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodProd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodProvCatalogo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroFactura = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPendFact = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsRemitoLinea = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnVerVencimientosRL = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgvRemitoMovimiento = New System.Windows.Forms.DataGridView()
        Me.colProdStockID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMovimientoCodigoBarra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridFinder1 = New modTesoreria.GridFinder()
        Me.ToolStripUno = New System.Windows.Forms.ToolStrip()
        Me.tsddBtnAgregar = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btnRemitoIngreso = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemitoEgreso = New System.Windows.Forms.ToolStripMenuItem()
        Me.tssSeparadorRemIngConc = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRemitoIngresoConciliar = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemitoIngresoNFU = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxRangoDesdeHasta = New System.Windows.Forms.GroupBox()
        Me.txtNumero = New System.Windows.Forms.TextBox()
        Me.lblNumero = New System.Windows.Forms.Label()
        Me.cbxSucursales = New System.Windows.Forms.ComboBox()
        Me.cbxRemitosAnulados = New System.Windows.Forms.CheckBox()
        Me.cbxTipoRemito = New System.Windows.Forms.ComboBox()
        Me.lblFechaHasta = New System.Windows.Forms.Label()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.lblFechaDesde = New System.Windows.Forms.Label()
        Me.btnBuscarRemitos = New System.Windows.Forms.Button()
        Me.tbcRemitos = New System.Windows.Forms.TabControl()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSeguirCargandoRemito = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbpRemitos.SuspendLayout()
        CType(Me.SplitContainerUno, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerUno.Panel1.SuspendLayout()
        Me.SplitContainerUno.Panel2.SuspendLayout()
        Me.SplitContainerUno.SuspendLayout()
        Me.gbxComprobantes.SuspendLayout()
        CType(Me.dgvRemitos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsRemito.SuspendLayout()
        Me.gbxDetalle.SuspendLayout()
        CType(Me.spcDcha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcDcha.Panel1.SuspendLayout()
        Me.spcDcha.Panel2.SuspendLayout()
        Me.spcDcha.SuspendLayout()
        CType(Me.splDetalleRemito, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splDetalleRemito.Panel1.SuspendLayout()
        Me.splDetalleRemito.Panel2.SuspendLayout()
        Me.splDetalleRemito.SuspendLayout()
        CType(Me.dgvRemitoLineaAgrupado, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsRemitoLinea.SuspendLayout()
        CType(Me.dgvRemitoMovimiento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripUno.SuspendLayout()
        Me.gbxRangoDesdeHasta.SuspendLayout()
        Me.tbcRemitos.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbpRemitos
        '
        Me.tbpRemitos.Controls.Add(Me.SplitContainerUno)
        Me.tbpRemitos.Controls.Add(Me.ToolStripUno)
        Me.tbpRemitos.Controls.Add(Me.gbxRangoDesdeHasta)
        Me.tbpRemitos.Location = New System.Drawing.Point(4, 22)
        Me.tbpRemitos.Name = "tbpRemitos"
        Me.tbpRemitos.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpRemitos.Size = New System.Drawing.Size(980, 510)
        Me.tbpRemitos.TabIndex = 0
        Me.tbpRemitos.Text = "Remitos"
        Me.tbpRemitos.UseVisualStyleBackColor = True
        '
        'SplitContainerUno
        '
        Me.SplitContainerUno.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainerUno.Location = New System.Drawing.Point(6, 47)
        Me.SplitContainerUno.Name = "SplitContainerUno"
        '
        'SplitContainerUno.Panel1
        '
        Me.SplitContainerUno.Panel1.Controls.Add(Me.gbxComprobantes)
        '
        'SplitContainerUno.Panel2
        '
        Me.SplitContainerUno.Panel2.Controls.Add(Me.gbxDetalle)
        Me.SplitContainerUno.Size = New System.Drawing.Size(971, 457)
        Me.SplitContainerUno.SplitterDistance = 445
        Me.SplitContainerUno.TabIndex = 0
        '
        'gbxComprobantes
        '
        Me.gbxComprobantes.Controls.Add(Me.dgvRemitos)
        Me.gbxComprobantes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxComprobantes.Location = New System.Drawing.Point(0, 0)
        Me.gbxComprobantes.Name = "gbxComprobantes"
        Me.gbxComprobantes.Size = New System.Drawing.Size(445, 457)
        Me.gbxComprobantes.TabIndex = 0
        Me.gbxComprobantes.TabStop = False
        Me.gbxComprobantes.Text = "Comprobantes"
        '
        'dgvRemitos
        '
        Me.dgvRemitos.AllowUserToAddRows = False
        Me.dgvRemitos.AllowUserToDeleteRows = False
        Me.dgvRemitos.AllowUserToOrderColumns = True
        Me.dgvRemitos.AllowUserToResizeRows = False
        Me.dgvRemitos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvRemitos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRemitos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.numeroRemitoCol, Me.fechaRemitoCol, Me.descripcionRemitoCol, Me.importeRemitoCol, Me.depositoRemitoCol, Me.colTipo, Me.sucursalRemitoCol, Me.colUsuario, Me.colObservaciones, Me.colExcluirControl})
        Me.dgvRemitos.ContextMenuStrip = Me.cmsRemito
        Me.dgvRemitos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRemitos.Location = New System.Drawing.Point(3, 16)
        Me.dgvRemitos.Name = "dgvRemitos"
        Me.dgvRemitos.ReadOnly = True
        Me.dgvRemitos.RowHeadersVisible = False
        Me.dgvRemitos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRemitos.Size = New System.Drawing.Size(439, 438)
        Me.dgvRemitos.TabIndex = 0
        '
        'numeroRemitoCol
        '
        Me.numeroRemitoCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.numeroRemitoCol.DataPropertyName = "num_remito"
        Me.numeroRemitoCol.HeaderText = "Nro"
        Me.numeroRemitoCol.Name = "numeroRemitoCol"
        Me.numeroRemitoCol.ReadOnly = True
        Me.numeroRemitoCol.Width = 49
        '
        'fechaRemitoCol
        '
        Me.fechaRemitoCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.fechaRemitoCol.DataPropertyName = "fechahora"
        DataGridViewCellStyle1.Format = "d"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.fechaRemitoCol.DefaultCellStyle = DataGridViewCellStyle1
        Me.fechaRemitoCol.HeaderText = "Fecha"
        Me.fechaRemitoCol.Name = "fechaRemitoCol"
        Me.fechaRemitoCol.ReadOnly = True
        Me.fechaRemitoCol.Width = 62
        '
        'descripcionRemitoCol
        '
        Me.descripcionRemitoCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.descripcionRemitoCol.DataPropertyName = "v_SumaCantidad"
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = "0"
        Me.descripcionRemitoCol.DefaultCellStyle = DataGridViewCellStyle2
        Me.descripcionRemitoCol.HeaderText = "#Prod."
        Me.descripcionRemitoCol.Name = "descripcionRemitoCol"
        Me.descripcionRemitoCol.ReadOnly = True
        Me.descripcionRemitoCol.ToolTipText = "Cantidad de productos"
        Me.descripcionRemitoCol.Width = 64
        '
        'importeRemitoCol
        '
        Me.importeRemitoCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.importeRemitoCol.DataPropertyName = "v_SumaCostos"
        DataGridViewCellStyle3.Format = "C2"
        DataGridViewCellStyle3.NullValue = "0"
        Me.importeRemitoCol.DefaultCellStyle = DataGridViewCellStyle3
        Me.importeRemitoCol.HeaderText = "Importe"
        Me.importeRemitoCol.Name = "importeRemitoCol"
        Me.importeRemitoCol.ReadOnly = True
        Me.importeRemitoCol.Visible = False
        '
        'depositoRemitoCol
        '
        Me.depositoRemitoCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.depositoRemitoCol.HeaderText = "Depósito"
        Me.depositoRemitoCol.Name = "depositoRemitoCol"
        Me.depositoRemitoCol.ReadOnly = True
        Me.depositoRemitoCol.ToolTipText = "Depósito"
        Me.depositoRemitoCol.Width = 74
        '
        'colTipo
        '
        Me.colTipo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTipo.DataPropertyName = "tipo"
        Me.colTipo.HeaderText = "Tipo"
        Me.colTipo.Name = "colTipo"
        Me.colTipo.ReadOnly = True
        Me.colTipo.Width = 53
        '
        'sucursalRemitoCol
        '
        Me.sucursalRemitoCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.sucursalRemitoCol.DataPropertyName = "v_DestinoDelRemito"
        Me.sucursalRemitoCol.HeaderText = "Sucursal"
        Me.sucursalRemitoCol.Name = "sucursalRemitoCol"
        Me.sucursalRemitoCol.ReadOnly = True
        Me.sucursalRemitoCol.ToolTipText = "Sucursal"
        Me.sucursalRemitoCol.Width = 73
        '
        'colUsuario
        '
        Me.colUsuario.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colUsuario.DataPropertyName = "v_Usuario"
        Me.colUsuario.HeaderText = "Usuario"
        Me.colUsuario.Name = "colUsuario"
        Me.colUsuario.ReadOnly = True
        Me.colUsuario.ToolTipText = "Usuario que realizó el remito"
        Me.colUsuario.Width = 73
        '
        'colObservaciones
        '
        Me.colObservaciones.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colObservaciones.DataPropertyName = "observaciones"
        Me.colObservaciones.HeaderText = "Observaciones"
        Me.colObservaciones.Name = "colObservaciones"
        Me.colObservaciones.ReadOnly = True
        Me.colObservaciones.ToolTipText = "Observaciones del remito"
        Me.colObservaciones.Width = 103
        '
        'colExcluirControl
        '
        Me.colExcluirControl.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colExcluirControl.DataPropertyName = "vExcluirControl"
        Me.colExcluirControl.HeaderText = "Excluir del Control de Fact. Pend."
        Me.colExcluirControl.Name = "colExcluirControl"
        Me.colExcluirControl.ReadOnly = True
        Me.colExcluirControl.Width = 123
        '
        'cmsRemito
        '
        Me.cmsRemito.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmsRemito.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnGenerarFactura, Me.btnGenerarFacturaPrueba, Me.btnRemNC, Me.btnRemNCPrueba, Me.ToolStripSeparator2, Me.btnRemReimprimir, Me.btnEnviarPorMail, Me.ToolStripSeparator3, Me.btnAnularRemito, Me.btnModificarObservaciones, Me.btnModificarRemito, Me.btnSeguirCargandoRemito, Me.ToolStripSeparator4, Me.btnReingresarProductos, Me.btnSimpleCommerce, Me.btnVerVencimientos, Me.btnExcluirDelControlDeFactPend})
        Me.cmsRemito.Name = "cmsFactura"
        Me.cmsRemito.Size = New System.Drawing.Size(259, 408)
        '
        'btnGenerarFactura
        '
        Me.btnGenerarFactura.Image = CType(resources.GetObject("btnGenerarFactura.Image"), System.Drawing.Image)
        Me.btnGenerarFactura.Name = "btnGenerarFactura"
        Me.btnGenerarFactura.Size = New System.Drawing.Size(258, 26)
        Me.btnGenerarFactura.Text = "Generar Factura"
        '
        'btnGenerarFacturaPrueba
        '
        Me.btnGenerarFacturaPrueba.Image = CType(resources.GetObject("btnGenerarFacturaPrueba.Image"), System.Drawing.Image)
        Me.btnGenerarFacturaPrueba.Name = "btnGenerarFacturaPrueba"
        Me.btnGenerarFacturaPrueba.Size = New System.Drawing.Size(258, 26)
        Me.btnGenerarFacturaPrueba.Text = "Generar Factura (Prueba)"
        Me.btnGenerarFacturaPrueba.Visible = False
        '
        'btnRemNC
        '
        Me.btnRemNC.Name = "btnRemNC"
        Me.btnRemNC.Size = New System.Drawing.Size(258, 26)
        Me.btnRemNC.Text = "Generar Nota de Crédito"
        '
        'btnRemNCPrueba
        '
        Me.btnRemNCPrueba.Name = "btnRemNCPrueba"
        Me.btnRemNCPrueba.Size = New System.Drawing.Size(258, 26)
        Me.btnRemNCPrueba.Text = "Generar Nota de Crédito (Prueba)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(255, 6)
        '
        'btnRemReimprimir
        '
        Me.btnRemReimprimir.Image = CType(resources.GetObject("btnRemReimprimir.Image"), System.Drawing.Image)
        Me.btnRemReimprimir.Name = "btnRemReimprimir"
        Me.btnRemReimprimir.Size = New System.Drawing.Size(258, 26)
        Me.btnRemReimprimir.Text = "Reimprimir"
        '
        'btnEnviarPorMail
        '
        Me.btnEnviarPorMail.Name = "btnEnviarPorMail"
        Me.btnEnviarPorMail.Size = New System.Drawing.Size(258, 26)
        Me.btnEnviarPorMail.Text = "Enviar por Mail"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(255, 6)
        '
        'btnAnularRemito
        '
        Me.btnAnularRemito.Image = CType(resources.GetObject("btnAnularRemito.Image"), System.Drawing.Image)
        Me.btnAnularRemito.Name = "btnAnularRemito"
        Me.btnAnularRemito.Size = New System.Drawing.Size(258, 26)
        Me.btnAnularRemito.Text = "Anular Remito"
        '
        'btnModificarObservaciones
        '
        Me.btnModificarObservaciones.Name = "btnModificarObservaciones"
        Me.btnModificarObservaciones.Size = New System.Drawing.Size(258, 26)
        Me.btnModificarObservaciones.Text = "Observaciones: Cargar/ Modificar "
        '
        'btnModificarRemito
        '
        Me.btnModificarRemito.Image = CType(resources.GetObject("btnModificarRemito.Image"), System.Drawing.Image)
        Me.btnModificarRemito.Name = "btnModificarRemito"
        Me.btnModificarRemito.Size = New System.Drawing.Size(258, 26)
        Me.btnModificarRemito.Text = "Modificar Remito"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(255, 6)
        '
        'btnReingresarProductos
        '
        Me.btnReingresarProductos.Name = "btnReingresarProductos"
        Me.btnReingresarProductos.Size = New System.Drawing.Size(258, 26)
        Me.btnReingresarProductos.Text = "Reingresar Productos"
        '
        'btnSimpleCommerce
        '
        Me.btnSimpleCommerce.Name = "btnSimpleCommerce"
        Me.btnSimpleCommerce.Size = New System.Drawing.Size(258, 26)
        Me.btnSimpleCommerce.Text = "Reenviar productos a la Web"
        '
        'btnVerVencimientos
        '
        Me.btnVerVencimientos.Name = "btnVerVencimientos"
        Me.btnVerVencimientos.Size = New System.Drawing.Size(258, 26)
        Me.btnVerVencimientos.Text = "Ver Detalle Vencimiento Lotes"
        '
        'btnExcluirDelControlDeFactPend
        '
        Me.btnExcluirDelControlDeFactPend.Image = CType(resources.GetObject("btnExcluirDelControlDeFactPend.Image"), System.Drawing.Image)
        Me.btnExcluirDelControlDeFactPend.Name = "btnExcluirDelControlDeFactPend"
        Me.btnExcluirDelControlDeFactPend.Size = New System.Drawing.Size(258, 26)
        Me.btnExcluirDelControlDeFactPend.Text = "Excluir del Control de Fact. Pend."
        '
        'gbxDetalle
        '
        Me.gbxDetalle.Controls.Add(Me.spcDcha)
        Me.gbxDetalle.Controls.Add(Me.GridFinder1)
        Me.gbxDetalle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxDetalle.Location = New System.Drawing.Point(0, 0)
        Me.gbxDetalle.Name = "gbxDetalle"
        Me.gbxDetalle.Size = New System.Drawing.Size(522, 457)
        Me.gbxDetalle.TabIndex = 0
        Me.gbxDetalle.TabStop = False
        Me.gbxDetalle.Text = "Detalle"
        '
        'spcDcha
        '
        Me.spcDcha.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcDcha.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spcDcha.IsSplitterFixed = True
        Me.spcDcha.Location = New System.Drawing.Point(3, 16)
        Me.spcDcha.Name = "spcDcha"
        Me.spcDcha.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcDcha.Panel1
        '
        Me.spcDcha.Panel1.Controls.Add(Me.chkAgruparPorProducto)
        '
        'spcDcha.Panel2
        '
        Me.spcDcha.Panel2.Controls.Add(Me.splDetalleRemito)
        Me.spcDcha.Size = New System.Drawing.Size(516, 438)
        Me.spcDcha.SplitterDistance = 28
        Me.spcDcha.SplitterWidth = 8
        Me.spcDcha.TabIndex = 185
        '
        'chkAgruparPorProducto
        '
        Me.chkAgruparPorProducto.AutoSize = True
        Me.chkAgruparPorProducto.Checked = True
        Me.chkAgruparPorProducto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAgruparPorProducto.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAgruparPorProducto.Location = New System.Drawing.Point(3, 3)
        Me.chkAgruparPorProducto.Name = "chkAgruparPorProducto"
        Me.chkAgruparPorProducto.Size = New System.Drawing.Size(161, 18)
        Me.chkAgruparPorProducto.TabIndex = 45
        Me.chkAgruparPorProducto.Text = "Agrupar por producto"
        Me.chkAgruparPorProducto.UseVisualStyleBackColor = True
        '
        'splDetalleRemito
        '
        Me.splDetalleRemito.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splDetalleRemito.Location = New System.Drawing.Point(0, 0)
        Me.splDetalleRemito.Name = "splDetalleRemito"
        Me.splDetalleRemito.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splDetalleRemito.Panel1
        '
        Me.splDetalleRemito.Panel1.Controls.Add(Me.dgvRemitoLineaAgrupado)
        '
        'splDetalleRemito.Panel2
        '
        Me.splDetalleRemito.Panel2.Controls.Add(Me.dgvRemitoMovimiento)
        Me.splDetalleRemito.Size = New System.Drawing.Size(516, 402)
        Me.splDetalleRemito.SplitterDistance = 201
        Me.splDetalleRemito.TabIndex = 1
        '
        'dgvRemitoLineaAgrupado
        '
        Me.dgvRemitoLineaAgrupado.AllowUserToAddRows = False
        Me.dgvRemitoLineaAgrupado.AllowUserToDeleteRows = False
        Me.dgvRemitoLineaAgrupado.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvRemitoLineaAgrupado.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRemitoLineaAgrupado.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNroOrden, Me.cantidadDetalleCol, Me.colCodigo, Me.colCodProd, Me.colCodProvCatalogo, Me.colDescripcion, Me.colNroFactura, Me.colPendFact})
        Me.dgvRemitoLineaAgrupado.ContextMenuStrip = Me.cmsRemitoLinea
        Me.dgvRemitoLineaAgrupado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRemitoLineaAgrupado.Location = New System.Drawing.Point(0, 0)
        Me.dgvRemitoLineaAgrupado.Name = "dgvRemitoLineaAgrupado"
        Me.dgvRemitoLineaAgrupado.ReadOnly = True
        Me.dgvRemitoLineaAgrupado.RowHeadersVisible = False
        Me.dgvRemitoLineaAgrupado.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRemitoLineaAgrupado.Size = New System.Drawing.Size(516, 201)
        Me.dgvRemitoLineaAgrupado.TabIndex = 0
        '
        'colNroOrden
        '
        Me.colNroOrden.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.colNroOrden.DataPropertyName = "vAdicOrden"
        Me.colNroOrden.HeaderText = ""
        Me.colNroOrden.Name = "colNroOrden"
        Me.colNroOrden.ReadOnly = True
        Me.colNroOrden.ToolTipText = "Ordenar por Defecto"
        Me.colNroOrden.Width = 19
        '
        'cantidadDetalleCol
        '
        Me.cantidadDetalleCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cantidadDetalleCol.DataPropertyName = "cantidad"
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = "0"
        Me.cantidadDetalleCol.DefaultCellStyle = DataGridViewCellStyle4
        Me.cantidadDetalleCol.HeaderText = "#"
        Me.cantidadDetalleCol.Name = "cantidadDetalleCol"
        Me.cantidadDetalleCol.ReadOnly = True
        Me.cantidadDetalleCol.Width = 39
        '
        'colCodigo
        '
        Me.colCodigo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCodigo.DataPropertyName = "v_CodigoBarra"
        Me.colCodigo.HeaderText = "Código Prov."
        Me.colCodigo.Name = "colCodigo"
        Me.colCodigo.ReadOnly = True
        Me.colCodigo.Width = 86
        '
        'colCodProd
        '
        Me.colCodProd.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCodProd.DataPropertyName = "v_CodProducto"
        Me.colCodProd.HeaderText = "Código Prod."
        Me.colCodProd.Name = "colCodProd"
        Me.colCodProd.ReadOnly = True
        Me.colCodProd.Width = 86
        '
        'colCodProvCatalogo
        '
        Me.colCodProvCatalogo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCodProvCatalogo.DataPropertyName = "vCodBarProvCatalogo"
        Me.colCodProvCatalogo.HeaderText = "Cod. Prov. Catálogo"
        Me.colCodProvCatalogo.Name = "colCodProvCatalogo"
        Me.colCodProvCatalogo.ReadOnly = True
        Me.colCodProvCatalogo.Width = 116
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
        'colNroFactura
        '
        Me.colNroFactura.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colNroFactura.DataPropertyName = "NroFactura"
        Me.colNroFactura.HeaderText = "Nro. Facturas"
        Me.colNroFactura.Name = "colNroFactura"
        Me.colNroFactura.ReadOnly = True
        Me.colNroFactura.Width = 88
        '
        'colPendFact
        '
        Me.colPendFact.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPendFact.DataPropertyName = "v_CantPendienteIngr"
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.colPendFact.DefaultCellStyle = DataGridViewCellStyle5
        Me.colPendFact.HeaderText = "# Pend. Fact."
        Me.colPendFact.Name = "colPendFact"
        Me.colPendFact.ReadOnly = True
        Me.colPendFact.ToolTipText = "Pendientes de Informar en Facturas"
        Me.colPendFact.Width = 89
        '
        'cmsRemitoLinea
        '
        Me.cmsRemitoLinea.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnVerVencimientosRL})
        Me.cmsRemitoLinea.Name = "cmsRemitoLinea"
        Me.cmsRemitoLinea.Size = New System.Drawing.Size(230, 26)
        '
        'btnVerVencimientosRL
        '
        Me.btnVerVencimientosRL.Name = "btnVerVencimientosRL"
        Me.btnVerVencimientosRL.Size = New System.Drawing.Size(229, 22)
        Me.btnVerVencimientosRL.Text = "Ver Detalle Vencimiento Lotes"
        '
        'dgvRemitoMovimiento
        '
        Me.dgvRemitoMovimiento.AllowUserToAddRows = False
        Me.dgvRemitoMovimiento.AllowUserToDeleteRows = False
        Me.dgvRemitoMovimiento.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvRemitoMovimiento.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRemitoMovimiento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colProdStockID, Me.colMovimientoCodigoBarra, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9})
        Me.dgvRemitoMovimiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRemitoMovimiento.Location = New System.Drawing.Point(0, 0)
        Me.dgvRemitoMovimiento.Name = "dgvRemitoMovimiento"
        Me.dgvRemitoMovimiento.ReadOnly = True
        Me.dgvRemitoMovimiento.RowHeadersVisible = False
        Me.dgvRemitoMovimiento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRemitoMovimiento.Size = New System.Drawing.Size(516, 197)
        Me.dgvRemitoMovimiento.TabIndex = 1
        '
        'colProdStockID
        '
        Me.colProdStockID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colProdStockID.DataPropertyName = "producto_stk_id"
        Me.colProdStockID.HeaderText = "ID"
        Me.colProdStockID.Name = "colProdStockID"
        Me.colProdStockID.ReadOnly = True
        Me.colProdStockID.Width = 43
        '
        'colMovimientoCodigoBarra
        '
        Me.colMovimientoCodigoBarra.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colMovimientoCodigoBarra.DataPropertyName = "codigo"
        Me.colMovimientoCodigoBarra.HeaderText = "Código"
        Me.colMovimientoCodigoBarra.Name = "colMovimientoCodigoBarra"
        Me.colMovimientoCodigoBarra.ReadOnly = True
        Me.colMovimientoCodigoBarra.Width = 65
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "descripcion"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Descripción"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 88
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "costoUnitario"
        DataGridViewCellStyle6.Format = "C2"
        DataGridViewCellStyle6.NullValue = "0"
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn7.HeaderText = "Costo Unit."
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "costoTotal"
        DataGridViewCellStyle7.Format = "C2"
        DataGridViewCellStyle7.NullValue = "0"
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn8.HeaderText = "Costo Total"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "precioVenta"
        DataGridViewCellStyle8.Format = "C2"
        DataGridViewCellStyle8.NullValue = "0"
        Me.DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn9.HeaderText = "Precio Venta"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Visible = False
        '
        'GridFinder1
        '
        Me.GridFinder1.Location = New System.Drawing.Point(0, 0)
        Me.GridFinder1.Name = "GridFinder1"
        Me.GridFinder1.Size = New System.Drawing.Size(363, 73)
        Me.GridFinder1.TabIndex = 184
        '
        'ToolStripUno
        '
        Me.ToolStripUno.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripUno.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripUno.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsddBtnAgregar})
        Me.ToolStripUno.Location = New System.Drawing.Point(867, 10)
        Me.ToolStripUno.Name = "ToolStripUno"
        Me.ToolStripUno.Size = New System.Drawing.Size(74, 25)
        Me.ToolStripUno.TabIndex = 0
        Me.ToolStripUno.Text = "Agregar"
        '
        'tsddBtnAgregar
        '
        Me.tsddBtnAgregar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsddBtnAgregar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRemitoIngreso, Me.btnRemitoEgreso, Me.tssSeparadorRemIngConc, Me.btnRemitoIngresoConciliar, Me.btnRemitoIngresoNFU})
        Me.tsddBtnAgregar.ForeColor = System.Drawing.Color.Black
        Me.tsddBtnAgregar.Image = CType(resources.GetObject("tsddBtnAgregar.Image"), System.Drawing.Image)
        Me.tsddBtnAgregar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsddBtnAgregar.Name = "tsddBtnAgregar"
        Me.tsddBtnAgregar.Size = New System.Drawing.Size(62, 22)
        Me.tsddBtnAgregar.Text = "Agregar"
        '
        'btnRemitoIngreso
        '
        Me.btnRemitoIngreso.Image = CType(resources.GetObject("btnRemitoIngreso.Image"), System.Drawing.Image)
        Me.btnRemitoIngreso.Name = "btnRemitoIngreso"
        Me.btnRemitoIngreso.Size = New System.Drawing.Size(222, 22)
        Me.btnRemitoIngreso.Text = "Remito Ingreso"
        '
        'btnRemitoEgreso
        '
        Me.btnRemitoEgreso.Image = CType(resources.GetObject("btnRemitoEgreso.Image"), System.Drawing.Image)
        Me.btnRemitoEgreso.Name = "btnRemitoEgreso"
        Me.btnRemitoEgreso.Size = New System.Drawing.Size(222, 22)
        Me.btnRemitoEgreso.Text = "Remito Egreso"
        '
        'tssSeparadorRemIngConc
        '
        Me.tssSeparadorRemIngConc.Name = "tssSeparadorRemIngConc"
        Me.tssSeparadorRemIngConc.Size = New System.Drawing.Size(219, 6)
        '
        'btnRemitoIngresoConciliar
        '
        Me.btnRemitoIngresoConciliar.Image = CType(resources.GetObject("btnRemitoIngresoConciliar.Image"), System.Drawing.Image)
        Me.btnRemitoIngresoConciliar.Name = "btnRemitoIngresoConciliar"
        Me.btnRemitoIngresoConciliar.Size = New System.Drawing.Size(222, 22)
        Me.btnRemitoIngresoConciliar.Text = "Remito para Ajuste de Stock"
        Me.btnRemitoIngresoConciliar.Visible = False
        '
        'btnRemitoIngresoNFU
        '
        Me.btnRemitoIngresoNFU.Image = CType(resources.GetObject("btnRemitoIngresoNFU.Image"), System.Drawing.Image)
        Me.btnRemitoIngresoNFU.Name = "btnRemitoIngresoNFU"
        Me.btnRemitoIngresoNFU.Size = New System.Drawing.Size(222, 22)
        Me.btnRemitoIngresoNFU.Text = "Remito Ingreso NFU"
        '
        'gbxRangoDesdeHasta
        '
        Me.gbxRangoDesdeHasta.Controls.Add(Me.txtNumero)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblNumero)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.cbxSucursales)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.cbxRemitosAnulados)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.cbxTipoRemito)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblFechaHasta)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.dtpHasta)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.dtpDesde)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblFechaDesde)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.btnBuscarRemitos)
        Me.gbxRangoDesdeHasta.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.gbxRangoDesdeHasta.Location = New System.Drawing.Point(6, 0)
        Me.gbxRangoDesdeHasta.Name = "gbxRangoDesdeHasta"
        Me.gbxRangoDesdeHasta.Size = New System.Drawing.Size(858, 41)
        Me.gbxRangoDesdeHasta.TabIndex = 0
        Me.gbxRangoDesdeHasta.TabStop = False
        Me.gbxRangoDesdeHasta.Text = "Buscar"
        '
        'txtNumero
        '
        Me.txtNumero.Location = New System.Drawing.Point(630, 12)
        Me.txtNumero.Name = "txtNumero"
        Me.txtNumero.Size = New System.Drawing.Size(116, 21)
        Me.txtNumero.TabIndex = 183
        '
        'lblNumero
        '
        Me.lblNumero.AutoSize = True
        Me.lblNumero.ForeColor = System.Drawing.Color.Black
        Me.lblNumero.Location = New System.Drawing.Point(572, 16)
        Me.lblNumero.Name = "lblNumero"
        Me.lblNumero.Size = New System.Drawing.Size(57, 13)
        Me.lblNumero.TabIndex = 182
        Me.lblNumero.Text = "Numero:"
        '
        'cbxSucursales
        '
        Me.cbxSucursales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSucursales.DropDownWidth = 200
        Me.cbxSucursales.FormattingEnabled = True
        Me.cbxSucursales.Location = New System.Drawing.Point(419, 12)
        Me.cbxSucursales.Name = "cbxSucursales"
        Me.cbxSucursales.Size = New System.Drawing.Size(148, 21)
        Me.cbxSucursales.TabIndex = 181
        '
        'cbxRemitosAnulados
        '
        Me.cbxRemitosAnulados.AutoSize = True
        Me.cbxRemitosAnulados.Location = New System.Drawing.Point(749, 14)
        Me.cbxRemitosAnulados.Name = "cbxRemitosAnulados"
        Me.cbxRemitosAnulados.Size = New System.Drawing.Size(78, 17)
        Me.cbxRemitosAnulados.TabIndex = 3
        Me.cbxRemitosAnulados.Text = "Anulados"
        Me.cbxRemitosAnulados.UseVisualStyleBackColor = True
        '
        'cbxTipoRemito
        '
        Me.cbxTipoRemito.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoRemito.FormattingEnabled = True
        Me.cbxTipoRemito.Items.AddRange(New Object() {"de INGRESO", "de EGRESO"})
        Me.cbxTipoRemito.Location = New System.Drawing.Point(284, 12)
        Me.cbxTipoRemito.Name = "cbxTipoRemito"
        Me.cbxTipoRemito.Size = New System.Drawing.Size(130, 21)
        Me.cbxTipoRemito.TabIndex = 179
        '
        'lblFechaHasta
        '
        Me.lblFechaHasta.AutoSize = True
        Me.lblFechaHasta.ForeColor = System.Drawing.Color.Black
        Me.lblFechaHasta.Location = New System.Drawing.Point(145, 16)
        Me.lblFechaHasta.Name = "lblFechaHasta"
        Me.lblFechaHasta.Size = New System.Drawing.Size(39, 13)
        Me.lblFechaHasta.TabIndex = 178
        Me.lblFechaHasta.Text = "Hasta"
        '
        'dtpHasta
        '
        Me.dtpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpHasta.Location = New System.Drawing.Point(190, 12)
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Size = New System.Drawing.Size(88, 21)
        Me.dtpHasta.TabIndex = 177
        '
        'dtpDesde
        '
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDesde.Location = New System.Drawing.Point(50, 12)
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Size = New System.Drawing.Size(90, 21)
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
        'btnBuscarRemitos
        '
        Me.btnBuscarRemitos.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarRemitos.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarRemitos.Image = CType(resources.GetObject("btnBuscarRemitos.Image"), System.Drawing.Image)
        Me.btnBuscarRemitos.Location = New System.Drawing.Point(834, 10)
        Me.btnBuscarRemitos.Name = "btnBuscarRemitos"
        Me.btnBuscarRemitos.Size = New System.Drawing.Size(25, 25)
        Me.btnBuscarRemitos.TabIndex = 174
        Me.btnBuscarRemitos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnBuscarRemitos, "Presione F3 para buscar entre los comprobantes ya cargados.")
        Me.btnBuscarRemitos.UseVisualStyleBackColor = True
        '
        'tbcRemitos
        '
        Me.tbcRemitos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcRemitos.Controls.Add(Me.tbpRemitos)
        Me.tbcRemitos.Location = New System.Drawing.Point(2, 3)
        Me.tbcRemitos.MinimumSize = New System.Drawing.Size(778, 456)
        Me.tbcRemitos.Name = "tbcRemitos"
        Me.tbcRemitos.SelectedIndex = 0
        Me.tbcRemitos.Size = New System.Drawing.Size(988, 536)
        Me.tbcRemitos.TabIndex = 0
        '
        'ToolTip1
        '
        Me.ToolTip1.Tag = ""
        Me.ToolTip1.ToolTipTitle = "Buscar en Comprobantes"
        '
        'btnSeguirCargandoRemito
        '
        Me.btnSeguirCargandoRemito.Image = CType(resources.GetObject("btnSeguirCargandoRemito.Image"), System.Drawing.Image)
        Me.btnSeguirCargandoRemito.Name = "btnSeguirCargandoRemito"
        Me.btnSeguirCargandoRemito.Size = New System.Drawing.Size(258, 26)
        Me.btnSeguirCargandoRemito.Text = "Seguir Cargando Remito"
        '
        'FrmRemitosProveedor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(991, 542)
        Me.Controls.Add(Me.tbcRemitos)
        Me.KeyPreview = True
        Me.Name = "FrmRemitosProveedor"
        Me.Text = "Gestión Remitos de Proveedor"
        Me.tbpRemitos.ResumeLayout(False)
        Me.tbpRemitos.PerformLayout()
        Me.SplitContainerUno.Panel1.ResumeLayout(False)
        Me.SplitContainerUno.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerUno, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerUno.ResumeLayout(False)
        Me.gbxComprobantes.ResumeLayout(False)
        CType(Me.dgvRemitos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsRemito.ResumeLayout(False)
        Me.gbxDetalle.ResumeLayout(False)
        Me.spcDcha.Panel1.ResumeLayout(False)
        Me.spcDcha.Panel1.PerformLayout()
        Me.spcDcha.Panel2.ResumeLayout(False)
        CType(Me.spcDcha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcDcha.ResumeLayout(False)
        Me.splDetalleRemito.Panel1.ResumeLayout(False)
        Me.splDetalleRemito.Panel2.ResumeLayout(False)
        CType(Me.splDetalleRemito, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splDetalleRemito.ResumeLayout(False)
        CType(Me.dgvRemitoLineaAgrupado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsRemitoLinea.ResumeLayout(False)
        CType(Me.dgvRemitoMovimiento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripUno.ResumeLayout(False)
        Me.ToolStripUno.PerformLayout()
        Me.gbxRangoDesdeHasta.ResumeLayout(False)
        Me.gbxRangoDesdeHasta.PerformLayout()
        Me.tbcRemitos.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainerUno As System.Windows.Forms.SplitContainer
    Friend WithEvents gbxRangoDesdeHasta As System.Windows.Forms.GroupBox
    Friend WithEvents dgvRemitos As System.Windows.Forms.DataGridView
    Friend WithEvents gbxComprobantes As System.Windows.Forms.GroupBox
    Friend WithEvents lblFechaHasta As System.Windows.Forms.Label
    Friend WithEvents dtpHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblFechaDesde As System.Windows.Forms.Label
    Friend WithEvents btnBuscarRemitos As System.Windows.Forms.Button
    Public WithEvents tbpRemitos As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripUno As System.Windows.Forms.ToolStrip
    Friend WithEvents tsddBtnAgregar As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents gbxDetalle As System.Windows.Forms.GroupBox
    Friend WithEvents dgvRemitoLineaAgrupado As System.Windows.Forms.DataGridView
    Friend WithEvents cmsRemito As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnRemitoIngreso As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGenerarFactura As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGenerarFacturaPrueba As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAnularRemito As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRemitoEgreso As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbxRemitosAnulados As System.Windows.Forms.CheckBox
    Friend WithEvents cbxTipoRemito As System.Windows.Forms.ComboBox
    Friend WithEvents tssSeparadorRemIngConc As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnRemitoIngresoConciliar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnRemNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRemReimprimir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cbxSucursales As System.Windows.Forms.ComboBox
    Friend WithEvents btnModificarRemito As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents tbcRemitos As System.Windows.Forms.TabControl
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnReingresarProductos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRemNCPrueba As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkAgruparPorProducto As System.Windows.Forms.CheckBox
    Friend WithEvents btnModificarObservaciones As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtNumero As System.Windows.Forms.TextBox
    Friend WithEvents lblNumero As System.Windows.Forms.Label
    Public WithEvents GridFinder1 As modTesoreria.GridFinder
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents spcDcha As System.Windows.Forms.SplitContainer
    Friend WithEvents splDetalleRemito As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvRemitoMovimiento As System.Windows.Forms.DataGridView
    Friend WithEvents colProdStockID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMovimientoCodigoBarra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnSimpleCommerce As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnVerVencimientos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsRemitoLinea As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnVerVencimientosRL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnExcluirDelControlDeFactPend As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colNroOrden As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cantidadDetalleCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCodigo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCodProd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCodProvCatalogo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescripcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroFactura As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPendFact As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnRemitoIngresoNFU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnEnviarPorMail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents numeroRemitoCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fechaRemitoCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents descripcionRemitoCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents importeRemitoCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents depositoRemitoCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents sucursalRemitoCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUsuario As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colObservaciones As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colExcluirControl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnSeguirCargandoRemito As System.Windows.Forms.ToolStripMenuItem
End Class
