<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProductosComprados
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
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
        Me.tbpFacturas = New System.Windows.Forms.TabPage()
        Me.pnlBuscar = New System.Windows.Forms.Panel()
        Me.gbxRangoDesdeHasta = New System.Windows.Forms.GroupBox()
        Me.txtcod_Bar = New System.Windows.Forms.TextBox()
        Me.lblCodBar = New System.Windows.Forms.Label()
        Me.lblFechaHasta = New System.Windows.Forms.Label()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.lblFechaDesde = New System.Windows.Forms.Label()
        Me.btnBuscarFacturas = New System.Windows.Forms.Button()
        Me.splPrincipal = New System.Windows.Forms.SplitContainer()
        Me.gbxComprobantes = New System.Windows.Forms.GroupBox()
        Me.dgvFacturas = New System.Windows.Forms.DataGridView()
        Me.cmsFactura = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.VerDetalleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxLineaFactura = New System.Windows.Forms.GroupBox()
        Me.GridFinder1 = New modTesoreria.GridFinder()
        Me.dgvFacturaLinea = New System.Windows.Forms.DataGridView()
        Me.colCantidadLineas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPeriodo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBonif = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSubtotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroRemito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantidadPendienteRL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRemitosRecibidos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProductoId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsFacturaLinea = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnModificarConcepto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarCentroCosto = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbcComprados = New System.Windows.Forms.TabControl()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.colFecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumeroFact = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProveedor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProdCostoMonedaCarga = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProductoCosto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegistro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProductoDesc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbpFacturas.SuspendLayout()
        Me.pnlBuscar.SuspendLayout()
        Me.gbxRangoDesdeHasta.SuspendLayout()
        CType(Me.splPrincipal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splPrincipal.Panel1.SuspendLayout()
        Me.splPrincipal.Panel2.SuspendLayout()
        Me.splPrincipal.SuspendLayout()
        Me.gbxComprobantes.SuspendLayout()
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsFactura.SuspendLayout()
        Me.gbxLineaFactura.SuspendLayout()
        CType(Me.dgvFacturaLinea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsFacturaLinea.SuspendLayout()
        Me.tbcComprados.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbpFacturas
        '
        Me.tbpFacturas.Controls.Add(Me.pnlBuscar)
        Me.tbpFacturas.Controls.Add(Me.splPrincipal)
        Me.tbpFacturas.Location = New System.Drawing.Point(4, 22)
        Me.tbpFacturas.Name = "tbpFacturas"
        Me.tbpFacturas.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpFacturas.Size = New System.Drawing.Size(797, 430)
        Me.tbpFacturas.TabIndex = 0
        Me.tbpFacturas.Text = "Producto Comprado"
        Me.tbpFacturas.UseVisualStyleBackColor = True
        '
        'pnlBuscar
        '
        Me.pnlBuscar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBuscar.Controls.Add(Me.gbxRangoDesdeHasta)
        Me.pnlBuscar.Location = New System.Drawing.Point(6, 3)
        Me.pnlBuscar.Name = "pnlBuscar"
        Me.pnlBuscar.Size = New System.Drawing.Size(785, 46)
        Me.pnlBuscar.TabIndex = 1
        '
        'gbxRangoDesdeHasta
        '
        Me.gbxRangoDesdeHasta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.txtcod_Bar)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblCodBar)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblFechaHasta)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.dtpHasta)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.dtpDesde)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.lblFechaDesde)
        Me.gbxRangoDesdeHasta.Controls.Add(Me.btnBuscarFacturas)
        Me.gbxRangoDesdeHasta.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.gbxRangoDesdeHasta.Location = New System.Drawing.Point(3, 0)
        Me.gbxRangoDesdeHasta.Name = "gbxRangoDesdeHasta"
        Me.gbxRangoDesdeHasta.Size = New System.Drawing.Size(779, 40)
        Me.gbxRangoDesdeHasta.TabIndex = 0
        Me.gbxRangoDesdeHasta.TabStop = False
        Me.gbxRangoDesdeHasta.Text = "Buscar"
        '
        'txtcod_Bar
        '
        Me.txtcod_Bar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtcod_Bar.Font = New System.Drawing.Font("Verdana", 9.5!)
        Me.txtcod_Bar.Location = New System.Drawing.Point(543, 12)
        Me.txtcod_Bar.Name = "txtcod_Bar"
        Me.txtcod_Bar.Size = New System.Drawing.Size(200, 23)
        Me.txtcod_Bar.TabIndex = 185
        '
        'lblCodBar
        '
        Me.lblCodBar.AutoSize = True
        Me.lblCodBar.ForeColor = System.Drawing.Color.Black
        Me.lblCodBar.Location = New System.Drawing.Point(474, 17)
        Me.lblCodBar.Name = "lblCodBar"
        Me.lblCodBar.Size = New System.Drawing.Size(62, 13)
        Me.lblCodBar.TabIndex = 184
        Me.lblCodBar.Text = "Producto:"
        '
        'lblFechaHasta
        '
        Me.lblFechaHasta.AutoSize = True
        Me.lblFechaHasta.ForeColor = System.Drawing.Color.Black
        Me.lblFechaHasta.Location = New System.Drawing.Point(141, 17)
        Me.lblFechaHasta.Name = "lblFechaHasta"
        Me.lblFechaHasta.Size = New System.Drawing.Size(39, 13)
        Me.lblFechaHasta.TabIndex = 178
        Me.lblFechaHasta.Text = "Hasta"
        '
        'dtpHasta
        '
        Me.dtpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpHasta.Location = New System.Drawing.Point(186, 12)
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Size = New System.Drawing.Size(85, 21)
        Me.dtpHasta.TabIndex = 177
        '
        'dtpDesde
        '
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDesde.Location = New System.Drawing.Point(50, 12)
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Size = New System.Drawing.Size(85, 21)
        Me.dtpDesde.TabIndex = 175
        '
        'lblFechaDesde
        '
        Me.lblFechaDesde.AutoSize = True
        Me.lblFechaDesde.ForeColor = System.Drawing.Color.Black
        Me.lblFechaDesde.Location = New System.Drawing.Point(1, 17)
        Me.lblFechaDesde.Name = "lblFechaDesde"
        Me.lblFechaDesde.Size = New System.Drawing.Size(43, 13)
        Me.lblFechaDesde.TabIndex = 176
        Me.lblFechaDesde.Text = "Desde"
        '
        'btnBuscarFacturas
        '
        Me.btnBuscarFacturas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBuscarFacturas.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarFacturas.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarFacturas.Image = Global.modCompras.My.Resources.Resources.buscar
        Me.btnBuscarFacturas.Location = New System.Drawing.Point(749, 11)
        Me.btnBuscarFacturas.Name = "btnBuscarFacturas"
        Me.btnBuscarFacturas.Size = New System.Drawing.Size(25, 25)
        Me.btnBuscarFacturas.TabIndex = 174
        Me.btnBuscarFacturas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnBuscarFacturas, "Presione F3 para buscar entre los comprobantes ya cargados.")
        Me.btnBuscarFacturas.UseVisualStyleBackColor = True
        '
        'splPrincipal
        '
        Me.splPrincipal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splPrincipal.Location = New System.Drawing.Point(6, 49)
        Me.splPrincipal.Name = "splPrincipal"
        '
        'splPrincipal.Panel1
        '
        Me.splPrincipal.Panel1.Controls.Add(Me.gbxComprobantes)
        '
        'splPrincipal.Panel2
        '
        Me.splPrincipal.Panel2.Controls.Add(Me.gbxLineaFactura)
        Me.splPrincipal.Size = New System.Drawing.Size(785, 375)
        Me.splPrincipal.SplitterDistance = 527
        Me.splPrincipal.TabIndex = 0
        '
        'gbxComprobantes
        '
        Me.gbxComprobantes.Controls.Add(Me.dgvFacturas)
        Me.gbxComprobantes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxComprobantes.Location = New System.Drawing.Point(0, 0)
        Me.gbxComprobantes.Name = "gbxComprobantes"
        Me.gbxComprobantes.Size = New System.Drawing.Size(527, 375)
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
        Me.dgvFacturas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFecha, Me.colNumeroFact, Me.colProveedor, Me.colProdCostoMonedaCarga, Me.colProductoCosto, Me.colRegistro, Me.colProductoDesc})
        Me.dgvFacturas.ContextMenuStrip = Me.cmsFactura
        Me.dgvFacturas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFacturas.Location = New System.Drawing.Point(3, 16)
        Me.dgvFacturas.Name = "dgvFacturas"
        Me.dgvFacturas.ReadOnly = True
        Me.dgvFacturas.RowHeadersVisible = False
        Me.dgvFacturas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFacturas.Size = New System.Drawing.Size(521, 356)
        Me.dgvFacturas.TabIndex = 0
        '
        'cmsFactura
        '
        Me.cmsFactura.Enabled = False
        Me.cmsFactura.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.cmsFactura.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerDetalleToolStripMenuItem})
        Me.cmsFactura.Name = "cmsFactura"
        Me.cmsFactura.Size = New System.Drawing.Size(129, 26)
        '
        'VerDetalleToolStripMenuItem
        '
        Me.VerDetalleToolStripMenuItem.Enabled = False
        Me.VerDetalleToolStripMenuItem.Name = "VerDetalleToolStripMenuItem"
        Me.VerDetalleToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.VerDetalleToolStripMenuItem.Text = "Ver detalle"
        '
        'gbxLineaFactura
        '
        Me.gbxLineaFactura.Controls.Add(Me.GridFinder1)
        Me.gbxLineaFactura.Controls.Add(Me.dgvFacturaLinea)
        Me.gbxLineaFactura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxLineaFactura.Location = New System.Drawing.Point(0, 0)
        Me.gbxLineaFactura.Name = "gbxLineaFactura"
        Me.gbxLineaFactura.Size = New System.Drawing.Size(254, 375)
        Me.gbxLineaFactura.TabIndex = 1
        Me.gbxLineaFactura.TabStop = False
        Me.gbxLineaFactura.Text = "Detalle"
        '
        'GridFinder1
        '
        Me.GridFinder1.Location = New System.Drawing.Point(6, 0)
        Me.GridFinder1.Name = "GridFinder1"
        Me.GridFinder1.Size = New System.Drawing.Size(342, 73)
        Me.GridFinder1.TabIndex = 185
        '
        'dgvFacturaLinea
        '
        Me.dgvFacturaLinea.AllowUserToAddRows = False
        Me.dgvFacturaLinea.AllowUserToDeleteRows = False
        Me.dgvFacturaLinea.AllowUserToOrderColumns = True
        Me.dgvFacturaLinea.AllowUserToResizeRows = False
        Me.dgvFacturaLinea.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFacturaLinea.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturaLinea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCantidadLineas, Me.colCod, Me.colDescripcion, Me.colPrecio, Me.colPeriodo, Me.colBonif, Me.colIva, Me.colSubtotal, Me.colNroRemito, Me.colCantidadPendienteRL, Me.colRemitosRecibidos, Me.colProductoId})
        Me.dgvFacturaLinea.ContextMenuStrip = Me.cmsFacturaLinea
        Me.dgvFacturaLinea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFacturaLinea.Location = New System.Drawing.Point(3, 16)
        Me.dgvFacturaLinea.Name = "dgvFacturaLinea"
        Me.dgvFacturaLinea.ReadOnly = True
        Me.dgvFacturaLinea.RowHeadersVisible = False
        Me.dgvFacturaLinea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFacturaLinea.Size = New System.Drawing.Size(248, 356)
        Me.dgvFacturaLinea.TabIndex = 0
        '
        'colCantidadLineas
        '
        Me.colCantidadLineas.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCantidadLineas.DataPropertyName = "cantidad"
        DataGridViewCellStyle1.Format = "N0"
        DataGridViewCellStyle1.NullValue = "0"
        Me.colCantidadLineas.DefaultCellStyle = DataGridViewCellStyle1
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
        DataGridViewCellStyle2.Format = "C2"
        DataGridViewCellStyle2.NullValue = "0"
        Me.colPrecio.DefaultCellStyle = DataGridViewCellStyle2
        Me.colPrecio.HeaderText = "Precio"
        Me.colPrecio.Name = "colPrecio"
        Me.colPrecio.ReadOnly = True
        Me.colPrecio.ToolTipText = "Precio sin I.V.A."
        Me.colPrecio.Width = 62
        '
        'colPeriodo
        '
        Me.colPeriodo.DataPropertyName = "v_Vencimiento"
        Me.colPeriodo.HeaderText = "Periodo"
        Me.colPeriodo.Name = "colPeriodo"
        Me.colPeriodo.ReadOnly = True
        '
        'colBonif
        '
        Me.colBonif.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colBonif.DataPropertyName = "v_BonificacionSinIva"
        DataGridViewCellStyle3.Format = "C2"
        DataGridViewCellStyle3.NullValue = "0"
        Me.colBonif.DefaultCellStyle = DataGridViewCellStyle3
        Me.colBonif.HeaderText = "Bonif."
        Me.colBonif.Name = "colBonif"
        Me.colBonif.ReadOnly = True
        Me.colBonif.ToolTipText = "Bonificación sin I.V.A."
        Me.colBonif.Width = 59
        '
        'colIva
        '
        Me.colIva.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colIva.DataPropertyName = "iva"
        DataGridViewCellStyle4.Format = "C2"
        DataGridViewCellStyle4.NullValue = "0"
        Me.colIva.DefaultCellStyle = DataGridViewCellStyle4
        Me.colIva.HeaderText = "I.V.A."
        Me.colIva.Name = "colIva"
        Me.colIva.ReadOnly = True
        Me.colIva.Width = 58
        '
        'colSubtotal
        '
        Me.colSubtotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colSubtotal.DataPropertyName = "v_SubtotalBruto"
        DataGridViewCellStyle5.Format = "C2"
        DataGridViewCellStyle5.NullValue = "0"
        Me.colSubtotal.DefaultCellStyle = DataGridViewCellStyle5
        Me.colSubtotal.HeaderText = "Sub Total"
        Me.colSubtotal.Name = "colSubtotal"
        Me.colSubtotal.ReadOnly = True
        Me.colSubtotal.Width = 78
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
        '
        'colCantidadPendienteRL
        '
        Me.colCantidadPendienteRL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCantidadPendienteRL.DataPropertyName = "v_CantidadPendienteRemitoLinea"
        Me.colCantidadPendienteRL.HeaderText = "Pend.Rem."
        Me.colCantidadPendienteRL.Name = "colCantidadPendienteRL"
        Me.colCantidadPendienteRL.ReadOnly = True
        Me.colCantidadPendienteRL.Visible = False
        '
        'colRemitosRecibidos
        '
        Me.colRemitosRecibidos.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colRemitosRecibidos.DataPropertyName = "v_RemitosNros"
        Me.colRemitosRecibidos.HeaderText = "Nro.Remitos"
        Me.colRemitosRecibidos.Name = "colRemitosRecibidos"
        Me.colRemitosRecibidos.ReadOnly = True
        Me.colRemitosRecibidos.ToolTipText = "Indica los nros. de Remito con los que efectivamente se recibio."
        Me.colRemitosRecibidos.Visible = False
        '
        'colProductoId
        '
        Me.colProductoId.DataPropertyName = "id"
        Me.colProductoId.HeaderText = "producto_id"
        Me.colProductoId.Name = "colProductoId"
        Me.colProductoId.ReadOnly = True
        Me.colProductoId.Visible = False
        '
        'cmsFacturaLinea
        '
        Me.cmsFacturaLinea.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.cmsFacturaLinea.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificarConcepto, Me.btnModificarCentroCosto})
        Me.cmsFacturaLinea.Name = "cmsFacturaLinea"
        Me.cmsFacturaLinea.Size = New System.Drawing.Size(215, 48)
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
        'tbcComprados
        '
        Me.tbcComprados.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcComprados.Controls.Add(Me.tbpFacturas)
        Me.tbcComprados.Location = New System.Drawing.Point(2, 3)
        Me.tbcComprados.MinimumSize = New System.Drawing.Size(600, 456)
        Me.tbcComprados.Name = "tbcComprados"
        Me.tbcComprados.SelectedIndex = 0
        Me.tbcComprados.Size = New System.Drawing.Size(805, 456)
        Me.tbcComprados.TabIndex = 0
        '
        'ToolTip1
        '
        Me.ToolTip1.ToolTipTitle = "Buscar en Comprobantes"
        '
        'colFecha
        '
        Me.colFecha.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFecha.DataPropertyName = "v_FacturaFecha"
        DataGridViewCellStyle6.Format = "d"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.colFecha.DefaultCellStyle = DataGridViewCellStyle6
        Me.colFecha.HeaderText = "Fecha"
        Me.colFecha.Name = "colFecha"
        Me.colFecha.ReadOnly = True
        Me.colFecha.Width = 62
        '
        'colNumeroFact
        '
        Me.colNumeroFact.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colNumeroFact.DataPropertyName = "v_FacturaNro"
        Me.colNumeroFact.HeaderText = "Nro."
        Me.colNumeroFact.Name = "colNumeroFact"
        Me.colNumeroFact.ReadOnly = True
        Me.colNumeroFact.ToolTipText = "Nro de Factura"
        Me.colNumeroFact.Width = 52
        '
        'colProveedor
        '
        Me.colProveedor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colProveedor.DataPropertyName = "vProveedor"
        Me.colProveedor.HeaderText = "Proveedor"
        Me.colProveedor.Name = "colProveedor"
        Me.colProveedor.ReadOnly = True
        Me.colProveedor.Width = 81
        '
        'colProdCostoMonedaCarga
        '
        Me.colProdCostoMonedaCarga.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colProdCostoMonedaCarga.DataPropertyName = "vStrPrecioCotizadoSinIva"
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = "0"
        Me.colProdCostoMonedaCarga.DefaultCellStyle = DataGridViewCellStyle7
        Me.colProdCostoMonedaCarga.HeaderText = "Costo"
        Me.colProdCostoMonedaCarga.Name = "colProdCostoMonedaCarga"
        Me.colProdCostoMonedaCarga.ReadOnly = True
        Me.colProdCostoMonedaCarga.Width = 59
        '
        'colProductoCosto
        '
        Me.colProductoCosto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colProductoCosto.DataPropertyName = "precio"
        DataGridViewCellStyle8.Format = "C2"
        DataGridViewCellStyle8.NullValue = "0"
        Me.colProductoCosto.DefaultCellStyle = DataGridViewCellStyle8
        Me.colProductoCosto.HeaderText = "Costo $"
        Me.colProductoCosto.Name = "colProductoCosto"
        Me.colProductoCosto.ReadOnly = True
        Me.colProductoCosto.Width = 68
        '
        'colRegistro
        '
        Me.colRegistro.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colRegistro.DataPropertyName = "cod_bar"
        Me.colRegistro.HeaderText = "Código"
        Me.colRegistro.Name = "colRegistro"
        Me.colRegistro.ReadOnly = True
        Me.colRegistro.ToolTipText = "Codigo de producto"
        Me.colRegistro.Width = 65
        '
        'colProductoDesc
        '
        Me.colProductoDesc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colProductoDesc.DataPropertyName = "descripcion"
        Me.colProductoDesc.HeaderText = "Descripción"
        Me.colProductoDesc.Name = "colProductoDesc"
        Me.colProductoDesc.ReadOnly = True
        Me.colProductoDesc.Width = 88
        '
        'FrmProductosComprados
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(809, 462)
        Me.Controls.Add(Me.tbcComprados)
        Me.KeyPreview = True
        Me.Name = "FrmProductosComprados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Productos Comprados"
        Me.tbpFacturas.ResumeLayout(False)
        Me.pnlBuscar.ResumeLayout(False)
        Me.gbxRangoDesdeHasta.ResumeLayout(False)
        Me.gbxRangoDesdeHasta.PerformLayout()
        Me.splPrincipal.Panel1.ResumeLayout(False)
        Me.splPrincipal.Panel2.ResumeLayout(False)
        CType(Me.splPrincipal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splPrincipal.ResumeLayout(False)
        Me.gbxComprobantes.ResumeLayout(False)
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsFactura.ResumeLayout(False)
        Me.gbxLineaFactura.ResumeLayout(False)
        CType(Me.dgvFacturaLinea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsFacturaLinea.ResumeLayout(False)
        Me.tbcComprados.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
