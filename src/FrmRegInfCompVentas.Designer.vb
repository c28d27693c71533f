<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRegInfCompVentas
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
        Me.gpbBuscarPeriodo = New System.Windows.Forms.GroupBox()
        Me.dtpPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.cbxCredFisComp = New System.Windows.Forms.ComboBox()
        Me.spcPercRet = New System.Windows.Forms.SplitContainer()
        Me.lblProvincia = New System.Windows.Forms.Label()
        Me.cbxProvincia = New System.Windows.Forms.ComboBox()
        Me.lblPercepcionRetencion = New System.Windows.Forms.Label()
        Me.cbxPercepcionesRetenciones = New System.Windows.Forms.ComboBox()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.btnExportar = New System.Windows.Forms.Button()
        Me.chklistPtosVta = New Telerik.WinControls.UI.RadCheckedDropDownList()
        Me.DirectorySearcher1 = New System.DirectoryServices.DirectorySearcher()
        Me.tabAlicuotaVta = New System.Windows.Forms.TabPage()
        Me.dgvAlicuotaVentas = New System.Windows.Forms.DataGridView()
        Me.colv_PrefijoTipoNro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colimporteNeto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.coliva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabCbteVta = New System.Windows.Forms.TabPage()
        Me.dgvComprobantesVentas = New System.Windows.Forms.DataGridView()
        Me.tabAlicuotaCompras = New System.Windows.Forms.TabPage()
        Me.dgvAlicuotasCompras = New System.Windows.Forms.DataGridView()
        Me.colTipoComp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPtoVta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroCompAlicCompra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCdgoDocVendAlicComp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroIdVendAlicComp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpNetGraAlicCOmp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAliIva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpLiq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabCbteCompras = New System.Windows.Forms.TabPage()
        Me.dgvComprobantesCompras = New System.Windows.Forms.DataGridView()
        Me.colFecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPtoVtaCbteCompra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipoCbteCompra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroComp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroDespImp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCdgoDocVend = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroIdVend = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colApeyNomVend = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpTotOper = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpTotConQNIntPNG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpOperEx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpPagCueValAg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpPagCueOtrImpNac = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpPerIngBru = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpPerImpMun = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImpImpInt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCdgoMon = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipoCamb = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantAliIVA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCdgoOper = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCredFisComp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOtrTrib = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCuitEmi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDenomEmi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIVACom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabPrincipal = New System.Windows.Forms.TabControl()
        Me.tabPercepcionesIIBB = New System.Windows.Forms.TabPage()
        Me.dgvPercepcionesIIBB = New System.Windows.Forms.DataGridView()
        Me.colFechaPercepcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompPercepcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCuitPersepcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colClientePercepcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAlicuota = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompAsoPercepcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colObsPercepcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFacturaIdPerc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsPercepciones = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnQuitarPercepcion = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabRetencionesIIBB = New System.Windows.Forms.TabPage()
        Me.dgvRetencionesIIBB = New System.Windows.Forms.DataGridView()
        Me.colFechaRetencion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComprobanteRet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colClienteRetencion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCuitClieRetencion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAlicuotaRetencion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompAsociadoRetencion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colObsRetencion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrdenPagoIdRet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsRetenciones = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnQuitarRetencion = New System.Windows.Forms.ToolStripMenuItem()
        Me.errPercRet = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.colfechaVta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNroFacVta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colv_ApeyNom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colv_cuitOdni = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colv_TotalFactura = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gpbBuscarPeriodo.SuspendLayout()
        CType(Me.spcPercRet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcPercRet.Panel1.SuspendLayout()
        Me.spcPercRet.Panel2.SuspendLayout()
        Me.spcPercRet.SuspendLayout()
        CType(Me.chklistPtosVta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAlicuotaVta.SuspendLayout()
        CType(Me.dgvAlicuotaVentas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCbteVta.SuspendLayout()
        CType(Me.dgvComprobantesVentas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAlicuotaCompras.SuspendLayout()
        CType(Me.dgvAlicuotasCompras, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCbteCompras.SuspendLayout()
        CType(Me.dgvComprobantesCompras, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPrincipal.SuspendLayout()
        Me.tabPercepcionesIIBB.SuspendLayout()
        CType(Me.dgvPercepcionesIIBB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsPercepciones.SuspendLayout()
        Me.tabRetencionesIIBB.SuspendLayout()
        CType(Me.dgvRetencionesIIBB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsRetenciones.SuspendLayout()
        CType(Me.errPercRet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gpbBuscarPeriodo
        '
        Me.gpbBuscarPeriodo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbBuscarPeriodo.Controls.Add(Me.dtpPeriodo)
        Me.gpbBuscarPeriodo.Controls.Add(Me.cbxCredFisComp)
        Me.gpbBuscarPeriodo.Controls.Add(Me.spcPercRet)
        Me.gpbBuscarPeriodo.Controls.Add(Me.btnExportar)
        Me.gpbBuscarPeriodo.Controls.Add(Me.chklistPtosVta)
        Me.gpbBuscarPeriodo.Location = New System.Drawing.Point(4, 3)
        Me.gpbBuscarPeriodo.Name = "gpbBuscarPeriodo"
        Me.gpbBuscarPeriodo.Size = New System.Drawing.Size(818, 51)
        Me.gpbBuscarPeriodo.TabIndex = 10
        Me.gpbBuscarPeriodo.TabStop = False
        Me.gpbBuscarPeriodo.Text = "Período"
        '
        'dtpPeriodo
        '
        Me.dtpPeriodo.CalendarFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpPeriodo.CustomFormat = "MMMM/yyyy"
        Me.dtpPeriodo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpPeriodo.Location = New System.Drawing.Point(8, 18)
        Me.dtpPeriodo.Name = "dtpPeriodo"
        Me.dtpPeriodo.Size = New System.Drawing.Size(122, 22)
        Me.dtpPeriodo.TabIndex = 6
        '
        'cbxCredFisComp
        '
        Me.cbxCredFisComp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxCredFisComp.FormattingEnabled = True
        Me.cbxCredFisComp.Items.AddRange(New Object() {"CredFisComp -> Global", "CredFisComp -> Detallado"})
        Me.cbxCredFisComp.Location = New System.Drawing.Point(136, 17)
        Me.cbxCredFisComp.Name = "cbxCredFisComp"
        Me.cbxCredFisComp.Size = New System.Drawing.Size(161, 23)
        Me.cbxCredFisComp.TabIndex = 193
        '
        'spcPercRet
        '
        Me.spcPercRet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcPercRet.Location = New System.Drawing.Point(309, 9)
        Me.spcPercRet.Name = "spcPercRet"
        '
        'spcPercRet.Panel1
        '
        Me.spcPercRet.Panel1.Controls.Add(Me.lblProvincia)
        Me.spcPercRet.Panel1.Controls.Add(Me.cbxProvincia)
        Me.spcPercRet.Panel1.Controls.Add(Me.lblPercepcionRetencion)
        Me.spcPercRet.Panel1.Controls.Add(Me.cbxPercepcionesRetenciones)
        '
        'spcPercRet.Panel2
        '
        Me.spcPercRet.Panel2.Controls.Add(Me.btnBuscar)
        Me.spcPercRet.Size = New System.Drawing.Size(425, 37)
        Me.spcPercRet.SplitterDistance = 389
        Me.spcPercRet.TabIndex = 6
        Me.spcPercRet.TabStop = False
        '
        'lblProvincia
        '
        Me.lblProvincia.AutoSize = True
        Me.lblProvincia.Location = New System.Drawing.Point(3, 13)
        Me.lblProvincia.Name = "lblProvincia"
        Me.lblProvincia.Size = New System.Drawing.Size(35, 13)
        Me.lblProvincia.TabIndex = 4
        Me.lblProvincia.Text = "Prov.:"
        '
        'cbxProvincia
        '
        Me.cbxProvincia.FormattingEnabled = True
        Me.cbxProvincia.Location = New System.Drawing.Point(39, 9)
        Me.cbxProvincia.Name = "cbxProvincia"
        Me.cbxProvincia.Size = New System.Drawing.Size(128, 21)
        Me.cbxProvincia.TabIndex = 3
        Me.cbxProvincia.Visible = False
        '
        'lblPercepcionRetencion
        '
        Me.lblPercepcionRetencion.AutoSize = True
        Me.lblPercepcionRetencion.Location = New System.Drawing.Point(170, 13)
        Me.lblPercepcionRetencion.Name = "lblPercepcionRetencion"
        Me.lblPercepcionRetencion.Size = New System.Drawing.Size(64, 13)
        Me.lblPercepcionRetencion.TabIndex = 2
        Me.lblPercepcionRetencion.Text = "Percepcion:"
        '
        'cbxPercepcionesRetenciones
        '
        Me.cbxPercepcionesRetenciones.FormattingEnabled = True
        Me.cbxPercepcionesRetenciones.Location = New System.Drawing.Point(234, 9)
        Me.cbxPercepcionesRetenciones.Name = "cbxPercepcionesRetenciones"
        Me.cbxPercepcionesRetenciones.Size = New System.Drawing.Size(144, 21)
        Me.cbxPercepcionesRetenciones.TabIndex = 1
        Me.cbxPercepcionesRetenciones.Visible = False
        '
        'btnBuscar
        '
        Me.btnBuscar.Image = My.Resources.Resources.buscar
        Me.btnBuscar.Location = New System.Drawing.Point(3, 6)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(27, 24)
        Me.btnBuscar.TabIndex = 8
        Me.btnBuscar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'btnExportar
        '
        Me.btnExportar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportar.Enabled = False
        Me.btnExportar.Image = My.Resources.Resources.disk
        Me.btnExportar.Location = New System.Drawing.Point(737, 15)
        Me.btnExportar.Name = "btnExportar"
        Me.btnExportar.Size = New System.Drawing.Size(75, 24)
        Me.btnExportar.TabIndex = 9
        Me.btnExportar.Text = "Exportar"
        Me.btnExportar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExportar.UseVisualStyleBackColor = True
        '
        'chklistPtosVta
        '
        Me.chklistPtosVta.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.chklistPtosVta.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.chklistPtosVta.DropDownMinSize = New System.Drawing.Size(0, 50)
        Me.chklistPtosVta.DropDownSizingMode = Telerik.WinControls.UI.SizingMode.UpDownAndRightBottom
        Me.chklistPtosVta.Location = New System.Drawing.Point(148, 17)
        Me.chklistPtosVta.Name = "chklistPtosVta"
        '
        '
        '
        Me.chklistPtosVta.RootElement.ControlBounds = New System.Drawing.Rectangle(148, 17, 125, 20)
        Me.chklistPtosVta.RootElement.Enabled = True
        Me.chklistPtosVta.RootElement.StretchVertically = True
        Me.chklistPtosVta.ShowCheckAllItems = True
        Me.chklistPtosVta.Size = New System.Drawing.Size(161, 22)
        Me.chklistPtosVta.TabIndex = 192
        Me.chklistPtosVta.Visible = False
        '
        'DirectorySearcher1
        '
        Me.DirectorySearcher1.ClientTimeout = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerPageTimeLimit = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerTimeLimit = System.TimeSpan.Parse("-00:00:01")
        '
        'tabAlicuotaVta
        '
        Me.tabAlicuotaVta.Controls.Add(Me.dgvAlicuotaVentas)
        Me.tabAlicuotaVta.Location = New System.Drawing.Point(4, 22)
        Me.tabAlicuotaVta.Name = "tabAlicuotaVta"
        Me.tabAlicuotaVta.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAlicuotaVta.Size = New System.Drawing.Size(814, 480)
        Me.tabAlicuotaVta.TabIndex = 3
        Me.tabAlicuotaVta.Text = "Alicuotas Ventas"
        Me.tabAlicuotaVta.UseVisualStyleBackColor = True
        '
        'dgvAlicuotaVentas
        '
        Me.dgvAlicuotaVentas.AllowUserToAddRows = False
        Me.dgvAlicuotaVentas.AllowUserToDeleteRows = False
        Me.dgvAlicuotaVentas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvAlicuotaVentas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAlicuotaVentas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colv_PrefijoTipoNro, Me.colimporteNeto, Me.coliva})
        Me.dgvAlicuotaVentas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAlicuotaVentas.Location = New System.Drawing.Point(3, 3)
        Me.dgvAlicuotaVentas.Name = "dgvAlicuotaVentas"
        Me.dgvAlicuotaVentas.ReadOnly = True
        Me.dgvAlicuotaVentas.RowHeadersVisible = False
        Me.dgvAlicuotaVentas.Size = New System.Drawing.Size(808, 474)
        Me.dgvAlicuotaVentas.TabIndex = 4
        '
        'colv_PrefijoTipoNro
        '
        Me.colv_PrefijoTipoNro.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colv_PrefijoTipoNro.DataPropertyName = "v_PrefijoTipoNro"
        Me.colv_PrefijoTipoNro.HeaderText = "Comprobante"
        Me.colv_PrefijoTipoNro.Name = "colv_PrefijoTipoNro"
        Me.colv_PrefijoTipoNro.ReadOnly = True
        Me.colv_PrefijoTipoNro.Width = 95
        '
        'colimporteNeto
        '
        Me.colimporteNeto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colimporteNeto.DataPropertyName = "importeNeto"
        Me.colimporteNeto.HeaderText = "importeNeto"
        Me.colimporteNeto.Name = "colimporteNeto"
        Me.colimporteNeto.ReadOnly = True
        Me.colimporteNeto.Width = 89
        '
        'coliva
        '
        Me.coliva.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.coliva.DataPropertyName = "iva"
        Me.coliva.HeaderText = "iva"
        Me.coliva.Name = "coliva"
        Me.coliva.ReadOnly = True
        Me.coliva.Width = 46
        '
        'tabCbteVta
        '
        Me.tabCbteVta.Controls.Add(Me.dgvComprobantesVentas)
        Me.tabCbteVta.Location = New System.Drawing.Point(4, 22)
        Me.tabCbteVta.Name = "tabCbteVta"
        Me.tabCbteVta.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCbteVta.Size = New System.Drawing.Size(814, 480)
        Me.tabCbteVta.TabIndex = 2
        Me.tabCbteVta.Text = "Comprobantes Ventas"
        Me.tabCbteVta.UseVisualStyleBackColor = True
        '
        'dgvComprobantesVentas
        '
        Me.dgvComprobantesVentas.AllowUserToAddRows = False
        Me.dgvComprobantesVentas.AllowUserToDeleteRows = False
        Me.dgvComprobantesVentas.AllowUserToResizeRows = False
        Me.dgvComprobantesVentas.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvComprobantesVentas.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvComprobantesVentas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvComprobantesVentas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colfechaVta, Me.colNroFacVta, Me.colv_ApeyNom, Me.colv_cuitOdni, Me.colv_TotalFactura})
        Me.dgvComprobantesVentas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvComprobantesVentas.Location = New System.Drawing.Point(3, 3)
        Me.dgvComprobantesVentas.Name = "dgvComprobantesVentas"
        Me.dgvComprobantesVentas.ReadOnly = True
        Me.dgvComprobantesVentas.RowHeadersVisible = False
        Me.dgvComprobantesVentas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvComprobantesVentas.Size = New System.Drawing.Size(808, 474)
        Me.dgvComprobantesVentas.TabIndex = 4
        '
        'tabAlicuotaCompras
        '
        Me.tabAlicuotaCompras.Controls.Add(Me.dgvAlicuotasCompras)
        Me.tabAlicuotaCompras.Location = New System.Drawing.Point(4, 22)
        Me.tabAlicuotaCompras.Name = "tabAlicuotaCompras"
        Me.tabAlicuotaCompras.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAlicuotaCompras.Size = New System.Drawing.Size(814, 480)
        Me.tabAlicuotaCompras.TabIndex = 1
        Me.tabAlicuotaCompras.Text = "Alicuotas Compras"
        Me.tabAlicuotaCompras.UseVisualStyleBackColor = True
        '
        'dgvAlicuotasCompras
        '
        Me.dgvAlicuotasCompras.AllowUserToAddRows = False
        Me.dgvAlicuotasCompras.AllowUserToDeleteRows = False
        Me.dgvAlicuotasCompras.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvAlicuotasCompras.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAlicuotasCompras.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTipoComp, Me.colPtoVta, Me.colNroCompAlicCompra, Me.colCdgoDocVendAlicComp, Me.colNroIdVendAlicComp, Me.colImpNetGraAlicCOmp, Me.colAliIva, Me.colImpLiq})
        Me.dgvAlicuotasCompras.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAlicuotasCompras.Location = New System.Drawing.Point(3, 3)
        Me.dgvAlicuotasCompras.Name = "dgvAlicuotasCompras"
        Me.dgvAlicuotasCompras.ReadOnly = True
        Me.dgvAlicuotasCompras.RowHeadersVisible = False
        Me.dgvAlicuotasCompras.Size = New System.Drawing.Size(808, 474)
        Me.dgvAlicuotasCompras.TabIndex = 0
        '
        'colTipoComp
        '
        Me.colTipoComp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTipoComp.DataPropertyName = "TipoComp"
        Me.colTipoComp.HeaderText = "TipoComp"
        Me.colTipoComp.Name = "colTipoComp"
        Me.colTipoComp.ReadOnly = True
        Me.colTipoComp.Width = 80
        '
        'colPtoVta
        '
        Me.colPtoVta.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPtoVta.DataPropertyName = "PtoVta"
        Me.colPtoVta.HeaderText = "PtoVta"
        Me.colPtoVta.Name = "colPtoVta"
        Me.colPtoVta.ReadOnly = True
        Me.colPtoVta.Width = 64
        '
        'colNroCompAlicCompra
        '
        Me.colNroCompAlicCompra.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colNroCompAlicCompra.DataPropertyName = "NroComp"
        Me.colNroCompAlicCompra.HeaderText = "NroComp"
        Me.colNroCompAlicCompra.Name = "colNroCompAlicCompra"
        Me.colNroCompAlicCompra.ReadOnly = True
        Me.colNroCompAlicCompra.Width = 76
        '
        'colCdgoDocVendAlicComp
        '
        Me.colCdgoDocVendAlicComp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCdgoDocVendAlicComp.DataPropertyName = "CdgoDocVend"
        Me.colCdgoDocVendAlicComp.HeaderText = "CdgoDocVend"
        Me.colCdgoDocVendAlicComp.Name = "colCdgoDocVendAlicComp"
        Me.colCdgoDocVendAlicComp.ReadOnly = True
        Me.colCdgoDocVendAlicComp.Width = 102
        '
        'colNroIdVendAlicComp
        '
        Me.colNroIdVendAlicComp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colNroIdVendAlicComp.DataPropertyName = "NroIdVend"
        Me.colNroIdVendAlicComp.HeaderText = "NroIdVend"
        Me.colNroIdVendAlicComp.Name = "colNroIdVendAlicComp"
        Me.colNroIdVendAlicComp.ReadOnly = True
        Me.colNroIdVendAlicComp.Width = 83
        '
        'colImpNetGraAlicCOmp
        '
        Me.colImpNetGraAlicCOmp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpNetGraAlicCOmp.DataPropertyName = "ImpNetGra"
        Me.colImpNetGraAlicCOmp.HeaderText = "ImpNetGra"
        Me.colImpNetGraAlicCOmp.Name = "colImpNetGraAlicCOmp"
        Me.colImpNetGraAlicCOmp.ReadOnly = True
        Me.colImpNetGraAlicCOmp.Width = 83
        '
        'colAliIva
        '
        Me.colAliIva.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colAliIva.DataPropertyName = "AliIva"
        Me.colAliIva.HeaderText = "AliIva"
        Me.colAliIva.Name = "colAliIva"
        Me.colAliIva.ReadOnly = True
        Me.colAliIva.Width = 58
        '
        'colImpLiq
        '
        Me.colImpLiq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpLiq.DataPropertyName = "ImpLiq"
        Me.colImpLiq.HeaderText = "ImpLiq"
        Me.colImpLiq.Name = "colImpLiq"
        Me.colImpLiq.ReadOnly = True
        Me.colImpLiq.Width = 63
        '
        'tabCbteCompras
        '
        Me.tabCbteCompras.Controls.Add(Me.dgvComprobantesCompras)
        Me.tabCbteCompras.Location = New System.Drawing.Point(4, 22)
        Me.tabCbteCompras.Name = "tabCbteCompras"
        Me.tabCbteCompras.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCbteCompras.Size = New System.Drawing.Size(814, 480)
        Me.tabCbteCompras.TabIndex = 0
        Me.tabCbteCompras.Text = "Comprobantes Compras"
        Me.tabCbteCompras.UseVisualStyleBackColor = True
        '
        'dgvComprobantesCompras
        '
        Me.dgvComprobantesCompras.AllowUserToAddRows = False
        Me.dgvComprobantesCompras.AllowUserToDeleteRows = False
        Me.dgvComprobantesCompras.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvComprobantesCompras.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvComprobantesCompras.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFecha, Me.colPtoVtaCbteCompra, Me.colTipoCbteCompra, Me.colNroComp, Me.colNroDespImp, Me.colCdgoDocVend, Me.colNroIdVend, Me.colApeyNomVend, Me.colImpTotOper, Me.colImpTotConQNIntPNG, Me.colImpOperEx, Me.colImpPagCueValAg, Me.colImpPagCueOtrImpNac, Me.colImpPerIngBru, Me.colImpPerImpMun, Me.colImpImpInt, Me.colCdgoMon, Me.colTipoCamb, Me.colCantAliIVA, Me.colCdgoOper, Me.colCredFisComp, Me.colOtrTrib, Me.colCuitEmi, Me.colDenomEmi, Me.colIVACom})
        Me.dgvComprobantesCompras.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvComprobantesCompras.Location = New System.Drawing.Point(3, 3)
        Me.dgvComprobantesCompras.Name = "dgvComprobantesCompras"
        Me.dgvComprobantesCompras.ReadOnly = True
        Me.dgvComprobantesCompras.RowHeadersVisible = False
        Me.dgvComprobantesCompras.Size = New System.Drawing.Size(808, 474)
        Me.dgvComprobantesCompras.TabIndex = 3
        '
        'colFecha
        '
        Me.colFecha.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFecha.DataPropertyName = "FecComp"
        Me.colFecha.HeaderText = "FecComp"
        Me.colFecha.Name = "colFecha"
        Me.colFecha.ReadOnly = True
        Me.colFecha.Width = 77
        '
        'colPtoVtaCbteCompra
        '
        Me.colPtoVtaCbteCompra.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPtoVtaCbteCompra.DataPropertyName = "PtoVta"
        Me.colPtoVtaCbteCompra.HeaderText = "PtoVta"
        Me.colPtoVtaCbteCompra.Name = "colPtoVtaCbteCompra"
        Me.colPtoVtaCbteCompra.ReadOnly = True
        Me.colPtoVtaCbteCompra.Width = 64
        '
        'colTipoCbteCompra
        '
        Me.colTipoCbteCompra.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTipoCbteCompra.DataPropertyName = "TipoComp"
        Me.colTipoCbteCompra.HeaderText = "TipoComp"
        Me.colTipoCbteCompra.Name = "colTipoCbteCompra"
        Me.colTipoCbteCompra.ReadOnly = True
        Me.colTipoCbteCompra.Width = 80
        '
        'colNroComp
        '
        Me.colNroComp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colNroComp.DataPropertyName = "NroComp"
        Me.colNroComp.HeaderText = "NroComp"
        Me.colNroComp.Name = "colNroComp"
        Me.colNroComp.ReadOnly = True
        Me.colNroComp.Width = 76
        '
        'colNroDespImp
        '
        Me.colNroDespImp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.colNroDespImp.HeaderText = "NroDespImp"
        Me.colNroDespImp.Name = "colNroDespImp"
        Me.colNroDespImp.ReadOnly = True
        Me.colNroDespImp.Width = 5
        '
        'colCdgoDocVend
        '
        Me.colCdgoDocVend.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCdgoDocVend.DataPropertyName = "CdgoDocVend"
        Me.colCdgoDocVend.HeaderText = "CdgoDocVend"
        Me.colCdgoDocVend.Name = "colCdgoDocVend"
        Me.colCdgoDocVend.ReadOnly = True
        Me.colCdgoDocVend.Width = 102
        '
        'colNroIdVend
        '
        Me.colNroIdVend.DataPropertyName = "NroIdVend"
        Me.colNroIdVend.HeaderText = "NroIdVend"
        Me.colNroIdVend.Name = "colNroIdVend"
        Me.colNroIdVend.ReadOnly = True
        '
        'colApeyNomVend
        '
        Me.colApeyNomVend.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colApeyNomVend.DataPropertyName = "ApeyNomVend"
        Me.colApeyNomVend.HeaderText = "ApeyNomVend"
        Me.colApeyNomVend.Name = "colApeyNomVend"
        Me.colApeyNomVend.ReadOnly = True
        Me.colApeyNomVend.Width = 103
        '
        'colImpTotOper
        '
        Me.colImpTotOper.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpTotOper.DataPropertyName = "ImpTotOper"
        Me.colImpTotOper.HeaderText = "ImpTotOper"
        Me.colImpTotOper.Name = "colImpTotOper"
        Me.colImpTotOper.ReadOnly = True
        Me.colImpTotOper.Width = 88
        '
        'colImpTotConQNIntPNG
        '
        Me.colImpTotConQNIntPNG.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpTotConQNIntPNG.DataPropertyName = "ImpTotConQNIntPNG"
        Me.colImpTotConQNIntPNG.HeaderText = "ImpTotConQNIntPNG"
        Me.colImpTotConQNIntPNG.Name = "colImpTotConQNIntPNG"
        Me.colImpTotConQNIntPNG.ReadOnly = True
        Me.colImpTotConQNIntPNG.Width = 135
        '
        'colImpOperEx
        '
        Me.colImpOperEx.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpOperEx.DataPropertyName = "ImpOperEx"
        Me.colImpOperEx.HeaderText = "ImpOperEx"
        Me.colImpOperEx.Name = "colImpOperEx"
        Me.colImpOperEx.ReadOnly = True
        Me.colImpOperEx.Width = 84
        '
        'colImpPagCueValAg
        '
        Me.colImpPagCueValAg.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpPagCueValAg.DataPropertyName = "ImpPagCueValAg"
        Me.colImpPagCueValAg.HeaderText = "ImpPagCueValAg"
        Me.colImpPagCueValAg.Name = "colImpPagCueValAg"
        Me.colImpPagCueValAg.ReadOnly = True
        Me.colImpPagCueValAg.Width = 115
        '
        'colImpPagCueOtrImpNac
        '
        Me.colImpPagCueOtrImpNac.DataPropertyName = "ImpPagCueOtrImpNac"
        Me.colImpPagCueOtrImpNac.HeaderText = "ImpPagCueOtrImpNac"
        Me.colImpPagCueOtrImpNac.Name = "colImpPagCueOtrImpNac"
        Me.colImpPagCueOtrImpNac.ReadOnly = True
        '
        'colImpPerIngBru
        '
        Me.colImpPerIngBru.DataPropertyName = "ImpPerIngBru"
        Me.colImpPerIngBru.HeaderText = "ImpPerIngBru"
        Me.colImpPerIngBru.Name = "colImpPerIngBru"
        Me.colImpPerIngBru.ReadOnly = True
        '
        'colImpPerImpMun
        '
        Me.colImpPerImpMun.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpPerImpMun.DataPropertyName = "ImpPerImpMun"
        Me.colImpPerImpMun.HeaderText = "ImpPerImpMun"
        Me.colImpPerImpMun.Name = "colImpPerImpMun"
        Me.colImpPerImpMun.ReadOnly = True
        Me.colImpPerImpMun.Width = 103
        '
        'colImpImpInt
        '
        Me.colImpImpInt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImpImpInt.DataPropertyName = "ImpImpInt"
        Me.colImpImpInt.HeaderText = "ImpImpInt"
        Me.colImpImpInt.Name = "colImpImpInt"
        Me.colImpImpInt.ReadOnly = True
        Me.colImpImpInt.Width = 78
        '
        'colCdgoMon
        '
        Me.colCdgoMon.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCdgoMon.DataPropertyName = "CdgoMon"
        Me.colCdgoMon.HeaderText = "CdgoMon"
        Me.colCdgoMon.Name = "colCdgoMon"
        Me.colCdgoMon.ReadOnly = True
        Me.colCdgoMon.Width = 78
        '
        'colTipoCamb
        '
        Me.colTipoCamb.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTipoCamb.DataPropertyName = "TipoCamb"
        Me.colTipoCamb.HeaderText = "TipoCamb"
        Me.colTipoCamb.Name = "colTipoCamb"
        Me.colTipoCamb.ReadOnly = True
        Me.colTipoCamb.Width = 80
        '
        'colCantAliIVA
        '
        Me.colCantAliIVA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCantAliIVA.DataPropertyName = "CantAliIVA"
        Me.colCantAliIVA.HeaderText = "CantAliIVA"
        Me.colCantAliIVA.Name = "colCantAliIVA"
        Me.colCantAliIVA.ReadOnly = True
        Me.colCantAliIVA.Width = 82
        '
        'colCdgoOper
        '
        Me.colCdgoOper.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCdgoOper.DataPropertyName = "CdgoOper"
        Me.colCdgoOper.HeaderText = "CdgoOper"
        Me.colCdgoOper.Name = "colCdgoOper"
        Me.colCdgoOper.ReadOnly = True
        Me.colCdgoOper.Width = 80
        '
        'colCredFisComp
        '
        Me.colCredFisComp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCredFisComp.DataPropertyName = "CredFisComp"
        Me.colCredFisComp.HeaderText = "CredFisComp"
        Me.colCredFisComp.Name = "colCredFisComp"
        Me.colCredFisComp.ReadOnly = True
        Me.colCredFisComp.Width = 94
        '
        'colOtrTrib
        '
        Me.colOtrTrib.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colOtrTrib.DataPropertyName = "OtrTrib"
        Me.colOtrTrib.HeaderText = "OtrTrib"
        Me.colOtrTrib.Name = "colOtrTrib"
        Me.colOtrTrib.ReadOnly = True
        Me.colOtrTrib.Width = 64
        '
        'colCuitEmi
        '
        Me.colCuitEmi.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCuitEmi.DataPropertyName = "CuitEmi"
        Me.colCuitEmi.HeaderText = "CuitEmi"
        Me.colCuitEmi.Name = "colCuitEmi"
        Me.colCuitEmi.ReadOnly = True
        Me.colCuitEmi.Width = 67
        '
        'colDenomEmi
        '
        Me.colDenomEmi.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colDenomEmi.DataPropertyName = "DenomEmi"
        Me.colDenomEmi.HeaderText = "DenomEmi"
        Me.colDenomEmi.Name = "colDenomEmi"
        Me.colDenomEmi.ReadOnly = True
        Me.colDenomEmi.Width = 83
        '
        'colIVACom
        '
        Me.colIVACom.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colIVACom.DataPropertyName = "IVACom"
        Me.colIVACom.HeaderText = "IVACom"
        Me.colIVACom.Name = "colIVACom"
        Me.colIVACom.ReadOnly = True
        Me.colIVACom.Width = 70
        '
        'tabPrincipal
        '
        Me.tabPrincipal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabPrincipal.Controls.Add(Me.tabCbteCompras)
        Me.tabPrincipal.Controls.Add(Me.tabAlicuotaCompras)
        Me.tabPrincipal.Controls.Add(Me.tabCbteVta)
        Me.tabPrincipal.Controls.Add(Me.tabAlicuotaVta)
        Me.tabPrincipal.Controls.Add(Me.tabPercepcionesIIBB)
        Me.tabPrincipal.Controls.Add(Me.tabRetencionesIIBB)
        Me.tabPrincipal.Location = New System.Drawing.Point(4, 54)
        Me.tabPrincipal.Name = "tabPrincipal"
        Me.tabPrincipal.SelectedIndex = 0
        Me.tabPrincipal.Size = New System.Drawing.Size(822, 506)
        Me.tabPrincipal.TabIndex = 2
        '
        'tabPercepcionesIIBB
        '
        Me.tabPercepcionesIIBB.Controls.Add(Me.dgvPercepcionesIIBB)
        Me.tabPercepcionesIIBB.Location = New System.Drawing.Point(4, 22)
        Me.tabPercepcionesIIBB.Name = "tabPercepcionesIIBB"
        Me.tabPercepcionesIIBB.Size = New System.Drawing.Size(814, 480)
        Me.tabPercepcionesIIBB.TabIndex = 5
        Me.tabPercepcionesIIBB.Text = "Percepciones IIBB"
        Me.tabPercepcionesIIBB.UseVisualStyleBackColor = True
        '
        'dgvPercepcionesIIBB
        '
        Me.dgvPercepcionesIIBB.AllowUserToAddRows = False
        Me.dgvPercepcionesIIBB.AllowUserToDeleteRows = False
        Me.dgvPercepcionesIIBB.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvPercepcionesIIBB.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPercepcionesIIBB.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFechaPercepcion, Me.colCompPercepcion, Me.colCuitPersepcion, Me.colClientePercepcion, Me.colImporte, Me.colAlicuota, Me.colCompAsoPercepcion, Me.colObsPercepcion, Me.colFacturaIdPerc})
        Me.dgvPercepcionesIIBB.ContextMenuStrip = Me.cmsPercepciones
        Me.dgvPercepcionesIIBB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPercepcionesIIBB.Location = New System.Drawing.Point(0, 0)
        Me.dgvPercepcionesIIBB.Name = "dgvPercepcionesIIBB"
        Me.dgvPercepcionesIIBB.ReadOnly = True
        Me.dgvPercepcionesIIBB.RowHeadersVisible = False
        Me.dgvPercepcionesIIBB.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPercepcionesIIBB.Size = New System.Drawing.Size(814, 480)
        Me.dgvPercepcionesIIBB.TabIndex = 5
        '
        'colFechaPercepcion
        '
        Me.colFechaPercepcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFechaPercepcion.DataPropertyName = "fecha"
        Me.colFechaPercepcion.HeaderText = "Fecha"
        Me.colFechaPercepcion.Name = "colFechaPercepcion"
        Me.colFechaPercepcion.ReadOnly = True
        Me.colFechaPercepcion.Width = 62
        '
        'colCompPercepcion
        '
        Me.colCompPercepcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCompPercepcion.DataPropertyName = "comprobante"
        Me.colCompPercepcion.HeaderText = "Comprobante"
        Me.colCompPercepcion.Name = "colCompPercepcion"
        Me.colCompPercepcion.ReadOnly = True
        Me.colCompPercepcion.Width = 95
        '
        'colCuitPersepcion
        '
        Me.colCuitPersepcion.DataPropertyName = "cuit"
        Me.colCuitPersepcion.HeaderText = "CUIT"
        Me.colCuitPersepcion.Name = "colCuitPersepcion"
        Me.colCuitPersepcion.ReadOnly = True
        '
        'colClientePercepcion
        '
        Me.colClientePercepcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colClientePercepcion.DataPropertyName = "clienteAyN"
        Me.colClientePercepcion.HeaderText = "Cliente"
        Me.colClientePercepcion.Name = "colClientePercepcion"
        Me.colClientePercepcion.ReadOnly = True
        Me.colClientePercepcion.Width = 64
        '
        'colImporte
        '
        Me.colImporte.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colImporte.DataPropertyName = "importeOperacion"
        Me.colImporte.HeaderText = "Imp. Neto"
        Me.colImporte.Name = "colImporte"
        Me.colImporte.ReadOnly = True
        Me.colImporte.Width = 72
        '
        'colAlicuota
        '
        Me.colAlicuota.DataPropertyName = "alicuota"
        Me.colAlicuota.HeaderText = "Alicuota"
        Me.colAlicuota.Name = "colAlicuota"
        Me.colAlicuota.ReadOnly = True
        '
        'colCompAsoPercepcion
        '
        Me.colCompAsoPercepcion.DataPropertyName = "comprobante_asociado"
        Me.colCompAsoPercepcion.HeaderText = "Comp. Asociado"
        Me.colCompAsoPercepcion.Name = "colCompAsoPercepcion"
        Me.colCompAsoPercepcion.ReadOnly = True
        '
        'colObsPercepcion
        '
        Me.colObsPercepcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colObsPercepcion.DataPropertyName = "observaciones"
        Me.colObsPercepcion.HeaderText = ""
        Me.colObsPercepcion.Name = "colObsPercepcion"
        Me.colObsPercepcion.ReadOnly = True
        Me.colObsPercepcion.Visible = False
        '
        'colFacturaIdPerc
        '
        Me.colFacturaIdPerc.DataPropertyName = "factura_id"
        Me.colFacturaIdPerc.HeaderText = "factura_id"
        Me.colFacturaIdPerc.Name = "colFacturaIdPerc"
        Me.colFacturaIdPerc.ReadOnly = True
        Me.colFacturaIdPerc.Visible = False
        '
        'cmsPercepciones
        '
        Me.cmsPercepciones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnQuitarPercepcion})
        Me.cmsPercepciones.Name = "cmsPercepciones"
        Me.cmsPercepciones.Size = New System.Drawing.Size(108, 26)
        '
        'btnQuitarPercepcion
        '
        Me.btnQuitarPercepcion.Name = "btnQuitarPercepcion"
        Me.btnQuitarPercepcion.Size = New System.Drawing.Size(107, 22)
        Me.btnQuitarPercepcion.Text = "Quitar"
        Me.btnQuitarPercepcion.ToolTipText = "Quitar del listado"
        '
        'tabRetencionesIIBB
        '
        Me.tabRetencionesIIBB.Controls.Add(Me.dgvRetencionesIIBB)
        Me.tabRetencionesIIBB.Location = New System.Drawing.Point(4, 22)
        Me.tabRetencionesIIBB.Name = "tabRetencionesIIBB"
        Me.tabRetencionesIIBB.Size = New System.Drawing.Size(814, 480)
        Me.tabRetencionesIIBB.TabIndex = 4
        Me.tabRetencionesIIBB.Text = "Retenciones IIBB"
        Me.tabRetencionesIIBB.UseVisualStyleBackColor = True
        '
        'dgvRetencionesIIBB
        '
        Me.dgvRetencionesIIBB.AllowUserToAddRows = False
        Me.dgvRetencionesIIBB.AllowUserToDeleteRows = False
        Me.dgvRetencionesIIBB.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvRetencionesIIBB.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRetencionesIIBB.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFechaRetencion, Me.colComprobanteRet, Me.colClienteRetencion, Me.colCuitClieRetencion, Me.DataGridViewTextBoxColumn5, Me.colAlicuotaRetencion, Me.colCompAsociadoRetencion, Me.colObsRetencion, Me.colOrdenPagoIdRet})
        Me.dgvRetencionesIIBB.ContextMenuStrip = Me.cmsRetenciones
        Me.dgvRetencionesIIBB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRetencionesIIBB.Location = New System.Drawing.Point(0, 0)
        Me.dgvRetencionesIIBB.Name = "dgvRetencionesIIBB"
        Me.dgvRetencionesIIBB.ReadOnly = True
        Me.dgvRetencionesIIBB.RowHeadersVisible = False
        Me.dgvRetencionesIIBB.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRetencionesIIBB.Size = New System.Drawing.Size(814, 480)
        Me.dgvRetencionesIIBB.TabIndex = 6
        '
        'colFechaRetencion
        '
        Me.colFechaRetencion.DataPropertyName = "fecha"
        Me.colFechaRetencion.HeaderText = "Fecha"
        Me.colFechaRetencion.Name = "colFechaRetencion"
        Me.colFechaRetencion.ReadOnly = True
        '
        'colComprobanteRet
        '
        Me.colComprobanteRet.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colComprobanteRet.DataPropertyName = "comprobante"
        Me.colComprobanteRet.HeaderText = "Comprobante"
        Me.colComprobanteRet.Name = "colComprobanteRet"
        Me.colComprobanteRet.ReadOnly = True
        Me.colComprobanteRet.Width = 95
        '
        'colClienteRetencion
        '
        Me.colClienteRetencion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colClienteRetencion.DataPropertyName = "clienteAyN"
        Me.colClienteRetencion.HeaderText = "Cliente"
        Me.colClienteRetencion.Name = "colClienteRetencion"
        Me.colClienteRetencion.ReadOnly = True
        Me.colClienteRetencion.Width = 64
        '
        'colCuitClieRetencion
        '
        Me.colCuitClieRetencion.DataPropertyName = "cuit"
        Me.colCuitClieRetencion.HeaderText = "Cuit"
        Me.colCuitClieRetencion.Name = "colCuitClieRetencion"
        Me.colCuitClieRetencion.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "importeOperacion"
        Me.DataGridViewTextBoxColumn5.HeaderText = "Importe"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 67
        '
        'colAlicuotaRetencion
        '
        Me.colAlicuotaRetencion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colAlicuotaRetencion.DataPropertyName = "alicuota"
        Me.colAlicuotaRetencion.HeaderText = "Alicouta"
        Me.colAlicuotaRetencion.Name = "colAlicuotaRetencion"
        Me.colAlicuotaRetencion.ReadOnly = True
        Me.colAlicuotaRetencion.Width = 70
        '
        'colCompAsociadoRetencion
        '
        Me.colCompAsociadoRetencion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCompAsociadoRetencion.DataPropertyName = "comprobante_asociado"
        Me.colCompAsociadoRetencion.HeaderText = "Comp. Asociado"
        Me.colCompAsociadoRetencion.Name = "colCompAsociadoRetencion"
        Me.colCompAsociadoRetencion.ReadOnly = True
        '
        'colObsRetencion
        '
        Me.colObsRetencion.DataPropertyName = "observaciones"
        Me.colObsRetencion.HeaderText = ""
        Me.colObsRetencion.Name = "colObsRetencion"
        Me.colObsRetencion.ReadOnly = True
        Me.colObsRetencion.Visible = False
        '
        'colOrdenPagoIdRet
        '
        Me.colOrdenPagoIdRet.DataPropertyName = "orden_pago_id"
        Me.colOrdenPagoIdRet.HeaderText = "orden_pago_id"
        Me.colOrdenPagoIdRet.Name = "colOrdenPagoIdRet"
        Me.colOrdenPagoIdRet.ReadOnly = True
        Me.colOrdenPagoIdRet.Visible = False
        '
        'cmsRetenciones
        '
        Me.cmsRetenciones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnQuitarRetencion})
        Me.cmsRetenciones.Name = "cmsRetenciones"
        Me.cmsRetenciones.Size = New System.Drawing.Size(108, 26)
        '
        'btnQuitarRetencion
        '
        Me.btnQuitarRetencion.Name = "btnQuitarRetencion"
        Me.btnQuitarRetencion.Size = New System.Drawing.Size(107, 22)
        Me.btnQuitarRetencion.Text = "Quitar"
        '
        'errPercRet
        '
        Me.errPercRet.ContainerControl = Me
        '
        'colfechaVta
        '
        Me.colfechaVta.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colfechaVta.DataPropertyName = "fecha"
        Me.colfechaVta.HeaderText = "Fecha"
        Me.colfechaVta.Name = "colfechaVta"
        Me.colfechaVta.ReadOnly = True
        Me.colfechaVta.Width = 62
        '
        'colNroFacVta
        '
        Me.colNroFacVta.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colNroFacVta.DataPropertyName = "v_PrefijoTipoNro"
        Me.colNroFacVta.HeaderText = "Comprobante"
        Me.colNroFacVta.Name = "colNroFacVta"
        Me.colNroFacVta.ReadOnly = True
        Me.colNroFacVta.Width = 95
        '
        'colv_ApeyNom
        '
        Me.colv_ApeyNom.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colv_ApeyNom.DataPropertyName = "vEntidadApeYNom"
        Me.colv_ApeyNom.HeaderText = "Apellido y Nombre"
        Me.colv_ApeyNom.Name = "colv_ApeyNom"
        Me.colv_ApeyNom.ReadOnly = True
        Me.colv_ApeyNom.Width = 210
        '
        'colv_cuitOdni
        '
        Me.colv_cuitOdni.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colv_cuitOdni.DataPropertyName = "v_cuitOdni"
        Me.colv_cuitOdni.HeaderText = "Cuil / DNI"
        Me.colv_cuitOdni.Name = "colv_cuitOdni"
        Me.colv_cuitOdni.ReadOnly = True
        Me.colv_cuitOdni.Width = 79
        '
        'colv_TotalFactura
        '
        Me.colv_TotalFactura.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colv_TotalFactura.DataPropertyName = "v_TotalFactura"
        Me.colv_TotalFactura.HeaderText = "Total Factura"
        Me.colv_TotalFactura.Name = "colv_TotalFactura"
        Me.colv_TotalFactura.ReadOnly = True
        Me.colv_TotalFactura.Width = 95
        '
        'FrmRegInfCompVentas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(829, 561)
        Me.Controls.Add(Me.gpbBuscarPeriodo)
        Me.Controls.Add(Me.tabPrincipal)
        Me.Name = "FrmRegInfCompVentas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exportar Compras / Ventas"
        Me.gpbBuscarPeriodo.ResumeLayout(False)
        Me.gpbBuscarPeriodo.PerformLayout()
        Me.spcPercRet.Panel1.ResumeLayout(False)
        Me.spcPercRet.Panel1.PerformLayout()
        Me.spcPercRet.Panel2.ResumeLayout(False)
        CType(Me.spcPercRet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcPercRet.ResumeLayout(False)
        CType(Me.chklistPtosVta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAlicuotaVta.ResumeLayout(False)
        CType(Me.dgvAlicuotaVentas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCbteVta.ResumeLayout(False)
        CType(Me.dgvComprobantesVentas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAlicuotaCompras.ResumeLayout(False)
        CType(Me.dgvAlicuotasCompras, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCbteCompras.ResumeLayout(False)
        CType(Me.dgvComprobantesCompras, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPrincipal.ResumeLayout(False)
        Me.tabPercepcionesIIBB.ResumeLayout(False)
        CType(Me.dgvPercepcionesIIBB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsPercepciones.ResumeLayout(False)
        Me.tabRetencionesIIBB.ResumeLayout(False)
        CType(Me.dgvRetencionesIIBB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsRetenciones.ResumeLayout(False)
        CType(Me.errPercRet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbBuscarPeriodo As System.Windows.Forms.GroupBox
    Friend WithEvents dtpPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnExportar As System.Windows.Forms.Button
    Friend WithEvents btnBuscar As System.Windows.Forms.Button
    Private WithEvents chklistPtosVta As Telerik.WinControls.UI.RadCheckedDropDownList
    Friend WithEvents DirectorySearcher1 As System.DirectoryServices.DirectorySearcher
    Friend WithEvents cbxCredFisComp As System.Windows.Forms.ComboBox
    Friend WithEvents tabAlicuotaVta As System.Windows.Forms.TabPage
    Friend WithEvents dgvAlicuotaVentas As System.Windows.Forms.DataGridView
    Friend WithEvents colv_PrefijoTipoNro As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colimporteNeto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents coliva As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabCbteVta As System.Windows.Forms.TabPage
    Friend WithEvents dgvComprobantesVentas As System.Windows.Forms.DataGridView
    Friend WithEvents tabAlicuotaCompras As System.Windows.Forms.TabPage
    Friend WithEvents dgvAlicuotasCompras As System.Windows.Forms.DataGridView
    Friend WithEvents colTipoComp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPtoVta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroCompAlicCompra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCdgoDocVendAlicComp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroIdVendAlicComp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpNetGraAlicCOmp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAliIva As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpLiq As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabCbteCompras As System.Windows.Forms.TabPage
    Friend WithEvents dgvComprobantesCompras As System.Windows.Forms.DataGridView
    Friend WithEvents colFecha As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPtoVtaCbteCompra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipoCbteCompra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroComp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroDespImp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCdgoDocVend As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroIdVend As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colApeyNomVend As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpTotOper As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpTotConQNIntPNG As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpOperEx As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpPagCueValAg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpPagCueOtrImpNac As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpPerIngBru As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpPerImpMun As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImpImpInt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCdgoMon As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipoCamb As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCantAliIVA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCdgoOper As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCredFisComp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOtrTrib As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCuitEmi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDenomEmi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIVACom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabPrincipal As System.Windows.Forms.TabControl
    Friend WithEvents tabPercepcionesIIBB As System.Windows.Forms.TabPage
    Friend WithEvents dgvPercepcionesIIBB As System.Windows.Forms.DataGridView
    Friend WithEvents tabRetencionesIIBB As System.Windows.Forms.TabPage
    Friend WithEvents dgvRetencionesIIBB As System.Windows.Forms.DataGridView
    Friend WithEvents spcPercRet As System.Windows.Forms.SplitContainer
    Friend WithEvents lblPercepcionRetencion As System.Windows.Forms.Label
    Friend WithEvents cbxPercepcionesRetenciones As System.Windows.Forms.ComboBox
    Friend WithEvents errPercRet As System.Windows.Forms.ErrorProvider
    Friend WithEvents cmsPercepciones As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsRetenciones As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnQuitarPercepcion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQuitarRetencion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colFechaPercepcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompPercepcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCuitPersepcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colClientePercepcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImporte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAlicuota As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompAsoPercepcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colObsPercepcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFacturaIdPerc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFechaRetencion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComprobanteRet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colClienteRetencion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCuitClieRetencion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAlicuotaRetencion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompAsociadoRetencion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colObsRetencion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrdenPagoIdRet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblProvincia As System.Windows.Forms.Label
    Friend WithEvents cbxProvincia As System.Windows.Forms.ComboBox
    Friend WithEvents colfechaVta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroFacVta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colv_ApeyNom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colv_cuitOdni As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colv_TotalFactura As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
