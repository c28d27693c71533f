Partial Class FrmActualizacionPreciosProd
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmActualizacionPreciosProd))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.spcTodo = New System.Windows.Forms.SplitContainer()
        Me.flpTodo = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpFiltros = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlListaPrecio = New System.Windows.Forms.Panel()
        Me.cbxListaPrecio = New System.Windows.Forms.ComboBox()
        Me.lblListaPrecio = New System.Windows.Forms.Label()
        Me.pnlBuscarTxt = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtBuscar = New System.Windows.Forms.TextBox()
        Me.pnlRubro = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxRubPadres = New System.Windows.Forms.ComboBox()
        Me.btnBuscarRubro = New System.Windows.Forms.Button()
        Me.pnlMarca = New System.Windows.Forms.Panel()
        Me.cbxMarca = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlProveedor = New System.Windows.Forms.Panel()
        Me.lblApeyNomProveedor = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnBuscarProveedor = New System.Windows.Forms.Button()
        Me.pnlUltAct = New System.Windows.Forms.Panel()
        Me.dtpFechaActualizacion = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbxFechaActualizacion = New System.Windows.Forms.ComboBox()
        Me.pnlStock = New System.Windows.Forms.Panel()
        Me.chkProductoEnStock = New System.Windows.Forms.CheckBox()
        Me.cbxSucursalStock = New System.Windows.Forms.ComboBox()
        Me.pnlBuscarBtn = New System.Windows.Forms.Panel()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.flpModificarPrecios = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblModificarPrecios = New System.Windows.Forms.Label()
        Me.pnlOperacion = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbxOperacion = New System.Windows.Forms.ComboBox()
        Me.pnlCategoriaModificacion = New System.Windows.Forms.Panel()
        Me.lblAlertaCostoBruto = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbxImporteTipo = New System.Windows.Forms.ComboBox()
        Me.cbxTipoCalculo = New System.Windows.Forms.ComboBox()
        Me.txtImporte = New System.Windows.Forms.TextBox()
        Me.cbxTipoPromocion = New System.Windows.Forms.ComboBox()
        Me.rbtnProducoCalculo = New System.Windows.Forms.RadioButton()
        Me.rbtnPromocion = New System.Windows.Forms.RadioButton()
        Me.cbxIva = New System.Windows.Forms.ComboBox()
        Me.pnlRedondeo = New System.Windows.Forms.Panel()
        Me.rbtCercano = New System.Windows.Forms.RadioButton()
        Me.rbtArriba = New System.Windows.Forms.RadioButton()
        Me.rbtNoRedondear = New System.Windows.Forms.RadioButton()
        Me.rbtAbajo = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pnlListasPrecios = New System.Windows.Forms.Panel()
        Me.chklListasPrecio = New System.Windows.Forms.CheckedListBox()
        Me.lblOtrasListas = New System.Windows.Forms.Label()
        Me.pnlBotones = New System.Windows.Forms.Panel()
        Me.pnlCalcularActCancelar = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbCalcular = New System.Windows.Forms.ToolStripButton()
        Me.tsbActualizar = New System.Windows.Forms.ToolStripSplitButton()
        Me.tsbActProgramada = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbCancelar = New System.Windows.Forms.ToolStripButton()
        Me.splGrillaFiltros = New System.Windows.Forms.SplitContainer()
        Me.txtColor = New System.Windows.Forms.TextBox()
        Me.lblProdPrecioVtaMenor = New System.Windows.Forms.Label()
        Me.cbxFiltros = New System.Windows.Forms.ComboBox()
        Me.btnBuscarFiltro = New System.Windows.Forms.Button()
        Me.btnExportar = New System.Windows.Forms.Button()
        Me.tlpMostrar = New System.Windows.Forms.TableLayoutPanel()
        Me.lblListaSeleccionada = New System.Windows.Forms.Label()
        Me.lblCantidadProductos = New System.Windows.Forms.Label()
        Me.lblCantidadProdSeleccionados = New System.Windows.Forms.Label()
        Me.lklTodos = New System.Windows.Forms.LinkLabel()
        Me.chkTodos = New System.Windows.Forms.CheckBox()
        Me.lklNinguno = New System.Windows.Forms.LinkLabel()
        Me.dgvProductos = New System.Windows.Forms.DataGridView()
        Me.v_EsPrecioCalculado = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cod_bar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cod_bar_proveedor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.descripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StringRubro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.v_Marca = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vGrupo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vPrecioActual = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.vPrecioModificado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.v_FechaUltimaActu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPropiedades = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.producto_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.rubro_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.marca_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grupo_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsProductos = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnBuscarDescripcion = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnModificarProducto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCopiarCod = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCopiarCodProv = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnVerHistorialPrecios = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnVolverPrecioAnt = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAsignarGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarGrupro = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAgregarProdGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EtiquetasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GondolaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerduleriaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Oferta1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Oferta2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnPrecioMayorista = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorProvider2 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tmrBuscar = New System.Windows.Forms.Timer(Me.components)
        Me.tpActPrecios = New System.Windows.Forms.TabPage()
        Me.tbcActPrecios = New System.Windows.Forms.TabControl()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmsExportarCSV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnExportarFormatoCSV = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcTodo.Panel1.SuspendLayout()
        Me.spcTodo.Panel2.SuspendLayout()
        Me.spcTodo.SuspendLayout()
        Me.flpTodo.SuspendLayout()
        Me.flpFiltros.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlListaPrecio.SuspendLayout()
        Me.pnlBuscarTxt.SuspendLayout()
        Me.pnlRubro.SuspendLayout()
        Me.pnlMarca.SuspendLayout()
        Me.pnlProveedor.SuspendLayout()
        Me.pnlUltAct.SuspendLayout()
        Me.pnlStock.SuspendLayout()
        Me.pnlBuscarBtn.SuspendLayout()
        Me.flpModificarPrecios.SuspendLayout()
        Me.pnlOperacion.SuspendLayout()
        Me.pnlCategoriaModificacion.SuspendLayout()
        Me.pnlRedondeo.SuspendLayout()
        Me.pnlListasPrecios.SuspendLayout()
        Me.pnlBotones.SuspendLayout()
        Me.pnlCalcularActCancelar.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.splGrillaFiltros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splGrillaFiltros.Panel1.SuspendLayout()
        Me.splGrillaFiltros.Panel2.SuspendLayout()
        Me.splGrillaFiltros.SuspendLayout()
        Me.tlpMostrar.SuspendLayout()
        CType(Me.dgvProductos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsProductos.SuspendLayout()
        CType(Me.ErrorProvider2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpActPrecios.SuspendLayout()
        Me.tbcActPrecios.SuspendLayout()
        Me.cmsExportarCSV.SuspendLayout()
        Me.SuspendLayout()
        '
        'spcTodo
        '
        Me.spcTodo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.spcTodo.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spcTodo.Location = New System.Drawing.Point(3, 3)
        Me.spcTodo.Name = "spcTodo"
        '
        'spcTodo.Panel1
        '
        Me.spcTodo.Panel1.AutoScroll = True
        Me.spcTodo.Panel1.Controls.Add(Me.flpTodo)
        '
        'spcTodo.Panel2
        '
        Me.spcTodo.Panel2.Controls.Add(Me.splGrillaFiltros)
        Me.spcTodo.Panel2.Enabled = False
        Me.spcTodo.Panel2MinSize = 301
        Me.spcTodo.Size = New System.Drawing.Size(973, 668)
        Me.spcTodo.SplitterDistance = 315
        Me.spcTodo.SplitterWidth = 8
        Me.spcTodo.TabIndex = 0
        '
        'flpTodo
        '
        Me.flpTodo.Controls.Add(Me.flpFiltros)
        Me.flpTodo.Controls.Add(Me.flpModificarPrecios)
        Me.flpTodo.Location = New System.Drawing.Point(3, 3)
        Me.flpTodo.Name = "flpTodo"
        Me.flpTodo.Size = New System.Drawing.Size(309, 662)
        Me.flpTodo.TabIndex = 25
        '
        'flpFiltros
        '
        Me.flpFiltros.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpFiltros.BackColor = System.Drawing.Color.Silver
        Me.flpFiltros.Controls.Add(Me.Panel1)
        Me.flpFiltros.Controls.Add(Me.pnlListaPrecio)
        Me.flpFiltros.Controls.Add(Me.pnlBuscarTxt)
        Me.flpFiltros.Controls.Add(Me.pnlRubro)
        Me.flpFiltros.Controls.Add(Me.pnlMarca)
        Me.flpFiltros.Controls.Add(Me.pnlProveedor)
        Me.flpFiltros.Controls.Add(Me.pnlUltAct)
        Me.flpFiltros.Controls.Add(Me.pnlStock)
        Me.flpFiltros.Controls.Add(Me.pnlBuscarBtn)
        Me.flpFiltros.Location = New System.Drawing.Point(3, 3)
        Me.flpFiltros.Name = "flpFiltros"
        Me.flpFiltros.Size = New System.Drawing.Size(306, 271)
        Me.flpFiltros.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(294, 18)
        Me.Panel1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(3, 2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Filtros"
        '
        'pnlListaPrecio
        '
        Me.pnlListaPrecio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlListaPrecio.Controls.Add(Me.cbxListaPrecio)
        Me.pnlListaPrecio.Controls.Add(Me.lblListaPrecio)
        Me.pnlListaPrecio.Location = New System.Drawing.Point(3, 27)
        Me.pnlListaPrecio.Name = "pnlListaPrecio"
        Me.pnlListaPrecio.Size = New System.Drawing.Size(294, 25)
        Me.pnlListaPrecio.TabIndex = 182
        '
        'cbxListaPrecio
        '
        Me.cbxListaPrecio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxListaPrecio.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbxListaPrecio.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbxListaPrecio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxListaPrecio.DropDownWidth = 350
        Me.cbxListaPrecio.FormattingEnabled = True
        Me.cbxListaPrecio.Location = New System.Drawing.Point(84, 2)
        Me.cbxListaPrecio.Name = "cbxListaPrecio"
        Me.cbxListaPrecio.Size = New System.Drawing.Size(207, 21)
        Me.cbxListaPrecio.TabIndex = 176
        '
        'lblListaPrecio
        '
        Me.lblListaPrecio.AutoSize = True
        Me.lblListaPrecio.BackColor = System.Drawing.Color.Transparent
        Me.lblListaPrecio.ForeColor = System.Drawing.Color.Black
        Me.lblListaPrecio.Location = New System.Drawing.Point(41, 6)
        Me.lblListaPrecio.Name = "lblListaPrecio"
        Me.lblListaPrecio.Size = New System.Drawing.Size(38, 13)
        Me.lblListaPrecio.TabIndex = 177
        Me.lblListaPrecio.Text = "Lista:"
        '
        'pnlBuscarTxt
        '
        Me.pnlBuscarTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBuscarTxt.Controls.Add(Me.Label4)
        Me.pnlBuscarTxt.Controls.Add(Me.txtBuscar)
        Me.pnlBuscarTxt.Location = New System.Drawing.Point(3, 58)
        Me.pnlBuscarTxt.Name = "pnlBuscarTxt"
        Me.pnlBuscarTxt.Size = New System.Drawing.Size(294, 25)
        Me.pnlBuscarTxt.TabIndex = 183
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(28, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Buscar:"
        '
        'txtBuscar
        '
        Me.txtBuscar.Location = New System.Drawing.Point(84, 2)
        Me.txtBuscar.Name = "txtBuscar"
        Me.txtBuscar.Size = New System.Drawing.Size(207, 21)
        Me.txtBuscar.TabIndex = 1
        '
        'pnlRubro
        '
        Me.pnlRubro.Controls.Add(Me.Label1)
        Me.pnlRubro.Controls.Add(Me.cbxRubPadres)
        Me.pnlRubro.Controls.Add(Me.btnBuscarRubro)
        Me.pnlRubro.Location = New System.Drawing.Point(3, 89)
        Me.pnlRubro.Name = "pnlRubro"
        Me.pnlRubro.Size = New System.Drawing.Size(294, 25)
        Me.pnlRubro.TabIndex = 184
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(33, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 178
        Me.Label1.Text = "Rubro:"
        '
        'cbxRubPadres
        '
        Me.cbxRubPadres.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxRubPadres.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbxRubPadres.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbxRubPadres.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRubPadres.DropDownWidth = 350
        Me.cbxRubPadres.FormattingEnabled = True
        Me.cbxRubPadres.Location = New System.Drawing.Point(84, 2)
        Me.cbxRubPadres.Name = "cbxRubPadres"
        Me.cbxRubPadres.Size = New System.Drawing.Size(165, 21)
        Me.cbxRubPadres.TabIndex = 20
        '
        'btnBuscarRubro
        '
        Me.btnBuscarRubro.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarRubro.Image = CType(resources.GetObject("btnBuscarRubro.Image"), System.Drawing.Image)
        Me.btnBuscarRubro.Location = New System.Drawing.Point(257, 1)
        Me.btnBuscarRubro.Name = "btnBuscarRubro"
        Me.btnBuscarRubro.Size = New System.Drawing.Size(34, 24)
        Me.btnBuscarRubro.TabIndex = 30
        Me.btnBuscarRubro.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarRubro.UseVisualStyleBackColor = True
        '
        'pnlMarca
        '
        Me.pnlMarca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMarca.Controls.Add(Me.cbxMarca)
        Me.pnlMarca.Controls.Add(Me.Label6)
        Me.pnlMarca.Location = New System.Drawing.Point(3, 120)
        Me.pnlMarca.Name = "pnlMarca"
        Me.pnlMarca.Size = New System.Drawing.Size(294, 25)
        Me.pnlMarca.TabIndex = 185
        '
        'cbxMarca
        '
        Me.cbxMarca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxMarca.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbxMarca.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbxMarca.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMarca.DropDownWidth = 350
        Me.cbxMarca.FormattingEnabled = True
        Me.cbxMarca.Location = New System.Drawing.Point(84, 2)
        Me.cbxMarca.Name = "cbxMarca"
        Me.cbxMarca.Size = New System.Drawing.Size(207, 21)
        Me.cbxMarca.TabIndex = 174
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(33, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 13)
        Me.Label6.TabIndex = 175
        Me.Label6.Text = "Marca:"
        '
        'pnlProveedor
        '
        Me.pnlProveedor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlProveedor.Controls.Add(Me.lblApeyNomProveedor)
        Me.pnlProveedor.Controls.Add(Me.Label2)
        Me.pnlProveedor.Controls.Add(Me.btnBuscarProveedor)
        Me.pnlProveedor.Location = New System.Drawing.Point(3, 151)
        Me.pnlProveedor.Name = "pnlProveedor"
        Me.pnlProveedor.Size = New System.Drawing.Size(294, 25)
        Me.pnlProveedor.TabIndex = 186
        '
        'lblApeyNomProveedor
        '
        Me.lblApeyNomProveedor.AutoSize = True
        Me.lblApeyNomProveedor.ForeColor = System.Drawing.Color.Black
        Me.lblApeyNomProveedor.Location = New System.Drawing.Point(119, 6)
        Me.lblApeyNomProveedor.Name = "lblApeyNomProveedor"
        Me.lblApeyNomProveedor.Size = New System.Drawing.Size(169, 13)
        Me.lblApeyNomProveedor.TabIndex = 181
        Me.lblApeyNomProveedor.Text = "(Seleccione un Proveedor...)"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(8, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 180
        Me.Label2.Text = "Proveedor:"
        '
        'btnBuscarProveedor
        '
        Me.btnBuscarProveedor.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarProveedor.Image = CType(resources.GetObject("btnBuscarProveedor.Image"), System.Drawing.Image)
        Me.btnBuscarProveedor.Location = New System.Drawing.Point(84, 1)
        Me.btnBuscarProveedor.Name = "btnBuscarProveedor"
        Me.btnBuscarProveedor.Size = New System.Drawing.Size(34, 24)
        Me.btnBuscarProveedor.TabIndex = 30
        Me.btnBuscarProveedor.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarProveedor.UseVisualStyleBackColor = True
        '
        'pnlUltAct
        '
        Me.pnlUltAct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlUltAct.Controls.Add(Me.dtpFechaActualizacion)
        Me.pnlUltAct.Controls.Add(Me.Label8)
        Me.pnlUltAct.Controls.Add(Me.cbxFechaActualizacion)
        Me.pnlUltAct.Location = New System.Drawing.Point(3, 182)
        Me.pnlUltAct.Name = "pnlUltAct"
        Me.pnlUltAct.Size = New System.Drawing.Size(294, 25)
        Me.pnlUltAct.TabIndex = 187
        '
        'dtpFechaActualizacion
        '
        Me.dtpFechaActualizacion.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaActualizacion.Location = New System.Drawing.Point(202, 2)
        Me.dtpFechaActualizacion.Name = "dtpFechaActualizacion"
        Me.dtpFechaActualizacion.Size = New System.Drawing.Size(89, 21)
        Me.dtpFechaActualizacion.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(5, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 13)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Última Act.:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxFechaActualizacion
        '
        Me.cbxFechaActualizacion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFechaActualizacion.FormattingEnabled = True
        Me.cbxFechaActualizacion.Items.AddRange(New Object() {"NO FILTRAR", "ANTERIOR", "POSTERIOR"})
        Me.cbxFechaActualizacion.Location = New System.Drawing.Point(84, 2)
        Me.cbxFechaActualizacion.Name = "cbxFechaActualizacion"
        Me.cbxFechaActualizacion.Size = New System.Drawing.Size(112, 21)
        Me.cbxFechaActualizacion.TabIndex = 2
        '
        'pnlStock
        '
        Me.pnlStock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStock.Controls.Add(Me.chkProductoEnStock)
        Me.pnlStock.Controls.Add(Me.cbxSucursalStock)
        Me.pnlStock.Location = New System.Drawing.Point(3, 213)
        Me.pnlStock.Name = "pnlStock"
        Me.pnlStock.Size = New System.Drawing.Size(294, 25)
        Me.pnlStock.TabIndex = 189
        '
        'chkProductoEnStock
        '
        Me.chkProductoEnStock.AutoSize = True
        Me.chkProductoEnStock.ForeColor = System.Drawing.Color.Black
        Me.chkProductoEnStock.Location = New System.Drawing.Point(8, 3)
        Me.chkProductoEnStock.Name = "chkProductoEnStock"
        Me.chkProductoEnStock.Size = New System.Drawing.Size(74, 17)
        Me.chkProductoEnStock.TabIndex = 0
        Me.chkProductoEnStock.Text = "En stock"
        Me.ToolTip1.SetToolTip(Me.chkProductoEnStock, "Buscar solo los productos que hay en stock.")
        Me.chkProductoEnStock.UseVisualStyleBackColor = True
        '
        'cbxSucursalStock
        '
        Me.cbxSucursalStock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSucursalStock.Enabled = False
        Me.cbxSucursalStock.FormattingEnabled = True
        Me.cbxSucursalStock.Location = New System.Drawing.Point(88, 1)
        Me.cbxSucursalStock.Name = "cbxSucursalStock"
        Me.cbxSucursalStock.Size = New System.Drawing.Size(200, 21)
        Me.cbxSucursalStock.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cbxSucursalStock, "Sucursal en la que debe haber stock. Con (Todas) alcanza con que haya en cualquier" &
        "a.")
        '
        'pnlBuscarBtn
        '
        Me.pnlBuscarBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBuscarBtn.Controls.Add(Me.btnBuscar)
        Me.pnlBuscarBtn.Location = New System.Drawing.Point(3, 244)
        Me.pnlBuscarBtn.Name = "pnlBuscarBtn"
        Me.pnlBuscarBtn.Size = New System.Drawing.Size(294, 25)
        Me.pnlBuscarBtn.TabIndex = 188
        '
        'btnBuscar
        '
        Me.btnBuscar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBuscar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnBuscar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBuscar.Image = CType(resources.GetObject("btnBuscar.Image"), System.Drawing.Image)
        Me.btnBuscar.Location = New System.Drawing.Point(7, 0)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnBuscar.Size = New System.Drawing.Size(280, 25)
        Me.btnBuscar.TabIndex = 4
        Me.btnBuscar.Text = "Buscar"
        Me.btnBuscar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBuscar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscar.UseVisualStyleBackColor = False
        '
        'flpModificarPrecios
        '
        Me.flpModificarPrecios.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpModificarPrecios.BackColor = System.Drawing.Color.Silver
        Me.flpModificarPrecios.Controls.Add(Me.lblModificarPrecios)
        Me.flpModificarPrecios.Controls.Add(Me.pnlOperacion)
        Me.flpModificarPrecios.Controls.Add(Me.pnlCategoriaModificacion)
        Me.flpModificarPrecios.Controls.Add(Me.pnlRedondeo)
        Me.flpModificarPrecios.Controls.Add(Me.pnlListasPrecios)
        Me.flpModificarPrecios.Controls.Add(Me.pnlBotones)
        Me.flpModificarPrecios.Enabled = False
        Me.flpModificarPrecios.Location = New System.Drawing.Point(3, 280)
        Me.flpModificarPrecios.Name = "flpModificarPrecios"
        Me.flpModificarPrecios.Size = New System.Drawing.Size(306, 365)
        Me.flpModificarPrecios.TabIndex = 1
        '
        'lblModificarPrecios
        '
        Me.lblModificarPrecios.AutoSize = True
        Me.lblModificarPrecios.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModificarPrecios.ForeColor = System.Drawing.Color.Black
        Me.lblModificarPrecios.Location = New System.Drawing.Point(3, 0)
        Me.lblModificarPrecios.Name = "lblModificarPrecios"
        Me.lblModificarPrecios.Size = New System.Drawing.Size(119, 13)
        Me.lblModificarPrecios.TabIndex = 0
        Me.lblModificarPrecios.Text = "Modificar Precios"
        '
        'pnlOperacion
        '
        Me.pnlOperacion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOperacion.Controls.Add(Me.Label12)
        Me.pnlOperacion.Controls.Add(Me.cbxOperacion)
        Me.pnlOperacion.Location = New System.Drawing.Point(3, 16)
        Me.pnlOperacion.Name = "pnlOperacion"
        Me.pnlOperacion.Size = New System.Drawing.Size(293, 27)
        Me.pnlOperacion.TabIndex = 38
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(27, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 13)
        Me.Label12.TabIndex = 37
        Me.Label12.Text = "Operación"
        '
        'cbxOperacion
        '
        Me.cbxOperacion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxOperacion.FormattingEnabled = True
        Me.cbxOperacion.Items.AddRange(New Object() {"MODIFICAR", "INCREMENTAR", "DISMINUIR", "FIJAR PRECIO VTA", "CALCULAR PRECIO VTA"})
        Me.cbxOperacion.Location = New System.Drawing.Point(96, 3)
        Me.cbxOperacion.Name = "cbxOperacion"
        Me.cbxOperacion.Size = New System.Drawing.Size(182, 21)
        Me.cbxOperacion.TabIndex = 36
        '
        'pnlCategoriaModificacion
        '
        Me.pnlCategoriaModificacion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCategoriaModificacion.Controls.Add(Me.lblAlertaCostoBruto)
        Me.pnlCategoriaModificacion.Controls.Add(Me.Label5)
        Me.pnlCategoriaModificacion.Controls.Add(Me.cbxImporteTipo)
        Me.pnlCategoriaModificacion.Controls.Add(Me.cbxTipoCalculo)
        Me.pnlCategoriaModificacion.Controls.Add(Me.txtImporte)
        Me.pnlCategoriaModificacion.Controls.Add(Me.cbxTipoPromocion)
        Me.pnlCategoriaModificacion.Controls.Add(Me.rbtnProducoCalculo)
        Me.pnlCategoriaModificacion.Controls.Add(Me.rbtnPromocion)
        Me.pnlCategoriaModificacion.Controls.Add(Me.cbxIva)
        Me.pnlCategoriaModificacion.Location = New System.Drawing.Point(3, 49)
        Me.pnlCategoriaModificacion.Name = "pnlCategoriaModificacion"
        Me.pnlCategoriaModificacion.Size = New System.Drawing.Size(293, 87)
        Me.pnlCategoriaModificacion.TabIndex = 40
        '
        'lblAlertaCostoBruto
        '
        Me.lblAlertaCostoBruto.AutoSize = True
        Me.lblAlertaCostoBruto.ForeColor = System.Drawing.Color.DarkRed
        Me.lblAlertaCostoBruto.Location = New System.Drawing.Point(15, 29)
        Me.lblAlertaCostoBruto.Name = "lblAlertaCostoBruto"
        Me.lblAlertaCostoBruto.Size = New System.Drawing.Size(202, 26)
        Me.lblAlertaCostoBruto.TabIndex = 29
        Me.lblAlertaCostoBruto.Text = "COSTO BRUTO y el IVA  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "se Actualizará en Todas las Listas."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(18, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Valor:"
        '
        'cbxImporteTipo
        '
        Me.cbxImporteTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbxImporteTipo.Enabled = False
        Me.cbxImporteTipo.FormattingEnabled = True
        Me.cbxImporteTipo.Items.AddRange(New Object() {"%", "$"})
        Me.cbxImporteTipo.Location = New System.Drawing.Point(176, 61)
        Me.cbxImporteTipo.Name = "cbxImporteTipo"
        Me.cbxImporteTipo.Size = New System.Drawing.Size(37, 21)
        Me.cbxImporteTipo.TabIndex = 30
        '
        'cbxTipoCalculo
        '
        Me.cbxTipoCalculo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoCalculo.FormattingEnabled = True
        Me.cbxTipoCalculo.Location = New System.Drawing.Point(118, 6)
        Me.cbxTipoCalculo.Name = "cbxTipoCalculo"
        Me.cbxTipoCalculo.Size = New System.Drawing.Size(148, 21)
        Me.cbxTipoCalculo.TabIndex = 22
        '
        'txtImporte
        '
        Me.txtImporte.Location = New System.Drawing.Point(69, 61)
        Me.txtImporte.Name = "txtImporte"
        Me.txtImporte.Size = New System.Drawing.Size(101, 21)
        Me.txtImporte.TabIndex = 25
        '
        'cbxTipoPromocion
        '
        Me.cbxTipoPromocion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoPromocion.Enabled = False
        Me.cbxTipoPromocion.FormattingEnabled = True
        Me.cbxTipoPromocion.Location = New System.Drawing.Point(118, 29)
        Me.cbxTipoPromocion.Name = "cbxTipoPromocion"
        Me.cbxTipoPromocion.Size = New System.Drawing.Size(148, 21)
        Me.cbxTipoPromocion.TabIndex = 0
        Me.cbxTipoPromocion.Visible = False
        '
        'rbtnProducoCalculo
        '
        Me.rbtnProducoCalculo.AutoSize = True
        Me.rbtnProducoCalculo.Checked = True
        Me.rbtnProducoCalculo.ForeColor = System.Drawing.Color.Black
        Me.rbtnProducoCalculo.Location = New System.Drawing.Point(18, 6)
        Me.rbtnProducoCalculo.Name = "rbtnProducoCalculo"
        Me.rbtnProducoCalculo.Size = New System.Drawing.Size(86, 17)
        Me.rbtnProducoCalculo.TabIndex = 29
        Me.rbtnProducoCalculo.TabStop = True
        Me.rbtnProducoCalculo.Text = "Productos:"
        Me.rbtnProducoCalculo.UseVisualStyleBackColor = True
        '
        'rbtnPromocion
        '
        Me.rbtnPromocion.AutoSize = True
        Me.rbtnPromocion.ForeColor = System.Drawing.Color.Black
        Me.rbtnPromocion.Location = New System.Drawing.Point(18, 29)
        Me.rbtnPromocion.Name = "rbtnPromocion"
        Me.rbtnPromocion.Size = New System.Drawing.Size(62, 17)
        Me.rbtnPromocion.TabIndex = 28
        Me.rbtnPromocion.Text = "Listas:"
        Me.rbtnPromocion.UseVisualStyleBackColor = True
        Me.rbtnPromocion.Visible = False
        '
        'cbxIva
        '
        Me.cbxIva.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIva.FormattingEnabled = True
        Me.cbxIva.Location = New System.Drawing.Point(69, 61)
        Me.cbxIva.Name = "cbxIva"
        Me.cbxIva.Size = New System.Drawing.Size(167, 21)
        Me.cbxIva.TabIndex = 32
        Me.cbxIva.Visible = False
        '
        'pnlRedondeo
        '
        Me.pnlRedondeo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlRedondeo.Controls.Add(Me.rbtCercano)
        Me.pnlRedondeo.Controls.Add(Me.rbtArriba)
        Me.pnlRedondeo.Controls.Add(Me.rbtNoRedondear)
        Me.pnlRedondeo.Controls.Add(Me.rbtAbajo)
        Me.pnlRedondeo.Controls.Add(Me.Label10)
        Me.pnlRedondeo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlRedondeo.ForeColor = System.Drawing.Color.Black
        Me.pnlRedondeo.Location = New System.Drawing.Point(3, 142)
        Me.pnlRedondeo.Name = "pnlRedondeo"
        Me.pnlRedondeo.Size = New System.Drawing.Size(293, 103)
        Me.pnlRedondeo.TabIndex = 41
        '
        'rbtCercano
        '
        Me.rbtCercano.AutoSize = True
        Me.rbtCercano.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtCercano.Location = New System.Drawing.Point(18, 20)
        Me.rbtCercano.Name = "rbtCercano"
        Me.rbtCercano.Size = New System.Drawing.Size(212, 16)
        Me.rbtCercano.TabIndex = 5
        Me.rbtCercano.Text = "Redondear al entero más cercano"
        Me.rbtCercano.UseVisualStyleBackColor = True
        '
        'rbtArriba
        '
        Me.rbtArriba.AutoSize = True
        Me.rbtArriba.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtArriba.Location = New System.Drawing.Point(18, 41)
        Me.rbtArriba.Name = "rbtArriba"
        Me.rbtArriba.Size = New System.Drawing.Size(153, 16)
        Me.rbtArriba.TabIndex = 5
        Me.rbtArriba.Text = "Redondear hacia arriba"
        Me.rbtArriba.UseVisualStyleBackColor = True
        '
        'rbtNoRedondear
        '
        Me.rbtNoRedondear.AutoSize = True
        Me.rbtNoRedondear.Checked = True
        Me.rbtNoRedondear.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtNoRedondear.Location = New System.Drawing.Point(18, 83)
        Me.rbtNoRedondear.Name = "rbtNoRedondear"
        Me.rbtNoRedondear.Size = New System.Drawing.Size(98, 16)
        Me.rbtNoRedondear.TabIndex = 5
        Me.rbtNoRedondear.TabStop = True
        Me.rbtNoRedondear.Text = "No redondear"
        Me.rbtNoRedondear.UseVisualStyleBackColor = True
        '
        'rbtAbajo
        '
        Me.rbtAbajo.AutoSize = True
        Me.rbtAbajo.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtAbajo.Location = New System.Drawing.Point(18, 62)
        Me.rbtAbajo.Name = "rbtAbajo"
        Me.rbtAbajo.Size = New System.Drawing.Size(152, 16)
        Me.rbtAbajo.TabIndex = 5
        Me.rbtAbajo.Text = "Redondear hacia abajo"
        Me.rbtAbajo.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(154, 12)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Opciones de Actualización:"
        '
        'pnlListasPrecios
        '
        Me.pnlListasPrecios.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlListasPrecios.Controls.Add(Me.chklListasPrecio)
        Me.pnlListasPrecios.Controls.Add(Me.lblOtrasListas)
        Me.pnlListasPrecios.Location = New System.Drawing.Point(3, 251)
        Me.pnlListasPrecios.Name = "pnlListasPrecios"
        Me.pnlListasPrecios.Size = New System.Drawing.Size(293, 57)
        Me.pnlListasPrecios.TabIndex = 42
        Me.pnlListasPrecios.Visible = False
        '
        'chklListasPrecio
        '
        Me.chklListasPrecio.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chklListasPrecio.FormattingEnabled = True
        Me.chklListasPrecio.Location = New System.Drawing.Point(0, 18)
        Me.chklListasPrecio.Name = "chklListasPrecio"
        Me.chklListasPrecio.Size = New System.Drawing.Size(291, 36)
        Me.chklListasPrecio.TabIndex = 179
        '
        'lblOtrasListas
        '
        Me.lblOtrasListas.AutoSize = True
        Me.lblOtrasListas.BackColor = System.Drawing.Color.Transparent
        Me.lblOtrasListas.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOtrasListas.ForeColor = System.Drawing.Color.Black
        Me.lblOtrasListas.Location = New System.Drawing.Point(-1, 3)
        Me.lblOtrasListas.Name = "lblOtrasListas"
        Me.lblOtrasListas.Size = New System.Drawing.Size(166, 13)
        Me.lblOtrasListas.TabIndex = 178
        Me.lblOtrasListas.Text = "Otras listas a actualizar:"
        '
        'pnlBotones
        '
        Me.pnlBotones.Controls.Add(Me.pnlCalcularActCancelar)
        Me.pnlBotones.Location = New System.Drawing.Point(3, 314)
        Me.pnlBotones.Name = "pnlBotones"
        Me.pnlBotones.Size = New System.Drawing.Size(293, 45)
        Me.pnlBotones.TabIndex = 44
        '
        'pnlCalcularActCancelar
        '
        Me.pnlCalcularActCancelar.Controls.Add(Me.ToolStrip1)
        Me.pnlCalcularActCancelar.Location = New System.Drawing.Point(21, 2)
        Me.pnlCalcularActCancelar.Name = "pnlCalcularActCancelar"
        Me.pnlCalcularActCancelar.Size = New System.Drawing.Size(243, 39)
        Me.pnlCalcularActCancelar.TabIndex = 43
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCalcular, Me.tsbActualizar, Me.tsbCancelar})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(243, 39)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbCalcular
        '
        Me.tsbCalcular.ForeColor = System.Drawing.Color.Black
        Me.tsbCalcular.Image = CType(resources.GetObject("tsbCalcular.Image"), System.Drawing.Image)
        Me.tsbCalcular.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbCalcular.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCalcular.Name = "tsbCalcular"
        Me.tsbCalcular.Size = New System.Drawing.Size(70, 36)
        Me.tsbCalcular.Text = "Calcular"
        Me.tsbCalcular.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tsbActualizar
        '
        Me.tsbActualizar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbActProgramada})
        Me.tsbActualizar.ForeColor = System.Drawing.Color.Black
        Me.tsbActualizar.Image = CType(resources.GetObject("tsbActualizar.Image"), System.Drawing.Image)
        Me.tsbActualizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbActualizar.Name = "tsbActualizar"
        Me.tsbActualizar.Size = New System.Drawing.Size(91, 36)
        Me.tsbActualizar.Text = "Actualizar"
        '
        'tsbActProgramada
        '
        Me.tsbActProgramada.Image = CType(resources.GetObject("tsbActProgramada.Image"), System.Drawing.Image)
        Me.tsbActProgramada.Name = "tsbActProgramada"
        Me.tsbActProgramada.Size = New System.Drawing.Size(204, 22)
        Me.tsbActProgramada.Text = "Programar Actualización"
        Me.tsbActProgramada.ToolTipText = "Actualización Programada"
        '
        'tsbCancelar
        '
        Me.tsbCancelar.ForeColor = System.Drawing.Color.Black
        Me.tsbCancelar.Image = My.Resources.Resources.cross
        Me.tsbCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbCancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCancelar.Name = "tsbCancelar"
        Me.tsbCancelar.Size = New System.Drawing.Size(73, 36)
        Me.tsbCancelar.Text = "Cancelar"
        '
        'splGrillaFiltros
        '
        Me.splGrillaFiltros.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splGrillaFiltros.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splGrillaFiltros.Location = New System.Drawing.Point(0, 0)
        Me.splGrillaFiltros.Name = "splGrillaFiltros"
        Me.splGrillaFiltros.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splGrillaFiltros.Panel1
        '
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.txtColor)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.lblProdPrecioVtaMenor)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.cbxFiltros)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.btnBuscarFiltro)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.btnExportar)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.tlpMostrar)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.lklTodos)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.chkTodos)
        Me.splGrillaFiltros.Panel1.Controls.Add(Me.lklNinguno)
        '
        'splGrillaFiltros.Panel2
        '
        Me.splGrillaFiltros.Panel2.Controls.Add(Me.dgvProductos)
        Me.splGrillaFiltros.Size = New System.Drawing.Size(650, 668)
        Me.splGrillaFiltros.SplitterDistance = 69
        Me.splGrillaFiltros.TabIndex = 177
        '
        'txtColor
        '
        Me.txtColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtColor.BackColor = System.Drawing.Color.OrangeRed
        Me.txtColor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtColor.Enabled = False
        Me.txtColor.Location = New System.Drawing.Point(402, 47)
        Me.txtColor.Name = "txtColor"
        Me.txtColor.Size = New System.Drawing.Size(12, 14)
        Me.txtColor.TabIndex = 180
        '
        'lblProdPrecioVtaMenor
        '
        Me.lblProdPrecioVtaMenor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProdPrecioVtaMenor.AutoSize = True
        Me.lblProdPrecioVtaMenor.Location = New System.Drawing.Point(416, 47)
        Me.lblProdPrecioVtaMenor.Name = "lblProdPrecioVtaMenor"
        Me.lblProdPrecioVtaMenor.Size = New System.Drawing.Size(222, 13)
        Me.lblProdPrecioVtaMenor.TabIndex = 179
        Me.lblProdPrecioVtaMenor.Text = "Precio Vta menor al Precio Calculable"
        '
        'cbxFiltros
        '
        Me.cbxFiltros.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFiltros.FormattingEnabled = True
        Me.cbxFiltros.Location = New System.Drawing.Point(13, 46)
        Me.cbxFiltros.Name = "cbxFiltros"
        Me.cbxFiltros.Size = New System.Drawing.Size(173, 21)
        Me.cbxFiltros.TabIndex = 178
        '
        'btnBuscarFiltro
        '
        Me.btnBuscarFiltro.Location = New System.Drawing.Point(192, 44)
        Me.btnBuscarFiltro.Name = "btnBuscarFiltro"
        Me.btnBuscarFiltro.Size = New System.Drawing.Size(67, 23)
        Me.btnBuscarFiltro.TabIndex = 177
        Me.btnBuscarFiltro.Text = "Filtrar"
        Me.btnBuscarFiltro.UseVisualStyleBackColor = True
        '
        'btnExportar
        '
        Me.btnExportar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportar.ContextMenuStrip = Me.cmsExportarCSV
        Me.btnExportar.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportar.ForeColor = System.Drawing.Color.Black
        Me.btnExportar.Image = CType(resources.GetObject("btnExportar.Image"), System.Drawing.Image)
        Me.btnExportar.Location = New System.Drawing.Point(604, 12)
        Me.btnExportar.Name = "btnExportar"
        Me.btnExportar.Size = New System.Drawing.Size(31, 26)
        Me.btnExportar.TabIndex = 18
        Me.btnExportar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExportar.UseVisualStyleBackColor = True
        '
        'tlpMostrar
        '
        Me.tlpMostrar.ColumnCount = 3
        Me.tlpMostrar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpMostrar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpMostrar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlpMostrar.Controls.Add(Me.lblListaSeleccionada, 2, 0)
        Me.tlpMostrar.Controls.Add(Me.lblCantidadProductos, 0, 0)
        Me.tlpMostrar.Controls.Add(Me.lblCantidadProdSeleccionados, 1, 0)
        Me.tlpMostrar.Location = New System.Drawing.Point(255, 12)
        Me.tlpMostrar.Name = "tlpMostrar"
        Me.tlpMostrar.RowCount = 1
        Me.tlpMostrar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMostrar.Size = New System.Drawing.Size(366, 27)
        Me.tlpMostrar.TabIndex = 176
        '
        'lblListaSeleccionada
        '
        Me.lblListaSeleccionada.AutoSize = True
        Me.lblListaSeleccionada.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblListaSeleccionada.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListaSeleccionada.Location = New System.Drawing.Point(221, 0)
        Me.lblListaSeleccionada.Name = "lblListaSeleccionada"
        Me.lblListaSeleccionada.Size = New System.Drawing.Size(142, 27)
        Me.lblListaSeleccionada.TabIndex = 176
        Me.lblListaSeleccionada.Text = "Lista Seleccionada"
        Me.lblListaSeleccionada.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCantidadProductos
        '
        Me.lblCantidadProductos.AutoSize = True
        Me.lblCantidadProductos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCantidadProductos.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCantidadProductos.Location = New System.Drawing.Point(3, 0)
        Me.lblCantidadProductos.Name = "lblCantidadProductos"
        Me.lblCantidadProductos.Size = New System.Drawing.Size(103, 27)
        Me.lblCantidadProductos.TabIndex = 175
        Me.lblCantidadProductos.Text = "Productos" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "# 134"
        Me.lblCantidadProductos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCantidadProdSeleccionados
        '
        Me.lblCantidadProdSeleccionados.AutoSize = True
        Me.lblCantidadProdSeleccionados.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCantidadProdSeleccionados.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCantidadProdSeleccionados.Location = New System.Drawing.Point(112, 0)
        Me.lblCantidadProdSeleccionados.Name = "lblCantidadProdSeleccionados"
        Me.lblCantidadProdSeleccionados.Size = New System.Drawing.Size(103, 27)
        Me.lblCantidadProdSeleccionados.TabIndex = 174
        Me.lblCantidadProdSeleccionados.Text = "Seleccionados" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "# 134"
        Me.lblCantidadProdSeleccionados.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lklTodos
        '
        Me.lklTodos.AutoSize = True
        Me.lklTodos.Location = New System.Drawing.Point(10, 18)
        Me.lklTodos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lklTodos.Name = "lklTodos"
        Me.lklTodos.Size = New System.Drawing.Size(40, 13)
        Me.lklTodos.TabIndex = 23
        Me.lklTodos.TabStop = True
        Me.lklTodos.Text = "Todos"
        '
        'chkTodos
        '
        Me.chkTodos.AutoSize = True
        Me.chkTodos.Location = New System.Drawing.Point(114, 18)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Size = New System.Drawing.Size(135, 17)
        Me.chkTodos.TabIndex = 18
        Me.chkTodos.Text = "Seleccionar Todos?"
        Me.chkTodos.UseVisualStyleBackColor = True
        Me.chkTodos.Visible = False
        '
        'lklNinguno
        '
        Me.lklNinguno.AutoSize = True
        Me.lklNinguno.Location = New System.Drawing.Point(54, 18)
        Me.lklNinguno.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lklNinguno.Name = "lklNinguno"
        Me.lklNinguno.Size = New System.Drawing.Size(53, 13)
        Me.lklNinguno.TabIndex = 24
        Me.lklNinguno.TabStop = True
        Me.lklNinguno.Text = "Ninguno"
        '
        'dgvProductos
        '
        Me.dgvProductos.AllowUserToAddRows = False
        Me.dgvProductos.AllowUserToDeleteRows = False
        Me.dgvProductos.AllowUserToOrderColumns = True
        Me.dgvProductos.AllowUserToResizeRows = False
        Me.dgvProductos.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(221, Byte), Integer))
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvProductos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvProductos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvProductos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.v_EsPrecioCalculado, Me.cod_bar, Me.cod_bar_proveedor, Me.descripcion, Me.StringRubro, Me.v_Marca, Me.vGrupo, Me.vPrecioActual, Me.vPrecioModificado, Me.v_FechaUltimaActu, Me.colPropiedades, Me.producto_id, Me.rubro_id, Me.marca_id, Me.grupo_id})
        Me.dgvProductos.ContextMenuStrip = Me.cmsProductos
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(156, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(36, Byte), Integer))
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(105, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvProductos.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvProductos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvProductos.Location = New System.Drawing.Point(0, 0)
        Me.dgvProductos.Name = "dgvProductos"
        Me.dgvProductos.ReadOnly = True
        Me.dgvProductos.RowHeadersVisible = False
        Me.dgvProductos.RowHeadersWidth = 51
        Me.dgvProductos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvProductos.Size = New System.Drawing.Size(650, 595)
        Me.dgvProductos.TabIndex = 0
        '
        'v_EsPrecioCalculado
        '
        Me.v_EsPrecioCalculado.DataPropertyName = "v_EsPrecioCalculado"
        Me.v_EsPrecioCalculado.HeaderText = "Calculado?"
        Me.v_EsPrecioCalculado.MinimumWidth = 6
        Me.v_EsPrecioCalculado.Name = "v_EsPrecioCalculado"
        Me.v_EsPrecioCalculado.ReadOnly = True
        Me.v_EsPrecioCalculado.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.v_EsPrecioCalculado.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.v_EsPrecioCalculado.ToolTipText = "Indica si el precio es calculado o es seteado"
        Me.v_EsPrecioCalculado.Width = 125
        '
        'cod_bar
        '
        Me.cod_bar.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cod_bar.DataPropertyName = "cod_bar"
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cod_bar.DefaultCellStyle = DataGridViewCellStyle3
        Me.cod_bar.HeaderText = "Código"
        Me.cod_bar.MinimumWidth = 6
        Me.cod_bar.Name = "cod_bar"
        Me.cod_bar.ReadOnly = True
        Me.cod_bar.Width = 72
        '
        'cod_bar_proveedor
        '
        Me.cod_bar_proveedor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cod_bar_proveedor.DataPropertyName = "cod_bar_proveedor"
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cod_bar_proveedor.DefaultCellStyle = DataGridViewCellStyle4
        Me.cod_bar_proveedor.HeaderText = "Cód.Prov."
        Me.cod_bar_proveedor.MinimumWidth = 6
        Me.cod_bar_proveedor.Name = "cod_bar_proveedor"
        Me.cod_bar_proveedor.ReadOnly = True
        Me.cod_bar_proveedor.Width = 88
        '
        'descripcion
        '
        Me.descripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.descripcion.DataPropertyName = "descripcion"
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descripcion.DefaultCellStyle = DataGridViewCellStyle5
        Me.descripcion.HeaderText = "Producto"
        Me.descripcion.MinimumWidth = 6
        Me.descripcion.Name = "descripcion"
        Me.descripcion.ReadOnly = True
        Me.descripcion.Width = 350
        '
        'StringRubro
        '
        Me.StringRubro.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.StringRubro.DataPropertyName = "StringRubro"
        Me.StringRubro.HeaderText = "Rubro"
        Me.StringRubro.MinimumWidth = 6
        Me.StringRubro.Name = "StringRubro"
        Me.StringRubro.ReadOnly = True
        Me.StringRubro.Visible = False
        Me.StringRubro.Width = 125
        '
        'v_Marca
        '
        Me.v_Marca.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.v_Marca.DataPropertyName = "v_Marca"
        Me.v_Marca.HeaderText = "Marca"
        Me.v_Marca.MinimumWidth = 6
        Me.v_Marca.Name = "v_Marca"
        Me.v_Marca.ReadOnly = True
        Me.v_Marca.Width = 125
        '
        'vGrupo
        '
        Me.vGrupo.DataPropertyName = "vGrupo"
        Me.vGrupo.HeaderText = "Grupo"
        Me.vGrupo.Name = "vGrupo"
        Me.vGrupo.ReadOnly = True
        '
        'vPrecioActual
        '
        Me.vPrecioActual.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.vPrecioActual.DataPropertyName = "vPrecioActual"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.Format = "C2"
        DataGridViewCellStyle6.NullValue = "0,00"
        Me.vPrecioActual.DefaultCellStyle = DataGridViewCellStyle6
        Me.vPrecioActual.HeaderText = "Precio"
        Me.vPrecioActual.MinimumWidth = 6
        Me.vPrecioActual.Name = "vPrecioActual"
        Me.vPrecioActual.ReadOnly = True
        Me.vPrecioActual.Width = 125
        '
        'vPrecioModificado
        '
        Me.vPrecioModificado.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.vPrecioModificado.DataPropertyName = "vPrecioModificado"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.Format = "C2"
        DataGridViewCellStyle7.NullValue = "0,00"
        Me.vPrecioModificado.DefaultCellStyle = DataGridViewCellStyle7
        Me.vPrecioModificado.HeaderText = "Nuevo Precio"
        Me.vPrecioModificado.MinimumWidth = 6
        Me.vPrecioModificado.Name = "vPrecioModificado"
        Me.vPrecioModificado.ReadOnly = True
        Me.vPrecioModificado.Width = 125
        '
        'v_FechaUltimaActu
        '
        Me.v_FechaUltimaActu.DataPropertyName = "v_FechaUltimaActu"
        DataGridViewCellStyle8.Format = "d"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.v_FechaUltimaActu.DefaultCellStyle = DataGridViewCellStyle8
        Me.v_FechaUltimaActu.HeaderText = "Actualizado"
        Me.v_FechaUltimaActu.MinimumWidth = 6
        Me.v_FechaUltimaActu.Name = "v_FechaUltimaActu"
        Me.v_FechaUltimaActu.ReadOnly = True
        Me.v_FechaUltimaActu.Width = 125
        '
        'colPropiedades
        '
        Me.colPropiedades.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPropiedades.DataPropertyName = "v_Propiedades"
        Me.colPropiedades.HeaderText = "Propiedades"
        Me.colPropiedades.MinimumWidth = 8
        Me.colPropiedades.Name = "colPropiedades"
        Me.colPropiedades.ReadOnly = True
        Me.colPropiedades.Width = 102
        '
        'producto_id
        '
        Me.producto_id.DataPropertyName = "producto_id"
        Me.producto_id.HeaderText = "producto_id"
        Me.producto_id.MinimumWidth = 6
        Me.producto_id.Name = "producto_id"
        Me.producto_id.ReadOnly = True
        Me.producto_id.Visible = False
        Me.producto_id.Width = 125
        '
        'rubro_id
        '
        Me.rubro_id.DataPropertyName = "rubro_id"
        Me.rubro_id.HeaderText = "rubro_id"
        Me.rubro_id.MinimumWidth = 6
        Me.rubro_id.Name = "rubro_id"
        Me.rubro_id.ReadOnly = True
        Me.rubro_id.Visible = False
        Me.rubro_id.Width = 125
        '
        'marca_id
        '
        Me.marca_id.DataPropertyName = "marca_id"
        Me.marca_id.HeaderText = "marca_id"
        Me.marca_id.MinimumWidth = 6
        Me.marca_id.Name = "marca_id"
        Me.marca_id.ReadOnly = True
        Me.marca_id.Visible = False
        Me.marca_id.Width = 125
        '
        'grupo_id
        '
        Me.grupo_id.HeaderText = "grupo_id"
        Me.grupo_id.Name = "grupo_id"
        Me.grupo_id.ReadOnly = True
        Me.grupo_id.Visible = False
        '
        'cmsProductos
        '
        Me.cmsProductos.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmsProductos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnBuscarDescripcion, Me.btnModificarProducto, Me.btnCopiarCod, Me.btnCopiarCodProv, Me.btnVerHistorialPrecios, Me.btnVolverPrecioAnt, Me.ToolStripSeparator2, Me.btnAsignarGrupo, Me.btnQuitarGrupro, Me.btnAgregarProdGrupo, Me.ToolStripSeparator1, Me.EtiquetasToolStripMenuItem})
        Me.cmsProductos.Name = "cmsProductos"
        Me.cmsProductos.Size = New System.Drawing.Size(246, 276)
        '
        'btnBuscarDescripcion
        '
        Me.btnBuscarDescripcion.Image = My.Resources.Resources.buscar
        Me.btnBuscarDescripcion.Name = "btnBuscarDescripcion"
        Me.btnBuscarDescripcion.Size = New System.Drawing.Size(245, 26)
        Me.btnBuscarDescripcion.Text = "Buscar Descripción"
        '
        'btnModificarProducto
        '
        Me.btnModificarProducto.Image = My.Resources.Resources.modif
        Me.btnModificarProducto.Name = "btnModificarProducto"
        Me.btnModificarProducto.Size = New System.Drawing.Size(245, 26)
        Me.btnModificarProducto.Text = "Modificar Producto"
        '
        'btnCopiarCod
        '
        Me.btnCopiarCod.Name = "btnCopiarCod"
        Me.btnCopiarCod.Size = New System.Drawing.Size(245, 26)
        Me.btnCopiarCod.Text = "Copiar Código"
        '
        'btnCopiarCodProv
        '
        Me.btnCopiarCodProv.Name = "btnCopiarCodProv"
        Me.btnCopiarCodProv.Size = New System.Drawing.Size(245, 26)
        Me.btnCopiarCodProv.Text = "Copiar Código Proveedor"
        '
        'btnVerHistorialPrecios
        '
        Me.btnVerHistorialPrecios.AutoSize = False
        Me.btnVerHistorialPrecios.Name = "btnVerHistorialPrecios"
        Me.btnVerHistorialPrecios.Size = New System.Drawing.Size(212, 26)
        Me.btnVerHistorialPrecios.Text = "Ver Historial de Precios"
        '
        'btnVolverPrecioAnt
        '
        Me.btnVolverPrecioAnt.Name = "btnVolverPrecioAnt"
        Me.btnVolverPrecioAnt.Size = New System.Drawing.Size(245, 26)
        Me.btnVolverPrecioAnt.Text = "Volver al Precio Anterior"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(242, 6)
        '
        'btnAsignarGrupo
        '
        Me.btnAsignarGrupo.Name = "btnAsignarGrupo"
        Me.btnAsignarGrupo.Size = New System.Drawing.Size(245, 26)
        Me.btnAsignarGrupo.Text = "Asignar Grupo"
        Me.btnAsignarGrupo.ToolTipText = "Asignar un grupo a los productos seleccionados"
        '
        'btnQuitarGrupro
        '
        Me.btnQuitarGrupro.Name = "btnQuitarGrupro"
        Me.btnQuitarGrupro.Size = New System.Drawing.Size(245, 26)
        Me.btnQuitarGrupro.Text = "Quitar del Grupo"
        '
        'btnAgregarProdGrupo
        '
        Me.btnAgregarProdGrupo.Name = "btnAgregarProdGrupo"
        Me.btnAgregarProdGrupo.Size = New System.Drawing.Size(245, 26)
        Me.btnAgregarProdGrupo.Text = "Agregar prod. del mismo grupo"
        Me.btnAgregarProdGrupo.ToolTipText = "Agregar los productos que pertenecen al mismo grupo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(242, 6)
        '
        'EtiquetasToolStripMenuItem
        '
        Me.EtiquetasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GondolaToolStripMenuItem, Me.VerduleriaToolStripMenuItem, Me.Oferta1ToolStripMenuItem, Me.Oferta2ToolStripMenuItem, Me.btnPrecioMayorista})
        Me.EtiquetasToolStripMenuItem.Name = "EtiquetasToolStripMenuItem"
        Me.EtiquetasToolStripMenuItem.Size = New System.Drawing.Size(245, 26)
        Me.EtiquetasToolStripMenuItem.Text = "Etiquetas"
        '
        'GondolaToolStripMenuItem
        '
        Me.GondolaToolStripMenuItem.Image = My.Resources.Resources.add
        Me.GondolaToolStripMenuItem.Name = "GondolaToolStripMenuItem"
        Me.GondolaToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.GondolaToolStripMenuItem.Text = "Agregar a Listado"
        '
        'VerduleriaToolStripMenuItem
        '
        Me.VerduleriaToolStripMenuItem.Name = "VerduleriaToolStripMenuItem"
        Me.VerduleriaToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.VerduleriaToolStripMenuItem.Text = "Verduleria"
        '
        'Oferta1ToolStripMenuItem
        '
        Me.Oferta1ToolStripMenuItem.Name = "Oferta1ToolStripMenuItem"
        Me.Oferta1ToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.Oferta1ToolStripMenuItem.Text = "Oferta 1"
        '
        'Oferta2ToolStripMenuItem
        '
        Me.Oferta2ToolStripMenuItem.Name = "Oferta2ToolStripMenuItem"
        Me.Oferta2ToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.Oferta2ToolStripMenuItem.Text = "Oferta 2"
        '
        'btnPrecioMayorista
        '
        Me.btnPrecioMayorista.Name = "btnPrecioMayorista"
        Me.btnPrecioMayorista.Size = New System.Drawing.Size(166, 22)
        Me.btnPrecioMayorista.Text = "Precio Mayorista"
        '
        'ErrorProvider2
        '
        Me.ErrorProvider2.ContainerControl = Me
        '
        'tmrBuscar
        '
        Me.tmrBuscar.Interval = 5000
        '
        'tpActPrecios
        '
        Me.tpActPrecios.Controls.Add(Me.spcTodo)
        Me.tpActPrecios.Location = New System.Drawing.Point(4, 22)
        Me.tpActPrecios.Name = "tpActPrecios"
        Me.tpActPrecios.Padding = New System.Windows.Forms.Padding(3)
        Me.tpActPrecios.Size = New System.Drawing.Size(979, 674)
        Me.tpActPrecios.TabIndex = 0
        Me.tpActPrecios.Text = "Actualización de Precios"
        Me.tpActPrecios.UseVisualStyleBackColor = True
        '
        'tbcActPrecios
        '
        Me.tbcActPrecios.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcActPrecios.Controls.Add(Me.tpActPrecios)
        Me.tbcActPrecios.Location = New System.Drawing.Point(-2, 0)
        Me.tbcActPrecios.Name = "tbcActPrecios"
        Me.tbcActPrecios.SelectedIndex = 0
        Me.tbcActPrecios.Size = New System.Drawing.Size(987, 700)
        Me.tbcActPrecios.TabIndex = 1
        '
        'cmsExportarCSV
        '
        Me.cmsExportarCSV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnExportarFormatoCSV})
        Me.cmsExportarCSV.Name = "cmsExportarCSV"
        Me.cmsExportarCSV.Size = New System.Drawing.Size(190, 48)
        '
        'btnExportarFormatoCSV
        '
        Me.btnExportarFormatoCSV.Name = "btnExportarFormatoCSV"
        Me.btnExportarFormatoCSV.Size = New System.Drawing.Size(189, 22)
        Me.btnExportarFormatoCSV.Text = "Exportar Formato CSV"
        Me.btnExportarFormatoCSV.ToolTipText = "Exportar Formato CSV para la Migración de Productos y Precios"
        '
        'FrmActualizacionPreciosProd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(985, 701)
        Me.Controls.Add(Me.tbcActPrecios)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(156, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(36, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1001, 600)
        Me.Name = "FrmActualizacionPreciosProd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Actualización de precios"
        Me.spcTodo.Panel1.ResumeLayout(False)
        Me.spcTodo.Panel2.ResumeLayout(False)
        CType(Me.spcTodo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcTodo.ResumeLayout(False)
        Me.flpTodo.ResumeLayout(False)
        Me.flpFiltros.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlListaPrecio.ResumeLayout(False)
        Me.pnlListaPrecio.PerformLayout()
        Me.pnlBuscarTxt.ResumeLayout(False)
        Me.pnlBuscarTxt.PerformLayout()
        Me.pnlRubro.ResumeLayout(False)
        Me.pnlRubro.PerformLayout()
        Me.pnlMarca.ResumeLayout(False)
        Me.pnlMarca.PerformLayout()
        Me.pnlProveedor.ResumeLayout(False)
        Me.pnlProveedor.PerformLayout()
        Me.pnlUltAct.ResumeLayout(False)
        Me.pnlUltAct.PerformLayout()
        Me.pnlStock.ResumeLayout(False)
        Me.pnlStock.PerformLayout()
        Me.pnlBuscarBtn.ResumeLayout(False)
        Me.flpModificarPrecios.ResumeLayout(False)
        Me.flpModificarPrecios.PerformLayout()
        Me.pnlOperacion.ResumeLayout(False)
        Me.pnlOperacion.PerformLayout()
        Me.pnlCategoriaModificacion.ResumeLayout(False)
        Me.pnlCategoriaModificacion.PerformLayout()
        Me.pnlRedondeo.ResumeLayout(False)
        Me.pnlRedondeo.PerformLayout()
        Me.pnlListasPrecios.ResumeLayout(False)
        Me.pnlListasPrecios.PerformLayout()
        Me.pnlBotones.ResumeLayout(False)
        Me.pnlCalcularActCancelar.ResumeLayout(False)
        Me.pnlCalcularActCancelar.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.splGrillaFiltros.Panel1.ResumeLayout(False)
        Me.splGrillaFiltros.Panel1.PerformLayout()
        Me.splGrillaFiltros.Panel2.ResumeLayout(False)
        CType(Me.splGrillaFiltros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splGrillaFiltros.ResumeLayout(False)
        Me.tlpMostrar.ResumeLayout(False)
        Me.tlpMostrar.PerformLayout()
        CType(Me.dgvProductos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsProductos.ResumeLayout(False)
        CType(Me.ErrorProvider2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpActPrecios.ResumeLayout(False)
        Me.tbcActPrecios.ResumeLayout(False)
        Me.cmsExportarCSV.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
