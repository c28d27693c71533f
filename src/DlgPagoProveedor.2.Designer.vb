<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgPagoProveedor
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCancelarCheque = New System.Windows.Forms.Button()
        Me.btnAgregarCheque = New System.Windows.Forms.Button()
        Me.pnlFondo = New System.Windows.Forms.Panel()
        Me.gbxPago = New System.Windows.Forms.GroupBox()
        Me.cbxFormaPago = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblImporte = New System.Windows.Forms.Label()
        Me.txtImporte = New System.Windows.Forms.TextBox()
        Me.lklBilletes = New System.Windows.Forms.LinkLabel()
        Me.chkDeposito = New System.Windows.Forms.CheckBox()
        Me.GBCheque = New System.Windows.Forms.GroupBox()
        Me.btnBuscarCheques = New System.Windows.Forms.Button()
        Me.pnlChequePropio = New System.Windows.Forms.Panel()
        Me.txtNroCheque = New System.Windows.Forms.TextBox()
        Me.cbxCuenta = New System.Windows.Forms.ComboBox()
        Me.dtpEmision = New System.Windows.Forms.DateTimePicker()
        Me.lblEmision = New System.Windows.Forms.Label()
        Me.lblBancoNombre = New System.Windows.Forms.Label()
        Me.lblBanco = New System.Windows.Forms.Label()
        Me.dtpVencimiento = New System.Windows.Forms.DateTimePicker()
        Me.lblVencimiento = New System.Windows.Forms.Label()
        Me.lblChequeNro = New System.Windows.Forms.Label()
        Me.dgvPagoProvCheques = New System.Windows.Forms.DataGridView()
        Me.colChNro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colChImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colChBanco = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colChEmision = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colChPago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsCheques = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnModificarCheque = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnQuitarCheque = New System.Windows.Forms.ToolStripMenuItem()
        Me.GBProveedorCuenta = New System.Windows.Forms.GroupBox()
        Me.cbxCuentaDestino = New System.Windows.Forms.ComboBox()
        Me.cbxCuentaOrigen = New System.Windows.Forms.ComboBox()
        Me.cbxUsuario = New System.Windows.Forms.ComboBox()
        Me.dtpFechahoraProvCuenta = New System.Windows.Forms.DateTimePicker()
        Me.txtNroReferencia = New System.Windows.Forms.TextBox()
        Me.lblCuentaDestino = New System.Windows.Forms.Label()
        Me.lblCuentaOrigen = New System.Windows.Forms.Label()
        Me.lblRealizadoPor = New System.Windows.Forms.Label()
        Me.lblFechaHora = New System.Windows.Forms.Label()
        Me.lblNroRef = New System.Windows.Forms.Label()
        Me.erpError = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlFondo.SuspendLayout()
        Me.gbxPago.SuspendLayout()
        Me.GBCheque.SuspendLayout()
        Me.pnlChequePropio.SuspendLayout()
        CType(Me.dgvPagoProvCheques, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsCheques.SuspendLayout()
        Me.GBProveedorCuenta.SuspendLayout()
        CType(Me.erpError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnAceptar, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancelar, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(282, 346)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAceptar.Location = New System.Drawing.Point(3, 3)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(78, 23)
        Me.btnAceptar.TabIndex = 0
        Me.btnAceptar.Text = "Aceptar"
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(88, 3)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(78, 23)
        Me.btnCancelar.TabIndex = 1
        Me.btnCancelar.Text = "Cancelar"
        '
        'btnCancelarCheque
        '
        Me.btnCancelarCheque.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarCheque.Image = My.Resources.Resources.cross
        Me.btnCancelarCheque.Location = New System.Drawing.Point(390, 35)
        Me.btnCancelarCheque.Name = "btnCancelarCheque"
        Me.btnCancelarCheque.Size = New System.Drawing.Size(28, 26)
        Me.btnCancelarCheque.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.btnCancelarCheque, "Cancelar")
        Me.btnCancelarCheque.UseVisualStyleBackColor = True
        '
        'btnAgregarCheque
        '
        Me.btnAgregarCheque.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarCheque.Image = My.Resources.Resources.add
        Me.btnAgregarCheque.Location = New System.Drawing.Point(360, 35)
        Me.btnAgregarCheque.Name = "btnAgregarCheque"
        Me.btnAgregarCheque.Size = New System.Drawing.Size(28, 26)
        Me.btnAgregarCheque.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.btnAgregarCheque, "Agregar")
        Me.btnAgregarCheque.UseVisualStyleBackColor = True
        '
        'pnlFondo
        '
        Me.pnlFondo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFondo.Controls.Add(Me.gbxPago)
        Me.pnlFondo.Controls.Add(Me.GBCheque)
        Me.pnlFondo.Controls.Add(Me.GBProveedorCuenta)
        Me.pnlFondo.Location = New System.Drawing.Point(0, 1)
        Me.pnlFondo.Name = "pnlFondo"
        Me.pnlFondo.Size = New System.Drawing.Size(457, 339)
        Me.pnlFondo.TabIndex = 0
        '
        'gbxPago
        '
        Me.gbxPago.Controls.Add(Me.cbxFormaPago)
        Me.gbxPago.Controls.Add(Me.Label2)
        Me.gbxPago.Controls.Add(Me.lblImporte)
        Me.gbxPago.Controls.Add(Me.txtImporte)
        Me.gbxPago.Controls.Add(Me.lklBilletes)
        Me.gbxPago.Controls.Add(Me.chkDeposito)
        Me.gbxPago.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbxPago.Location = New System.Drawing.Point(12, 11)
        Me.gbxPago.Name = "gbxPago"
        Me.gbxPago.Size = New System.Drawing.Size(435, 92)
        Me.gbxPago.TabIndex = 31
        Me.gbxPago.TabStop = False
        Me.gbxPago.Text = "Pago"
        '
        'cbxFormaPago
        '
        Me.cbxFormaPago.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFormaPago.FormattingEnabled = True
        Me.cbxFormaPago.Location = New System.Drawing.Point(75, 22)
        Me.cbxFormaPago.Name = "cbxFormaPago"
        Me.cbxFormaPago.Size = New System.Drawing.Size(350, 21)
        Me.cbxFormaPago.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(17, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Forma:"
        '
        'lblImporte
        '
        Me.lblImporte.AutoSize = True
        Me.lblImporte.ForeColor = System.Drawing.Color.White
        Me.lblImporte.Location = New System.Drawing.Point(7, 57)
        Me.lblImporte.Name = "lblImporte"
        Me.lblImporte.Size = New System.Drawing.Size(58, 13)
        Me.lblImporte.TabIndex = 9
        Me.lblImporte.Text = "Importe:"
        '
        'txtImporte
        '
        Me.txtImporte.Location = New System.Drawing.Point(75, 54)
        Me.txtImporte.Name = "txtImporte"
        Me.txtImporte.Size = New System.Drawing.Size(97, 21)
        Me.txtImporte.TabIndex = 10
        '
        'lklBilletes
        '
        Me.lklBilletes.AutoSize = True
        Me.lklBilletes.LinkColor = System.Drawing.Color.LightSteelBlue
        Me.lklBilletes.Location = New System.Drawing.Point(309, 57)
        Me.lklBilletes.Name = "lklBilletes"
        Me.lklBilletes.Size = New System.Drawing.Size(48, 13)
        Me.lklBilletes.TabIndex = 15
        Me.lklBilletes.TabStop = True
        Me.lklBilletes.Text = "Billetes"
        '
        'chkDeposito
        '
        Me.chkDeposito.AutoSize = True
        Me.chkDeposito.Location = New System.Drawing.Point(224, 56)
        Me.chkDeposito.Name = "chkDeposito"
        Me.chkDeposito.Size = New System.Drawing.Size(76, 17)
        Me.chkDeposito.TabIndex = 14
        Me.chkDeposito.Text = "Depósito"
        Me.chkDeposito.UseVisualStyleBackColor = True
        '
        'GBCheque
        '
        Me.GBCheque.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBCheque.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GBCheque.Controls.Add(Me.btnBuscarCheques)
        Me.GBCheque.Controls.Add(Me.pnlChequePropio)
        Me.GBCheque.Controls.Add(Me.dgvPagoProvCheques)
        Me.GBCheque.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GBCheque.Location = New System.Drawing.Point(13, 109)
        Me.GBCheque.Name = "GBCheque"
        Me.GBCheque.Size = New System.Drawing.Size(434, 227)
        Me.GBCheque.TabIndex = 16
        Me.GBCheque.TabStop = False
        Me.GBCheque.Text = "Cheque"
        '
        'btnBuscarCheques
        '
        Me.btnBuscarCheques.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBuscarCheques.Image = My.Resources.Resources.buscar
        Me.btnBuscarCheques.Location = New System.Drawing.Point(18, 21)
        Me.btnBuscarCheques.Name = "btnBuscarCheques"
        Me.btnBuscarCheques.Size = New System.Drawing.Size(166, 23)
        Me.btnBuscarCheques.TabIndex = 15
        Me.btnBuscarCheques.Text = "Buscar Cheques"
        Me.btnBuscarCheques.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarCheques.UseVisualStyleBackColor = True
        '
        'pnlChequePropio
        '
        Me.pnlChequePropio.Controls.Add(Me.txtNroCheque)
        Me.pnlChequePropio.Controls.Add(Me.btnCancelarCheque)
        Me.pnlChequePropio.Controls.Add(Me.cbxCuenta)
        Me.pnlChequePropio.Controls.Add(Me.btnAgregarCheque)
        Me.pnlChequePropio.Controls.Add(Me.dtpEmision)
        Me.pnlChequePropio.Controls.Add(Me.lblEmision)
        Me.pnlChequePropio.Controls.Add(Me.lblBancoNombre)
        Me.pnlChequePropio.Controls.Add(Me.lblBanco)
        Me.pnlChequePropio.Controls.Add(Me.dtpVencimiento)
        Me.pnlChequePropio.Controls.Add(Me.lblVencimiento)
        Me.pnlChequePropio.Controls.Add(Me.lblChequeNro)
        Me.pnlChequePropio.Location = New System.Drawing.Point(6, 16)
        Me.pnlChequePropio.Name = "pnlChequePropio"
        Me.pnlChequePropio.Size = New System.Drawing.Size(422, 65)
        Me.pnlChequePropio.TabIndex = 16
        '
        'txtNroCheque
        '
        Me.txtNroCheque.Location = New System.Drawing.Point(71, 8)
        Me.txtNroCheque.Name = "txtNroCheque"
        Me.txtNroCheque.Size = New System.Drawing.Size(107, 21)
        Me.txtNroCheque.TabIndex = 4
        '
        'cbxCuenta
        '
        Me.cbxCuenta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCuenta.DropDownWidth = 350
        Me.cbxCuenta.FormattingEnabled = True
        Me.cbxCuenta.Location = New System.Drawing.Point(243, 8)
        Me.cbxCuenta.Name = "cbxCuenta"
        Me.cbxCuenta.Size = New System.Drawing.Size(175, 21)
        Me.cbxCuenta.TabIndex = 1
        '
        'dtpEmision
        '
        Me.dtpEmision.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEmision.Location = New System.Drawing.Point(71, 38)
        Me.dtpEmision.Name = "dtpEmision"
        Me.dtpEmision.Size = New System.Drawing.Size(107, 21)
        Me.dtpEmision.TabIndex = 2
        '
        'lblEmision
        '
        Me.lblEmision.AutoSize = True
        Me.lblEmision.ForeColor = System.Drawing.Color.White
        Me.lblEmision.Location = New System.Drawing.Point(9, 42)
        Me.lblEmision.Name = "lblEmision"
        Me.lblEmision.Size = New System.Drawing.Size(56, 13)
        Me.lblEmision.TabIndex = 4
        Me.lblEmision.Text = "Emisión:"
        '
        'lblBancoNombre
        '
        Me.lblBancoNombre.AutoSize = True
        Me.lblBancoNombre.ForeColor = System.Drawing.Color.White
        Me.lblBancoNombre.Location = New System.Drawing.Point(243, 12)
        Me.lblBancoNombre.Name = "lblBancoNombre"
        Me.lblBancoNombre.Size = New System.Drawing.Size(91, 13)
        Me.lblBancoNombre.TabIndex = 0
        Me.lblBancoNombre.Text = "Nombre Banco"
        '
        'lblBanco
        '
        Me.lblBanco.AutoSize = True
        Me.lblBanco.ForeColor = System.Drawing.Color.White
        Me.lblBanco.Location = New System.Drawing.Point(184, 12)
        Me.lblBanco.Name = "lblBanco"
        Me.lblBanco.Size = New System.Drawing.Size(53, 13)
        Me.lblBanco.TabIndex = 2
        Me.lblBanco.Text = "Cuenta:"
        '
        'dtpVencimiento
        '
        Me.dtpVencimiento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimiento.Location = New System.Drawing.Point(243, 38)
        Me.dtpVencimiento.Name = "dtpVencimiento"
        Me.dtpVencimiento.Size = New System.Drawing.Size(107, 21)
        Me.dtpVencimiento.TabIndex = 3
        '
        'lblVencimiento
        '
        Me.lblVencimiento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVencimiento.AutoSize = True
        Me.lblVencimiento.ForeColor = System.Drawing.Color.White
        Me.lblVencimiento.Location = New System.Drawing.Point(197, 44)
        Me.lblVencimiento.Name = "lblVencimiento"
        Me.lblVencimiento.Size = New System.Drawing.Size(40, 13)
        Me.lblVencimiento.TabIndex = 12
        Me.lblVencimiento.Text = "Pago:"
        Me.lblVencimiento.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblChequeNro
        '
        Me.lblChequeNro.AutoSize = True
        Me.lblChequeNro.ForeColor = System.Drawing.Color.White
        Me.lblChequeNro.Location = New System.Drawing.Point(33, 12)
        Me.lblChequeNro.Name = "lblChequeNro"
        Me.lblChequeNro.Size = New System.Drawing.Size(32, 13)
        Me.lblChequeNro.TabIndex = 2
        Me.lblChequeNro.Text = "Nro:"
        '
        'dgvPagoProvCheques
        '
        Me.dgvPagoProvCheques.AllowUserToAddRows = False
        Me.dgvPagoProvCheques.AllowUserToDeleteRows = False
        Me.dgvPagoProvCheques.AllowUserToResizeRows = False
        Me.dgvPagoProvCheques.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPagoProvCheques.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dgvPagoProvCheques.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvPagoProvCheques.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPagoProvCheques.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChNro, Me.colChImporte, Me.colChBanco, Me.colChEmision, Me.colChPago})
        Me.dgvPagoProvCheques.ContextMenuStrip = Me.cmsCheques
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(84, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvPagoProvCheques.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPagoProvCheques.Location = New System.Drawing.Point(6, 87)
        Me.dgvPagoProvCheques.Name = "dgvPagoProvCheques"
        Me.dgvPagoProvCheques.ReadOnly = True
        Me.dgvPagoProvCheques.RowHeadersVisible = False
        Me.dgvPagoProvCheques.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPagoProvCheques.Size = New System.Drawing.Size(422, 136)
        Me.dgvPagoProvCheques.TabIndex = 13
        '
        'colChNro
        '
        Me.colChNro.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colChNro.DataPropertyName = "v_NroCheque"
        Me.colChNro.HeaderText = "Nro"
        Me.colChNro.Name = "colChNro"
        Me.colChNro.ReadOnly = True
        Me.colChNro.Width = 52
        '
        'colChImporte
        '
        Me.colChImporte.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colChImporte.DataPropertyName = "importe"
        Me.colChImporte.HeaderText = "Importe"
        Me.colChImporte.Name = "colChImporte"
        Me.colChImporte.ReadOnly = True
        Me.colChImporte.Width = 78
        '
        'colChBanco
        '
        Me.colChBanco.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colChBanco.DataPropertyName = "v_BancoCheque"
        Me.colChBanco.HeaderText = "Banco"
        Me.colChBanco.Name = "colChBanco"
        Me.colChBanco.ReadOnly = True
        Me.colChBanco.Width = 67
        '
        'colChEmision
        '
        Me.colChEmision.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colChEmision.DataPropertyName = "v_EmisionCheque"
        Me.colChEmision.HeaderText = "Emisión"
        Me.colChEmision.Name = "colChEmision"
        Me.colChEmision.ReadOnly = True
        Me.colChEmision.Width = 76
        '
        'colChPago
        '
        Me.colChPago.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colChPago.DataPropertyName = "v_FechaPagoCheque"
        Me.colChPago.HeaderText = "Pago"
        Me.colChPago.Name = "colChPago"
        Me.colChPago.ReadOnly = True
        Me.colChPago.Width = 60
        '
        'cmsCheques
        '
        Me.cmsCheques.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnModificarCheque, Me.btnQuitarCheque})
        Me.cmsCheques.Name = "cmsCheques"
        Me.cmsCheques.Size = New System.Drawing.Size(126, 48)
        '
        'btnModificarCheque
        '
        Me.btnModificarCheque.Image = My.Resources.Resources.modif
        Me.btnModificarCheque.Name = "btnModificarCheque"
        Me.btnModificarCheque.Size = New System.Drawing.Size(125, 22)
        Me.btnModificarCheque.Text = "Modificar"
        '
        'btnQuitarCheque
        '
        Me.btnQuitarCheque.Image = My.Resources.Resources.borrar
        Me.btnQuitarCheque.Name = "btnQuitarCheque"
        Me.btnQuitarCheque.Size = New System.Drawing.Size(125, 22)
        Me.btnQuitarCheque.Text = "Quitar"
        '
        'GBProveedorCuenta
        '
        Me.GBProveedorCuenta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBProveedorCuenta.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GBProveedorCuenta.Controls.Add(Me.cbxCuentaDestino)
        Me.GBProveedorCuenta.Controls.Add(Me.cbxCuentaOrigen)
        Me.GBProveedorCuenta.Controls.Add(Me.cbxUsuario)
        Me.GBProveedorCuenta.Controls.Add(Me.dtpFechahoraProvCuenta)
        Me.GBProveedorCuenta.Controls.Add(Me.txtNroReferencia)
        Me.GBProveedorCuenta.Controls.Add(Me.lblCuentaDestino)
        Me.GBProveedorCuenta.Controls.Add(Me.lblCuentaOrigen)
        Me.GBProveedorCuenta.Controls.Add(Me.lblRealizadoPor)
        Me.GBProveedorCuenta.Controls.Add(Me.lblFechaHora)
        Me.GBProveedorCuenta.Controls.Add(Me.lblNroRef)
        Me.GBProveedorCuenta.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBProveedorCuenta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GBProveedorCuenta.Location = New System.Drawing.Point(13, 109)
        Me.GBProveedorCuenta.Name = "GBProveedorCuenta"
        Me.GBProveedorCuenta.Size = New System.Drawing.Size(434, 148)
        Me.GBProveedorCuenta.TabIndex = 17
        Me.GBProveedorCuenta.TabStop = False
        Me.GBProveedorCuenta.Text = "Depósito"
        '
        'cbxCuentaDestino
        '
        Me.cbxCuentaDestino.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCuentaDestino.DropDownWidth = 350
        Me.cbxCuentaDestino.FormattingEnabled = True
        Me.cbxCuentaDestino.Location = New System.Drawing.Point(108, 112)
        Me.cbxCuentaDestino.Name = "cbxCuentaDestino"
        Me.cbxCuentaDestino.Size = New System.Drawing.Size(316, 21)
        Me.cbxCuentaDestino.TabIndex = 5
        '
        'cbxCuentaOrigen
        '
        Me.cbxCuentaOrigen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCuentaOrigen.DropDownWidth = 350
        Me.cbxCuentaOrigen.FormattingEnabled = True
        Me.cbxCuentaOrigen.Location = New System.Drawing.Point(108, 80)
        Me.cbxCuentaOrigen.Name = "cbxCuentaOrigen"
        Me.cbxCuentaOrigen.Size = New System.Drawing.Size(316, 21)
        Me.cbxCuentaOrigen.TabIndex = 4
        '
        'cbxUsuario
        '
        Me.cbxUsuario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxUsuario.DropDownWidth = 350
        Me.cbxUsuario.FormattingEnabled = True
        Me.cbxUsuario.Location = New System.Drawing.Point(108, 48)
        Me.cbxUsuario.Name = "cbxUsuario"
        Me.cbxUsuario.Size = New System.Drawing.Size(208, 21)
        Me.cbxUsuario.TabIndex = 3
        '
        'dtpFechahoraProvCuenta
        '
        Me.dtpFechahoraProvCuenta.CustomFormat = "dd/MM/yy HH:mm"
        Me.dtpFechahoraProvCuenta.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFechahoraProvCuenta.Location = New System.Drawing.Point(291, 17)
        Me.dtpFechahoraProvCuenta.Name = "dtpFechahoraProvCuenta"
        Me.dtpFechahoraProvCuenta.Size = New System.Drawing.Size(133, 21)
        Me.dtpFechahoraProvCuenta.TabIndex = 2
        '
        'txtNroReferencia
        '
        Me.txtNroReferencia.Location = New System.Drawing.Point(109, 17)
        Me.txtNroReferencia.Name = "txtNroReferencia"
        Me.txtNroReferencia.Size = New System.Drawing.Size(100, 21)
        Me.txtNroReferencia.TabIndex = 1
        '
        'lblCuentaDestino
        '
        Me.lblCuentaDestino.AutoSize = True
        Me.lblCuentaDestino.ForeColor = System.Drawing.Color.White
        Me.lblCuentaDestino.Location = New System.Drawing.Point(5, 115)
        Me.lblCuentaDestino.Name = "lblCuentaDestino"
        Me.lblCuentaDestino.Size = New System.Drawing.Size(100, 13)
        Me.lblCuentaDestino.TabIndex = 0
        Me.lblCuentaDestino.Text = "Cuenta Destino:"
        '
        'lblCuentaOrigen
        '
        Me.lblCuentaOrigen.AutoSize = True
        Me.lblCuentaOrigen.ForeColor = System.Drawing.Color.White
        Me.lblCuentaOrigen.Location = New System.Drawing.Point(10, 83)
        Me.lblCuentaOrigen.Name = "lblCuentaOrigen"
        Me.lblCuentaOrigen.Size = New System.Drawing.Size(95, 13)
        Me.lblCuentaOrigen.TabIndex = 0
        Me.lblCuentaOrigen.Text = "Cuenta Origen:"
        '
        'lblRealizadoPor
        '
        Me.lblRealizadoPor.AutoSize = True
        Me.lblRealizadoPor.ForeColor = System.Drawing.Color.White
        Me.lblRealizadoPor.Location = New System.Drawing.Point(14, 51)
        Me.lblRealizadoPor.Name = "lblRealizadoPor"
        Me.lblRealizadoPor.Size = New System.Drawing.Size(90, 13)
        Me.lblRealizadoPor.TabIndex = 3
        Me.lblRealizadoPor.Text = "Realizado por:"
        '
        'lblFechaHora
        '
        Me.lblFechaHora.AccessibleName = ""
        Me.lblFechaHora.AutoSize = True
        Me.lblFechaHora.ForeColor = System.Drawing.Color.White
        Me.lblFechaHora.Location = New System.Drawing.Point(212, 20)
        Me.lblFechaHora.Name = "lblFechaHora"
        Me.lblFechaHora.Size = New System.Drawing.Size(76, 13)
        Me.lblFechaHora.TabIndex = 2
        Me.lblFechaHora.Text = "Fecha Hora:"
        '
        'lblNroRef
        '
        Me.lblNroRef.AutoSize = True
        Me.lblNroRef.ForeColor = System.Drawing.Color.White
        Me.lblNroRef.Location = New System.Drawing.Point(8, 20)
        Me.lblNroRef.Name = "lblNroRef"
        Me.lblNroRef.Size = New System.Drawing.Size(97, 13)
        Me.lblNroRef.TabIndex = 0
        Me.lblNroRef.Text = "Nro Referencia:"
        '
        'erpError
        '
        Me.erpError.ContainerControl = Me
        '
        'DlgPagoProveedor
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(458, 384)
        Me.Controls.Add(Me.pnlFondo)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(464, 180)
        Me.Name = "DlgPagoProveedor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Especificar Pago"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pnlFondo.ResumeLayout(False)
        Me.gbxPago.ResumeLayout(False)
        Me.gbxPago.PerformLayout()
        Me.GBCheque.ResumeLayout(False)
        Me.pnlChequePropio.ResumeLayout(False)
        Me.pnlChequePropio.PerformLayout()
        CType(Me.dgvPagoProvCheques, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsCheques.ResumeLayout(False)
        Me.GBProveedorCuenta.ResumeLayout(False)
        Me.GBProveedorCuenta.PerformLayout()
        CType(Me.erpError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
