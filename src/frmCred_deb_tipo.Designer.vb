<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCred_deb_tipo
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
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxtipo = New System.Windows.Forms.ComboBox()
        Me.chbxGasto = New System.Windows.Forms.CheckBox()
        Me.lblNroCuenta = New System.Windows.Forms.Label()
        Me.btnBuscarCuenta = New System.Windows.Forms.Button()
        Me.lblAplicale = New System.Windows.Forms.Label()
        Me.lblTipoNota = New System.Windows.Forms.Label()
        Me.lblCuenta = New System.Windows.Forms.Label()
        Me.lblDescripcion = New System.Windows.Forms.Label()
        Me.txtDescripcion = New System.Windows.Forms.TextBox()
        Me.cbxTipoNota = New System.Windows.Forms.ComboBox()
        Me.cbxAplicable = New System.Windows.Forms.ComboBox()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.btnNuevo = New System.Windows.Forms.ToolStripButton()
        Me.btnModificar = New System.Windows.Forms.ToolStripButton()
        Me.btnEliminar = New System.Windows.Forms.ToolStripButton()
        Me.btnGuardar = New System.Windows.Forms.ToolStripButton()
        Me.btnCancelar = New System.Windows.Forms.ToolStripButton()
        Me.dgvCredDebTipo = New System.Windows.Forms.DataGridView()
        Me.descripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.aplicable = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tipo_nota = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tipoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gastoCol = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.txtBuscar = New System.Windows.Forms.ToolStripTextBox()
        Me.btnBuscar = New System.Windows.Forms.ToolStripButton()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.dgvCredDebTipo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Location = New System.Drawing.Point(0, 226)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(509, 159)
        Me.Panel1.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbxtipo)
        Me.GroupBox1.Controls.Add(Me.chbxGasto)
        Me.GroupBox1.Controls.Add(Me.lblNroCuenta)
        Me.GroupBox1.Controls.Add(Me.btnBuscarCuenta)
        Me.GroupBox1.Controls.Add(Me.lblAplicale)
        Me.GroupBox1.Controls.Add(Me.lblTipoNota)
        Me.GroupBox1.Controls.Add(Me.lblCuenta)
        Me.GroupBox1.Controls.Add(Me.lblDescripcion)
        Me.GroupBox1.Controls.Add(Me.txtDescripcion)
        Me.GroupBox1.Controls.Add(Me.cbxTipoNota)
        Me.GroupBox1.Controls.Add(Me.cbxAplicable)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(503, 132)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(282, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Tipo"
        '
        'cbxtipo
        '
        Me.cbxtipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxtipo.FormattingEnabled = True
        Me.cbxtipo.Location = New System.Drawing.Point(355, 71)
        Me.cbxtipo.Name = "cbxtipo"
        Me.cbxtipo.Size = New System.Drawing.Size(121, 21)
        Me.cbxtipo.TabIndex = 12
        '
        'chbxGasto
        '
        Me.chbxGasto.AutoSize = True
        Me.chbxGasto.Location = New System.Drawing.Point(355, 44)
        Me.chbxGasto.Name = "chbxGasto"
        Me.chbxGasto.Size = New System.Drawing.Size(84, 17)
        Me.chbxGasto.TabIndex = 11
        Me.chbxGasto.Text = "Tiene Gasto"
        Me.chbxGasto.UseVisualStyleBackColor = True
        '
        'lblNroCuenta
        '
        Me.lblNroCuenta.AutoSize = True
        Me.lblNroCuenta.BackColor = System.Drawing.SystemColors.Control
        Me.lblNroCuenta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNroCuenta.ForeColor = System.Drawing.Color.Black
        Me.lblNroCuenta.Location = New System.Drawing.Point(123, 105)
        Me.lblNroCuenta.Name = "lblNroCuenta"
        Me.lblNroCuenta.Size = New System.Drawing.Size(89, 13)
        Me.lblNroCuenta.TabIndex = 10
        Me.lblNroCuenta.Text = "Nro de Cuenta"
        '
        'btnBuscarCuenta
        '
        Me.btnBuscarCuenta.Image = Global.modCompras.My.Resources.Resources.buscar
        Me.btnBuscarCuenta.Location = New System.Drawing.Point(355, 100)
        Me.btnBuscarCuenta.Name = "btnBuscarCuenta"
        Me.btnBuscarCuenta.Size = New System.Drawing.Size(27, 27)
        Me.btnBuscarCuenta.TabIndex = 9
        Me.btnBuscarCuenta.UseVisualStyleBackColor = True
        '
        'lblAplicale
        '
        Me.lblAplicale.AutoSize = True
        Me.lblAplicale.Location = New System.Drawing.Point(28, 47)
        Me.lblAplicale.Name = "lblAplicale"
        Me.lblAplicale.Size = New System.Drawing.Size(50, 13)
        Me.lblAplicale.TabIndex = 8
        Me.lblAplicale.Text = "Aplicable"
        '
        'lblTipoNota
        '
        Me.lblTipoNota.AutoSize = True
        Me.lblTipoNota.Location = New System.Drawing.Point(9, 77)
        Me.lblTipoNota.Name = "lblTipoNota"
        Me.lblTipoNota.Size = New System.Drawing.Size(69, 13)
        Me.lblTipoNota.TabIndex = 7
        Me.lblTipoNota.Text = "Tipo de Nota"
        '
        'lblCuenta
        '
        Me.lblCuenta.AutoSize = True
        Me.lblCuenta.Location = New System.Drawing.Point(36, 105)
        Me.lblCuenta.Name = "lblCuenta"
        Me.lblCuenta.Size = New System.Drawing.Size(41, 13)
        Me.lblCuenta.TabIndex = 6
        Me.lblCuenta.Text = "Cuenta"
        '
        'lblDescripcion
        '
        Me.lblDescripcion.AutoSize = True
        Me.lblDescripcion.Location = New System.Drawing.Point(14, 21)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Size = New System.Drawing.Size(63, 13)
        Me.lblDescripcion.TabIndex = 5
        Me.lblDescripcion.Text = "Descripción"
        '
        'txtDescripcion
        '
        Me.txtDescripcion.Location = New System.Drawing.Point(126, 14)
        Me.txtDescripcion.Name = "txtDescripcion"
        Me.txtDescripcion.Size = New System.Drawing.Size(369, 20)
        Me.txtDescripcion.TabIndex = 4
        '
        'cbxTipoNota
        '
        Me.cbxTipoNota.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoNota.FormattingEnabled = True
        Me.cbxTipoNota.Location = New System.Drawing.Point(126, 71)
        Me.cbxTipoNota.Name = "cbxTipoNota"
        Me.cbxTipoNota.Size = New System.Drawing.Size(121, 21)
        Me.cbxTipoNota.TabIndex = 3
        '
        'cbxAplicable
        '
        Me.cbxAplicable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAplicable.FormattingEnabled = True
        Me.cbxAplicable.Location = New System.Drawing.Point(126, 42)
        Me.cbxAplicable.Name = "cbxAplicable"
        Me.cbxAplicable.Size = New System.Drawing.Size(121, 21)
        Me.cbxAplicable.TabIndex = 2
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNuevo, Me.btnModificar, Me.btnEliminar, Me.btnGuardar, Me.btnCancelar})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(509, 25)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'btnNuevo
        '
        Me.btnNuevo.Image = Global.modCompras.My.Resources.Resources.add
        Me.btnNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNuevo.Name = "btnNuevo"
        Me.btnNuevo.Size = New System.Drawing.Size(60, 22)
        Me.btnNuevo.Text = "nuevo"
        '
        'btnModificar
        '
        Me.btnModificar.Image = Global.modCompras.My.Resources.Resources.modif
        Me.btnModificar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnModificar.Name = "btnModificar"
        Me.btnModificar.Size = New System.Drawing.Size(78, 22)
        Me.btnModificar.Text = "modificar"
        '
        'btnEliminar
        '
        Me.btnEliminar.Image = Global.modCompras.My.Resources.Resources.borrar
        Me.btnEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(70, 22)
        Me.btnEliminar.Text = "Eliminar"
        '
        'btnGuardar
        '
        Me.btnGuardar.Image = Global.modCompras.My.Resources.Resources.disk
        Me.btnGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(68, 22)
        Me.btnGuardar.Text = "guardar"
        '
        'btnCancelar
        '
        Me.btnCancelar.Image = Global.modCompras.My.Resources.Resources.cross
        Me.btnCancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(71, 22)
        Me.btnCancelar.Text = "cancelar"
        '
        'dgvCredDebTipo
        '
        Me.dgvCredDebTipo.AllowUserToAddRows = False
        Me.dgvCredDebTipo.AllowUserToDeleteRows = False
        Me.dgvCredDebTipo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCredDebTipo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCredDebTipo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.descripcion, Me.aplicable, Me.tipo_nota, Me.Cuenta, Me.tipoCol, Me.gastoCol})
        Me.dgvCredDebTipo.Location = New System.Drawing.Point(3, 28)
        Me.dgvCredDebTipo.MultiSelect = False
        Me.dgvCredDebTipo.Name = "dgvCredDebTipo"
        Me.dgvCredDebTipo.ReadOnly = True
        Me.dgvCredDebTipo.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvCredDebTipo.RowHeadersVisible = False
        Me.dgvCredDebTipo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCredDebTipo.Size = New System.Drawing.Size(497, 192)
        Me.dgvCredDebTipo.TabIndex = 4
        '
        'descripcion
        '
        Me.descripcion.DataPropertyName = "descripcion"
        Me.descripcion.HeaderText = "Descripción"
        Me.descripcion.Name = "descripcion"
        Me.descripcion.ReadOnly = True
        '
        'aplicable
        '
        Me.aplicable.DataPropertyName = "aplicable"
        Me.aplicable.HeaderText = "Aplicable"
        Me.aplicable.Name = "aplicable"
        Me.aplicable.ReadOnly = True
        '
        'tipo_nota
        '
        Me.tipo_nota.DataPropertyName = "tipo_nota"
        Me.tipo_nota.HeaderText = "Tipo de Nota"
        Me.tipo_nota.Name = "tipo_nota"
        Me.tipo_nota.ReadOnly = True
        '
        'Cuenta
        '
        Me.Cuenta.DataPropertyName = "cuenta_id"
        Me.Cuenta.HeaderText = "Cuenta"
        Me.Cuenta.Name = "Cuenta"
        Me.Cuenta.ReadOnly = True
        '
        'tipoCol
        '
        Me.tipoCol.DataPropertyName = "tipo"
        Me.tipoCol.HeaderText = "Tipo"
        Me.tipoCol.Name = "tipoCol"
        Me.tipoCol.ReadOnly = True
        '
        'gastoCol
        '
        Me.gastoCol.DataPropertyName = "tiene_gastos"
        Me.gastoCol.FalseValue = "false"
        Me.gastoCol.HeaderText = "Gasto"
        Me.gastoCol.Name = "gastoCol"
        Me.gastoCol.ReadOnly = True
        Me.gastoCol.TrueValue = "true"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtBuscar, Me.btnBuscar})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(509, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'txtBuscar
        '
        Me.txtBuscar.Name = "txtBuscar"
        Me.txtBuscar.Size = New System.Drawing.Size(100, 25)
        '
        'btnBuscar
        '
        Me.btnBuscar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBuscar.Image = Global.modCompras.My.Resources.Resources.buscar
        Me.btnBuscar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(23, 22)
        Me.btnBuscar.Text = "Buscar"
        '
        'frmCred_deb_tipo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(509, 389)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dgvCredDebTipo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmCred_deb_tipo"
        Me.Text = "frmCred_deb_tipo"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        CType(Me.dgvCredDebTipo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblNroCuenta As Label
    Friend WithEvents btnBuscarCuenta As Button
    Friend WithEvents lblAplicale As Label
    Friend WithEvents lblTipoNota As Label
    Friend WithEvents lblCuenta As Label
    Friend WithEvents lblDescripcion As Label
    Friend WithEvents txtDescripcion As TextBox
    Friend WithEvents cbxTipoNota As ComboBox
    Friend WithEvents cbxAplicable As ComboBox
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents btnNuevo As ToolStripButton
    Friend WithEvents btnModificar As ToolStripButton
    Friend WithEvents btnGuardar As ToolStripButton
    Friend WithEvents btnEliminar As ToolStripButton
    Friend WithEvents dgvCredDebTipo As DataGridView
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents txtBuscar As ToolStripTextBox
    Friend WithEvents btnBuscar As ToolStripButton
    Friend WithEvents descripcion As DataGridViewTextBoxColumn
    Friend WithEvents aplicable As DataGridViewTextBoxColumn
    Friend WithEvents tipo_nota As DataGridViewTextBoxColumn
    Friend WithEvents Cuenta As DataGridViewTextBoxColumn
    Friend WithEvents tipoCol As DataGridViewTextBoxColumn
    Friend WithEvents gastoCol As DataGridViewCheckBoxColumn
    Friend WithEvents chbxGasto As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cbxtipo As ComboBox
    Friend WithEvents btnCancelar As ToolStripButton
End Class
