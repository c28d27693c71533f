Partial Class DlgProductosDetalle
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgProductosDetalle))
        Me.dgvProductos = New System.Windows.Forms.DataGridView()
        Me.colid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grupo_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodigo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGrupo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCostoBrutoAnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIvaAnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUtilidadAnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFletePorcAnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFleteImpAnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecioAnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipoPrecioAnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCostoBrutoAct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIvaAct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUtilidadAct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFletePorcAct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFleteImpAct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrecioAct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipoPrecioAct = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCalculadoCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colActualizarCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colAplicarBonifCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colSeleccFlete = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cmsProductos = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnDefinirTipoPrecio = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDefinirCalculado = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDefinirFijo = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDefinirOriginal = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDefinirPrecio = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDefinirUtilidad = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAsignarGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarDelGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.cbxActualizar = New System.Windows.Forms.ComboBox()
        Me.lblSelecc = New System.Windows.Forms.Label()
        Me.btnAplicarActualizar = New System.Windows.Forms.Button()
        Me.lblListaPrecioDef = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxTipoPrecio = New System.Windows.Forms.ComboBox()
        Me.btnAplicarTipoPrecio = New System.Windows.Forms.Button()
        Me.pnlRefVerde = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkAplicarBonif = New System.Windows.Forms.CheckBox()
        Me.chkTodosTipoProdCalculo = New System.Windows.Forms.CheckBox()
        Me.btnAplicarTipoProdCalculo = New System.Windows.Forms.Button()
        Me.lblTipoProdCalculo = New System.Windows.Forms.Label()
        Me.cbxTipoProdCalculo = New System.Windows.Forms.ComboBox()
        Me.cbxCompActualizar = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlValAct = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlValAnt = New System.Windows.Forms.Panel()
        Me.cbxListasDePrecio = New System.Windows.Forms.ComboBox()
        Me.lblListasDePrecio = New System.Windows.Forms.Label()
        Me.lblInfoPreciosYListaPrecios = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ErrorProvider2 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btnDefinirIVA = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvProductos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsProductos.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvProductos
        '
        Me.dgvProductos.AllowUserToAddRows = False
        Me.dgvProductos.AllowUserToDeleteRows = False
        Me.dgvProductos.AllowUserToResizeRows = False
        Me.dgvProductos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvProductos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgvProductos.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.dgvProductos.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvProductos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvProductos.ColumnHeadersHeight = 35
        Me.dgvProductos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colid, Me.grupo_id, Me.colCodigo, Me.colCantidad, Me.colDescripcion, Me.colGrupo, Me.colCostoBrutoAnt, Me.colIvaAnt, Me.colUtilidadAnt, Me.colFletePorcAnt, Me.colFleteImpAnt, Me.colPrecioAnt, Me.colTipoPrecioAnt, Me.colCostoBrutoAct, Me.colIvaAct, Me.colUtilidadAct, Me.colFletePorcAct, Me.colFleteImpAct, Me.colPrecioAct, Me.colTipoPrecioAct, Me.colCalculadoCheck, Me.colActualizarCheck, Me.colAplicarBonifCheck, Me.colSeleccFlete})
        Me.dgvProductos.ContextMenuStrip = Me.cmsProductos
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvProductos.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvProductos.Location = New System.Drawing.Point(12, 97)
        Me.dgvProductos.Name = "dgvProductos"
        Me.dgvProductos.ReadOnly = True
        Me.dgvProductos.RowHeadersVisible = False
        Me.dgvProductos.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgvProductos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvProductos.Size = New System.Drawing.Size(771, 406)
        Me.dgvProductos.TabIndex = 3
        '
        'colid
        '
        Me.colid.DataPropertyName = "producto_id"
        Me.colid.Frozen = True
        Me.colid.HeaderText = "prod_id"
        Me.colid.Name = "colid"
        Me.colid.ReadOnly = True
        Me.colid.Visible = False
        Me.colid.Width = 67
        '
        'grupo_id
        '
        Me.grupo_id.DataPropertyName = "grupo_id"
        Me.grupo_id.Frozen = True
        Me.grupo_id.HeaderText = "grupo_id"
        Me.grupo_id.Name = "grupo_id"
        Me.grupo_id.ReadOnly = True
        Me.grupo_id.Visible = False
        Me.grupo_id.Width = 73
        '
        'colCodigo
        '
        Me.colCodigo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.colCodigo.DataPropertyName = "cod_bar"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCodigo.DefaultCellStyle = DataGridViewCellStyle3
        Me.colCodigo.Frozen = True
        Me.colCodigo.HeaderText = "Código"
        Me.colCodigo.Name = "colCodigo"
        Me.colCodigo.ReadOnly = True
        Me.colCodigo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colCodigo.Width = 5
        '
        'colCantidad
        '
        Me.colCantidad.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.colCantidad.DataPropertyName = "cantidad"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.colCantidad.DefaultCellStyle = DataGridViewCellStyle4
        Me.colCantidad.Frozen = True
        Me.colCantidad.HeaderText = "#"
        Me.colCantidad.Name = "colCantidad"
        Me.colCantidad.ReadOnly = True
        Me.colCantidad.Width = 5
        '
        'colDescripcion
        '
        Me.colDescripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.colDescripcion.DataPropertyName = "descripcion"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colDescripcion.DefaultCellStyle = DataGridViewCellStyle5
        Me.colDescripcion.Frozen = True
        Me.colDescripcion.HeaderText = "Descripción"
        Me.colDescripcion.Name = "colDescripcion"
        Me.colDescripcion.ReadOnly = True
        Me.colDescripcion.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colDescripcion.Width = 5
        '
        'colGrupo
        '
        Me.colGrupo.DataPropertyName = "vGrupo"
        Me.colGrupo.Frozen = True
        Me.colGrupo.HeaderText = "Grupo"
        Me.colGrupo.Name = "colGrupo"
        Me.colGrupo.ReadOnly = True
        Me.colGrupo.Visible = False
        Me.colGrupo.Width = 61
        '
        'colCostoBrutoAnt
        '
        Me.colCostoBrutoAnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCostoBrutoAnt.DataPropertyName = "vCostoBrutoAnt"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = Nothing
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCostoBrutoAnt.DefaultCellStyle = DataGridViewCellStyle6
        Me.colCostoBrutoAnt.HeaderText = "Costo Bruto Ant."
        Me.colCostoBrutoAnt.Name = "colCostoBrutoAnt"
        Me.colCostoBrutoAnt.ReadOnly = True
        Me.colCostoBrutoAnt.Width = 83
        '
        'colIvaAnt
        '
        Me.colIvaAnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colIvaAnt.DataPropertyName = "v_ivaAntString"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.NullValue = Nothing
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colIvaAnt.DefaultCellStyle = DataGridViewCellStyle7
        Me.colIvaAnt.HeaderText = "IVA Ant."
        Me.colIvaAnt.Name = "colIvaAnt"
        Me.colIvaAnt.ReadOnly = True
        Me.colIvaAnt.Width = 66
        '
        'colUtilidadAnt
        '
        Me.colUtilidadAnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colUtilidadAnt.DataPropertyName = "v_utilidadAnt"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colUtilidadAnt.DefaultCellStyle = DataGridViewCellStyle8
        Me.colUtilidadAnt.HeaderText = "Utilidad Ant."
        Me.colUtilidadAnt.Name = "colUtilidadAnt"
        Me.colUtilidadAnt.ReadOnly = True
        Me.colUtilidadAnt.Width = 82
        '
        'colFletePorcAnt
        '
        Me.colFletePorcAnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFletePorcAnt.DataPropertyName = "vFletePorcAnt"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.NullValue = Nothing
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colFletePorcAnt.DefaultCellStyle = DataGridViewCellStyle9
        Me.colFletePorcAnt.HeaderText = "Flete % Ant."
        Me.colFletePorcAnt.Name = "colFletePorcAnt"
        Me.colFletePorcAnt.ReadOnly = True
        Me.colFletePorcAnt.Width = 64
        '
        'colFleteImpAnt
        '
        Me.colFleteImpAnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFleteImpAnt.DataPropertyName = "vFleteImpAnt"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.Format = "N2"
        DataGridViewCellStyle10.NullValue = Nothing
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colFleteImpAnt.DefaultCellStyle = DataGridViewCellStyle10
        Me.colFleteImpAnt.HeaderText = "Flete $ Ant."
        Me.colFleteImpAnt.Name = "colFleteImpAnt"
        Me.colFleteImpAnt.ReadOnly = True
        Me.colFleteImpAnt.Width = 62
        '
        'colPrecioAnt
        '
        Me.colPrecioAnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPrecioAnt.DataPropertyName = "vPrecioAnt"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.Format = "N2"
        DataGridViewCellStyle11.NullValue = Nothing
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colPrecioAnt.DefaultCellStyle = DataGridViewCellStyle11
        Me.colPrecioAnt.HeaderText = "Precio Ant."
        Me.colPrecioAnt.Name = "colPrecioAnt"
        Me.colPrecioAnt.ReadOnly = True
        Me.colPrecioAnt.Width = 78
        '
        'colTipoPrecioAnt
        '
        Me.colTipoPrecioAnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTipoPrecioAnt.DataPropertyName = "vTipoPrecioAnt"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colTipoPrecioAnt.DefaultCellStyle = DataGridViewCellStyle12
        Me.colTipoPrecioAnt.DividerWidth = 3
        Me.colTipoPrecioAnt.HeaderText = "Tipo Precio Ant."
        Me.colTipoPrecioAnt.MinimumWidth = 70
        Me.colTipoPrecioAnt.Name = "colTipoPrecioAnt"
        Me.colTipoPrecioAnt.ReadOnly = True
        Me.colTipoPrecioAnt.Width = 102
        '
        'colCostoBrutoAct
        '
        Me.colCostoBrutoAct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCostoBrutoAct.DataPropertyName = "vCostoBrutoAct"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.Format = "N2"
        DataGridViewCellStyle13.NullValue = Nothing
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCostoBrutoAct.DefaultCellStyle = DataGridViewCellStyle13
        Me.colCostoBrutoAct.HeaderText = "Costo Bruto Act."
        Me.colCostoBrutoAct.Name = "colCostoBrutoAct"
        Me.colCostoBrutoAct.ReadOnly = True
        Me.colCostoBrutoAct.Width = 83
        '
        'colIvaAct
        '
        Me.colIvaAct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colIvaAct.DataPropertyName = "vIvaActStr"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colIvaAct.DefaultCellStyle = DataGridViewCellStyle14
        Me.colIvaAct.HeaderText = "IVA Act."
        Me.colIvaAct.Name = "colIvaAct"
        Me.colIvaAct.ReadOnly = True
        Me.colIvaAct.Width = 66
        '
        'colUtilidadAct
        '
        Me.colUtilidadAct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colUtilidadAct.DataPropertyName = "vAdicUtilidad"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colUtilidadAct.DefaultCellStyle = DataGridViewCellStyle15
        Me.colUtilidadAct.HeaderText = "Utilidad Act."
        Me.colUtilidadAct.Name = "colUtilidadAct"
        Me.colUtilidadAct.ReadOnly = True
        Me.colUtilidadAct.Width = 82
        '
        'colFletePorcAct
        '
        Me.colFletePorcAct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFletePorcAct.DataPropertyName = "vFletePorcAct"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.NullValue = Nothing
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colFletePorcAct.DefaultCellStyle = DataGridViewCellStyle16
        Me.colFletePorcAct.HeaderText = "Flete % Act."
        Me.colFletePorcAct.Name = "colFletePorcAct"
        Me.colFletePorcAct.ReadOnly = True
        Me.colFletePorcAct.Width = 64
        '
        'colFleteImpAct
        '
        Me.colFleteImpAct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colFleteImpAct.DataPropertyName = "vFleteImpAct"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle17.Format = "N2"
        DataGridViewCellStyle17.NullValue = Nothing
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colFleteImpAct.DefaultCellStyle = DataGridViewCellStyle17
        Me.colFleteImpAct.HeaderText = "Flete $ Act."
        Me.colFleteImpAct.Name = "colFleteImpAct"
        Me.colFleteImpAct.ReadOnly = True
        Me.colFleteImpAct.Width = 62
        '
        'colPrecioAct
        '
        Me.colPrecioAct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colPrecioAct.DataPropertyName = "vPrecioVtaAct"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle18.Format = "N2"
        DataGridViewCellStyle18.NullValue = Nothing
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colPrecioAct.DefaultCellStyle = DataGridViewCellStyle18
        Me.colPrecioAct.HeaderText = "Precio Act."
        Me.colPrecioAct.Name = "colPrecioAct"
        Me.colPrecioAct.ReadOnly = True
        Me.colPrecioAct.Width = 78
        '
        'colTipoPrecioAct
        '
        Me.colTipoPrecioAct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colTipoPrecioAct.DataPropertyName = "vTipoPrecioAct"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colTipoPrecioAct.DefaultCellStyle = DataGridViewCellStyle19
        Me.colTipoPrecioAct.HeaderText = "Tipo de Precio Act."
        Me.colTipoPrecioAct.MinimumWidth = 70
        Me.colTipoPrecioAct.Name = "colTipoPrecioAct"
        Me.colTipoPrecioAct.ReadOnly = True
        Me.colTipoPrecioAct.Width = 96
        '
        'colCalculadoCheck
        '
        Me.colCalculadoCheck.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colCalculadoCheck.DataPropertyName = "vSeleccionadoCal"
        Me.colCalculadoCheck.HeaderText = "Calculado?"
        Me.colCalculadoCheck.Name = "colCalculadoCheck"
        Me.colCalculadoCheck.ReadOnly = True
        Me.colCalculadoCheck.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colCalculadoCheck.Visible = False
        Me.colCalculadoCheck.Width = 85
        '
        'colActualizarCheck
        '
        Me.colActualizarCheck.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colActualizarCheck.DataPropertyName = "vSeleccionadoAct"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colActualizarCheck.DefaultCellStyle = DataGridViewCellStyle20
        Me.colActualizarCheck.HeaderText = "Actualizar"
        Me.colActualizarCheck.Name = "colActualizarCheck"
        Me.colActualizarCheck.ReadOnly = True
        Me.colActualizarCheck.Width = 59
        '
        'colAplicarBonifCheck
        '
        Me.colAplicarBonifCheck.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colAplicarBonifCheck.DataPropertyName = "vSeleccAplicarBonif"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colAplicarBonifCheck.DefaultCellStyle = DataGridViewCellStyle21
        Me.colAplicarBonifCheck.HeaderText = "Aplicar Bonif."
        Me.colAplicarBonifCheck.Name = "colAplicarBonifCheck"
        Me.colAplicarBonifCheck.ReadOnly = True
        Me.colAplicarBonifCheck.Width = 68
        '
        'colSeleccFlete
        '
        Me.colSeleccFlete.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.colSeleccFlete.DataPropertyName = "vSeleccAplicarTipoProdCalculo"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSeleccFlete.DefaultCellStyle = DataGridViewCellStyle22
        Me.colSeleccFlete.HeaderText = "Aplicar Componente"
        Me.colSeleccFlete.Name = "colSeleccFlete"
        Me.colSeleccFlete.ReadOnly = True
        Me.colSeleccFlete.Width = 97
        '
        'cmsProductos
        '
        Me.cmsProductos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDefinirTipoPrecio, Me.btnDefinirPrecio, Me.btnDefinirUtilidad, Me.btnDefinirIVA, Me.btnAsignarGrupo, Me.btnQuitarDelGrupo})
        Me.cmsProductos.Name = "cmsProductos"
        Me.cmsProductos.Size = New System.Drawing.Size(188, 158)
        '
        'btnDefinirTipoPrecio
        '
        Me.btnDefinirTipoPrecio.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDefinirCalculado, Me.btnDefinirFijo, Me.btnDefinirOriginal})
        Me.btnDefinirTipoPrecio.Name = "btnDefinirTipoPrecio"
        Me.btnDefinirTipoPrecio.Size = New System.Drawing.Size(187, 22)
        Me.btnDefinirTipoPrecio.Text = "Definir Tipo de Precio"
        '
        'btnDefinirCalculado
        '
        Me.btnDefinirCalculado.Name = "btnDefinirCalculado"
        Me.btnDefinirCalculado.Size = New System.Drawing.Size(127, 22)
        Me.btnDefinirCalculado.Tag = "CALCULADO"
        Me.btnDefinirCalculado.Text = "Calculado"
        '
        'btnDefinirFijo
        '
        Me.btnDefinirFijo.Name = "btnDefinirFijo"
        Me.btnDefinirFijo.Size = New System.Drawing.Size(127, 22)
        Me.btnDefinirFijo.Tag = "FIJO"
        Me.btnDefinirFijo.Text = "Fijo"
        '
        'btnDefinirOriginal
        '
        Me.btnDefinirOriginal.Name = "btnDefinirOriginal"
        Me.btnDefinirOriginal.Size = New System.Drawing.Size(127, 22)
        Me.btnDefinirOriginal.Tag = "ORIGINAL"
        Me.btnDefinirOriginal.Text = "Original"
        '
        'btnDefinirPrecio
        '
        Me.btnDefinirPrecio.Name = "btnDefinirPrecio"
        Me.btnDefinirPrecio.Size = New System.Drawing.Size(187, 22)
        Me.btnDefinirPrecio.Text = "Definir Precio"
        '
        'btnDefinirUtilidad
        '
        Me.btnDefinirUtilidad.Name = "btnDefinirUtilidad"
        Me.btnDefinirUtilidad.Size = New System.Drawing.Size(187, 22)
        Me.btnDefinirUtilidad.Text = "Definir Utilidad"
        '
        'btnAsignarGrupo
        '
        Me.btnAsignarGrupo.Name = "btnAsignarGrupo"
        Me.btnAsignarGrupo.Size = New System.Drawing.Size(187, 22)
        Me.btnAsignarGrupo.Text = "Asignar Grupo"
        '
        'btnQuitarDelGrupo
        '
        Me.btnQuitarDelGrupo.Name = "btnQuitarDelGrupo"
        Me.btnQuitarDelGrupo.Size = New System.Drawing.Size(187, 22)
        Me.btnQuitarDelGrupo.Text = "Quitar del Grupo"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnAceptar, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancelar, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(613, 512)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 29)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAceptar.ForeColor = System.Drawing.Color.Black
        Me.btnAceptar.Location = New System.Drawing.Point(3, 3)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(78, 23)
        Me.btnAceptar.TabIndex = 0
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.ForeColor = System.Drawing.Color.Black
        Me.btnCancelar.Location = New System.Drawing.Point(88, 3)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(78, 23)
        Me.btnCancelar.TabIndex = 1
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 23)
        '
        'cbxActualizar
        '
        Me.cbxActualizar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxActualizar.FormattingEnabled = True
        Me.cbxActualizar.Items.AddRange(New Object() {"Todos", "Ninguno", "Solo Cambios"})
        Me.cbxActualizar.Location = New System.Drawing.Point(74, 2)
        Me.cbxActualizar.Name = "cbxActualizar"
        Me.cbxActualizar.Size = New System.Drawing.Size(99, 21)
        Me.cbxActualizar.TabIndex = 6
        '
        'lblSelecc
        '
        Me.lblSelecc.AutoSize = True
        Me.lblSelecc.Location = New System.Drawing.Point(14, 6)
        Me.lblSelecc.Name = "lblSelecc"
        Me.lblSelecc.Size = New System.Drawing.Size(56, 13)
        Me.lblSelecc.TabIndex = 7
        Me.lblSelecc.Text = "Actualizar:"
        '
        'btnAplicarActualizar
        '
        Me.btnAplicarActualizar.ForeColor = System.Drawing.Color.Black
        Me.btnAplicarActualizar.Location = New System.Drawing.Point(179, 1)
        Me.btnAplicarActualizar.Name = "btnAplicarActualizar"
        Me.btnAplicarActualizar.Size = New System.Drawing.Size(63, 23)
        Me.btnAplicarActualizar.TabIndex = 8
        Me.btnAplicarActualizar.Text = "Aplicar"
        Me.btnAplicarActualizar.UseVisualStyleBackColor = True
        '
        'lblListaPrecioDef
        '
        Me.lblListaPrecioDef.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblListaPrecioDef.AutoEllipsis = True
        Me.lblListaPrecioDef.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblListaPrecioDef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListaPrecioDef.Location = New System.Drawing.Point(248, 10)
        Me.lblListaPrecioDef.Name = "lblListaPrecioDef"
        Me.lblListaPrecioDef.Size = New System.Drawing.Size(267, 27)
        Me.lblListaPrecioDef.TabIndex = 12
        Me.lblListaPrecioDef.Text = "(Lista de Precios Defecto)"
        Me.lblListaPrecioDef.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(521, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Tipo de Precio:"
        '
        'cbxTipoPrecio
        '
        Me.cbxTipoPrecio.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxTipoPrecio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoPrecio.FormattingEnabled = True
        Me.cbxTipoPrecio.Location = New System.Drawing.Point(603, 3)
        Me.cbxTipoPrecio.Name = "cbxTipoPrecio"
        Me.cbxTipoPrecio.Size = New System.Drawing.Size(111, 21)
        Me.cbxTipoPrecio.TabIndex = 13
        '
        'btnAplicarTipoPrecio
        '
        Me.btnAplicarTipoPrecio.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAplicarTipoPrecio.ForeColor = System.Drawing.Color.Black
        Me.btnAplicarTipoPrecio.Location = New System.Drawing.Point(720, 2)
        Me.btnAplicarTipoPrecio.Name = "btnAplicarTipoPrecio"
        Me.btnAplicarTipoPrecio.Size = New System.Drawing.Size(63, 23)
        Me.btnAplicarTipoPrecio.TabIndex = 14
        Me.btnAplicarTipoPrecio.Text = "Aplicar"
        Me.btnAplicarTipoPrecio.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAplicarTipoPrecio.UseVisualStyleBackColor = True
        '
        'pnlRefVerde
        '
        Me.pnlRefVerde.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlRefVerde.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlRefVerde.Location = New System.Drawing.Point(12, 509)
        Me.pnlRefVerde.Name = "pnlRefVerde"
        Me.pnlRefVerde.Size = New System.Drawing.Size(18, 18)
        Me.pnlRefVerde.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 512)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(179, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Valores que sufrieron modificaciones"
        '
        'chkAplicarBonif
        '
        Me.chkAplicarBonif.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAplicarBonif.AutoSize = True
        Me.chkAplicarBonif.Location = New System.Drawing.Point(626, 31)
        Me.chkAplicarBonif.Name = "chkAplicarBonif"
        Me.chkAplicarBonif.Size = New System.Drawing.Size(157, 17)
        Me.chkAplicarBonif.TabIndex = 17
        Me.chkAplicarBonif.Text = "Aplicar Bonif. al Costo Bruto"
        Me.chkAplicarBonif.UseVisualStyleBackColor = True
        '
        'chkTodosTipoProdCalculo
        '
        Me.chkTodosTipoProdCalculo.AutoSize = True
        Me.chkTodosTipoProdCalculo.Location = New System.Drawing.Point(83, 50)
        Me.chkTodosTipoProdCalculo.Name = "chkTodosTipoProdCalculo"
        Me.chkTodosTipoProdCalculo.Size = New System.Drawing.Size(95, 17)
        Me.chkTodosTipoProdCalculo.TabIndex = 17
        Me.chkTodosTipoProdCalculo.Text = "Selecc. Todos"
        Me.chkTodosTipoProdCalculo.UseVisualStyleBackColor = True
        '
        'btnAplicarTipoProdCalculo
        '
        Me.btnAplicarTipoProdCalculo.ForeColor = System.Drawing.Color.Black
        Me.btnAplicarTipoProdCalculo.Location = New System.Drawing.Point(179, 27)
        Me.btnAplicarTipoProdCalculo.Name = "btnAplicarTipoProdCalculo"
        Me.btnAplicarTipoProdCalculo.Size = New System.Drawing.Size(63, 23)
        Me.btnAplicarTipoProdCalculo.TabIndex = 18
        Me.btnAplicarTipoProdCalculo.Text = "Aplicar"
        Me.btnAplicarTipoProdCalculo.UseVisualStyleBackColor = True
        '
        'lblTipoProdCalculo
        '
        Me.lblTipoProdCalculo.AutoSize = True
        Me.lblTipoProdCalculo.Location = New System.Drawing.Point(2, 31)
        Me.lblTipoProdCalculo.Name = "lblTipoProdCalculo"
        Me.lblTipoProdCalculo.Size = New System.Drawing.Size(70, 13)
        Me.lblTipoProdCalculo.TabIndex = 19
        Me.lblTipoProdCalculo.Text = "Componente:"
        '
        'cbxTipoProdCalculo
        '
        Me.cbxTipoProdCalculo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoProdCalculo.FormattingEnabled = True
        Me.cbxTipoProdCalculo.Items.AddRange(New Object() {"Todos", "Ninguno", "Solo Cambios"})
        Me.cbxTipoProdCalculo.Location = New System.Drawing.Point(74, 28)
        Me.cbxTipoProdCalculo.Name = "cbxTipoProdCalculo"
        Me.cbxTipoProdCalculo.Size = New System.Drawing.Size(99, 21)
        Me.cbxTipoProdCalculo.TabIndex = 20
        '
        'cbxCompActualizar
        '
        Me.cbxCompActualizar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxCompActualizar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCompActualizar.FormattingEnabled = True
        Me.cbxCompActualizar.Location = New System.Drawing.Point(384, 47)
        Me.cbxCompActualizar.Name = "cbxCompActualizar"
        Me.cbxCompActualizar.Size = New System.Drawing.Size(131, 21)
        Me.cbxCompActualizar.TabIndex = 21
        Me.cbxCompActualizar.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(245, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Componentes a Actualizar:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(275, 526)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Valores Actuales"
        '
        'pnlValAct
        '
        Me.pnlValAct.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlValAct.BackColor = System.Drawing.Color.Salmon
        Me.pnlValAct.Location = New System.Drawing.Point(254, 525)
        Me.pnlValAct.Name = "pnlValAct"
        Me.pnlValAct.Size = New System.Drawing.Size(15, 15)
        Me.pnlValAct.TabIndex = 23
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(275, 507)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Valores Anteriores"
        '
        'pnlValAnt
        '
        Me.pnlValAnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlValAnt.BackColor = System.Drawing.Color.YellowGreen
        Me.pnlValAnt.Location = New System.Drawing.Point(254, 506)
        Me.pnlValAnt.Name = "pnlValAnt"
        Me.pnlValAnt.Size = New System.Drawing.Size(15, 15)
        Me.pnlValAnt.TabIndex = 25
        '
        'cbxListasDePrecio
        '
        Me.cbxListasDePrecio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxListasDePrecio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxListasDePrecio.FormattingEnabled = True
        Me.cbxListasDePrecio.Location = New System.Drawing.Point(336, 7)
        Me.cbxListasDePrecio.Name = "cbxListasDePrecio"
        Me.cbxListasDePrecio.Size = New System.Drawing.Size(167, 21)
        Me.cbxListasDePrecio.TabIndex = 27
        Me.cbxListasDePrecio.Visible = False
        '
        'lblListasDePrecio
        '
        Me.lblListasDePrecio.AutoSize = True
        Me.lblListasDePrecio.Location = New System.Drawing.Point(245, 11)
        Me.lblListasDePrecio.Name = "lblListasDePrecio"
        Me.lblListasDePrecio.Size = New System.Drawing.Size(85, 13)
        Me.lblListasDePrecio.TabIndex = 28
        Me.lblListasDePrecio.Text = "Listas de Precio:"
        '
        'lblInfoPreciosYListaPrecios
        '
        Me.lblInfoPreciosYListaPrecios.AutoSize = True
        Me.lblInfoPreciosYListaPrecios.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfoPreciosYListaPrecios.ForeColor = System.Drawing.Color.Red
        Me.lblInfoPreciosYListaPrecios.Location = New System.Drawing.Point(2, 81)
        Me.lblInfoPreciosYListaPrecios.Name = "lblInfoPreciosYListaPrecios"
        Me.lblInfoPreciosYListaPrecios.Size = New System.Drawing.Size(185, 13)
        Me.lblInfoPreciosYListaPrecios.TabIndex = 29
        Me.lblInfoPreciosYListaPrecios.Text = "*Info Precios y Lista de Precios"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ErrorProvider2
        '
        Me.ErrorProvider2.ContainerControl = Me
        '
        'btnDefinirIVA
        '
        Me.btnDefinirIVA.Name = "btnDefinirIVA"
        Me.btnDefinirIVA.Size = New System.Drawing.Size(187, 22)
        Me.btnDefinirIVA.Text = "Definir IVA"
        '
        'DlgProductosDetalle
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(795, 561)
        Me.Controls.Add(Me.lblInfoPreciosYListaPrecios)
        Me.Controls.Add(Me.lblListasDePrecio)
        Me.Controls.Add(Me.cbxListasDePrecio)
        Me.Controls.Add(Me.pnlValAct)
        Me.Controls.Add(Me.pnlValAnt)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbxCompActualizar)
        Me.Controls.Add(Me.cbxTipoProdCalculo)
        Me.Controls.Add(Me.lblTipoProdCalculo)
        Me.Controls.Add(Me.btnAplicarTipoProdCalculo)
        Me.Controls.Add(Me.chkTodosTipoProdCalculo)
        Me.Controls.Add(Me.chkAplicarBonif)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pnlRefVerde)
        Me.Controls.Add(Me.btnAplicarTipoPrecio)
        Me.Controls.Add(Me.cbxTipoPrecio)
        Me.Controls.Add(Me.lblListaPrecioDef)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAplicarActualizar)
        Me.Controls.Add(Me.lblSelecc)
        Me.Controls.Add(Me.cbxActualizar)
        Me.Controls.Add(Me.dgvProductos)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "DlgProductosDetalle"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Productos"
        CType(Me.dgvProductos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsProductos.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
