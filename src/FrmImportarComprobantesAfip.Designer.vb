<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImportarComprobantesAfip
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
        Me.components = New System.ComponentModel.Container()
        Me.gbxArchivo = New System.Windows.Forms.GroupBox()
        Me.lblArchivo = New System.Windows.Forms.Label()
        Me.btnSeleccionarArchivo = New System.Windows.Forms.Button()
        Me.gbxAsignar = New System.Windows.Forms.GroupBox()
        Me.btnAsignar = New System.Windows.Forms.Button()
        Me.cbxImpuestoMasivo = New System.Windows.Forms.ComboBox()
        Me.lblImpuestoMasivo = New System.Windows.Forms.Label()
        Me.cbxCentroMasivo = New System.Windows.Forms.ComboBox()
        Me.lblCentroMasivo = New System.Windows.Forms.Label()
        Me.cbxRubroMasivo = New System.Windows.Forms.ComboBox()
        Me.lblRubroMasivo = New System.Windows.Forms.Label()
        Me.spcGrillas = New System.Windows.Forms.SplitContainer()
        Me.dgvComprobantes = New System.Windows.Forms.DataGridView()
        Me.cmsComprobantes = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnMarcarTodos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDesmarcarTodos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAsignarProveedor = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblLineas = New System.Windows.Forms.Label()
        Me.dgvLineas = New System.Windows.Forms.DataGridView()
        Me.pnlPie = New System.Windows.Forms.Panel()
        Me.lblResumen = New System.Windows.Forms.Label()
        Me.btnRegistrar = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.ttpInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbxArchivo.SuspendLayout()
        Me.gbxAsignar.SuspendLayout()
        CType(Me.spcGrillas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcGrillas.Panel1.SuspendLayout()
        Me.spcGrillas.Panel2.SuspendLayout()
        Me.spcGrillas.SuspendLayout()
        CType(Me.dgvComprobantes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsComprobantes.SuspendLayout()
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPie.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxArchivo
        '
        Me.gbxArchivo.Controls.Add(Me.lblArchivo)
        Me.gbxArchivo.Controls.Add(Me.btnSeleccionarArchivo)
        Me.gbxArchivo.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbxArchivo.Location = New System.Drawing.Point(0, 0)
        Me.gbxArchivo.Name = "gbxArchivo"
        Me.gbxArchivo.Size = New System.Drawing.Size(1184, 52)
        Me.gbxArchivo.TabIndex = 0
        Me.gbxArchivo.TabStop = False
        Me.gbxArchivo.Text = "Archivo ""Mis Comprobantes Recibidos"" de AFIP (CSV)"
        '
        'lblArchivo
        '
        Me.lblArchivo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblArchivo.AutoEllipsis = True
        Me.lblArchivo.Location = New System.Drawing.Point(180, 23)
        Me.lblArchivo.Name = "lblArchivo"
        Me.lblArchivo.Size = New System.Drawing.Size(992, 18)
        Me.lblArchivo.TabIndex = 1
        Me.lblArchivo.Text = "Descargue desde AFIP/ARCA > Mis Comprobantes > Recibidos el archivo CSV y selecci" &
    "ónelo."
        '
        'btnSeleccionarArchivo
        '
        Me.btnSeleccionarArchivo.Location = New System.Drawing.Point(12, 18)
        Me.btnSeleccionarArchivo.Name = "btnSeleccionarArchivo"
        Me.btnSeleccionarArchivo.Size = New System.Drawing.Size(160, 26)
        Me.btnSeleccionarArchivo.TabIndex = 0
        Me.btnSeleccionarArchivo.Text = "Seleccionar archivo..."
        Me.btnSeleccionarArchivo.UseVisualStyleBackColor = True
        '
        'gbxAsignar
        '
        Me.gbxAsignar.Controls.Add(Me.btnAsignar)
        Me.gbxAsignar.Controls.Add(Me.cbxImpuestoMasivo)
        Me.gbxAsignar.Controls.Add(Me.lblImpuestoMasivo)
        Me.gbxAsignar.Controls.Add(Me.cbxCentroMasivo)
        Me.gbxAsignar.Controls.Add(Me.lblCentroMasivo)
        Me.gbxAsignar.Controls.Add(Me.cbxRubroMasivo)
        Me.gbxAsignar.Controls.Add(Me.lblRubroMasivo)
        Me.gbxAsignar.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbxAsignar.Enabled = False
        Me.gbxAsignar.Location = New System.Drawing.Point(0, 52)
        Me.gbxAsignar.Name = "gbxAsignar"
        Me.gbxAsignar.Size = New System.Drawing.Size(1184, 52)
        Me.gbxAsignar.TabIndex = 1
        Me.gbxAsignar.TabStop = False
        Me.gbxAsignar.Text = "Asignar a los comprobantes seleccionados"
        '
        'btnAsignar
        '
        Me.btnAsignar.Location = New System.Drawing.Point(966, 18)
        Me.btnAsignar.Name = "btnAsignar"
        Me.btnAsignar.Size = New System.Drawing.Size(160, 26)
        Me.btnAsignar.TabIndex = 6
        Me.btnAsignar.Text = "Asignar a seleccionados"
        Me.btnAsignar.UseVisualStyleBackColor = True
        '
        'cbxImpuestoMasivo
        '
        Me.cbxImpuestoMasivo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxImpuestoMasivo.FormattingEnabled = True
        Me.cbxImpuestoMasivo.Location = New System.Drawing.Point(734, 20)
        Me.cbxImpuestoMasivo.Name = "cbxImpuestoMasivo"
        Me.cbxImpuestoMasivo.Size = New System.Drawing.Size(220, 21)
        Me.cbxImpuestoMasivo.TabIndex = 5
        '
        'lblImpuestoMasivo
        '
        Me.lblImpuestoMasivo.AutoSize = True
        Me.lblImpuestoMasivo.Location = New System.Drawing.Point(650, 24)
        Me.lblImpuestoMasivo.Name = "lblImpuestoMasivo"
        Me.lblImpuestoMasivo.Size = New System.Drawing.Size(80, 13)
        Me.lblImpuestoMasivo.TabIndex = 4
        Me.lblImpuestoMasivo.Text = "Otros tributos:"
        '
        'cbxCentroMasivo
        '
        Me.cbxCentroMasivo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCentroMasivo.FormattingEnabled = True
        Me.cbxCentroMasivo.Location = New System.Drawing.Point(458, 20)
        Me.cbxCentroMasivo.Name = "cbxCentroMasivo"
        Me.cbxCentroMasivo.Size = New System.Drawing.Size(180, 21)
        Me.cbxCentroMasivo.TabIndex = 3
        '
        'lblCentroMasivo
        '
        Me.lblCentroMasivo.AutoSize = True
        Me.lblCentroMasivo.Location = New System.Drawing.Point(366, 24)
        Me.lblCentroMasivo.Name = "lblCentroMasivo"
        Me.lblCentroMasivo.Size = New System.Drawing.Size(88, 13)
        Me.lblCentroMasivo.TabIndex = 2
        Me.lblCentroMasivo.Text = "Centro de costo:"
        '
        'cbxRubroMasivo
        '
        Me.cbxRubroMasivo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRubroMasivo.FormattingEnabled = True
        Me.cbxRubroMasivo.Location = New System.Drawing.Point(104, 20)
        Me.cbxRubroMasivo.Name = "cbxRubroMasivo"
        Me.cbxRubroMasivo.Size = New System.Drawing.Size(250, 21)
        Me.cbxRubroMasivo.TabIndex = 1
        '
        'lblRubroMasivo
        '
        Me.lblRubroMasivo.AutoSize = True
        Me.lblRubroMasivo.Location = New System.Drawing.Point(12, 24)
        Me.lblRubroMasivo.Name = "lblRubroMasivo"
        Me.lblRubroMasivo.Size = New System.Drawing.Size(88, 13)
        Me.lblRubroMasivo.TabIndex = 0
        Me.lblRubroMasivo.Text = "Rubro de gasto:"
        '
        'spcGrillas
        '
        Me.spcGrillas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcGrillas.Location = New System.Drawing.Point(0, 104)
        Me.spcGrillas.Name = "spcGrillas"
        Me.spcGrillas.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcGrillas.Panel1
        '
        Me.spcGrillas.Panel1.Controls.Add(Me.dgvComprobantes)
        '
        'spcGrillas.Panel2
        '
        Me.spcGrillas.Panel2.Controls.Add(Me.dgvLineas)
        Me.spcGrillas.Panel2.Controls.Add(Me.lblLineas)
        Me.spcGrillas.Size = New System.Drawing.Size(1184, 511)
        Me.spcGrillas.SplitterDistance = 370
        Me.spcGrillas.TabIndex = 2
        '
        'dgvComprobantes
        '
        Me.dgvComprobantes.AllowUserToAddRows = False
        Me.dgvComprobantes.AllowUserToDeleteRows = False
        Me.dgvComprobantes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvComprobantes.ContextMenuStrip = Me.cmsComprobantes
        Me.dgvComprobantes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvComprobantes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvComprobantes.Location = New System.Drawing.Point(0, 0)
        Me.dgvComprobantes.Name = "dgvComprobantes"
        Me.dgvComprobantes.RowHeadersWidth = 24
        Me.dgvComprobantes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvComprobantes.Size = New System.Drawing.Size(1184, 370)
        Me.dgvComprobantes.TabIndex = 0
        '
        'cmsComprobantes
        '
        Me.cmsComprobantes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnMarcarTodos, Me.btnDesmarcarTodos, Me.btnAsignarProveedor})
        Me.cmsComprobantes.Name = "cmsComprobantes"
        Me.cmsComprobantes.Size = New System.Drawing.Size(250, 70)
        '
        'btnMarcarTodos
        '
        Me.btnMarcarTodos.Name = "btnMarcarTodos"
        Me.btnMarcarTodos.Size = New System.Drawing.Size(249, 22)
        Me.btnMarcarTodos.Text = "Marcar todos para importar"
        '
        'btnDesmarcarTodos
        '
        Me.btnDesmarcarTodos.Name = "btnDesmarcarTodos"
        Me.btnDesmarcarTodos.Size = New System.Drawing.Size(249, 22)
        Me.btnDesmarcarTodos.Text = "Desmarcar todos"
        '
        'btnAsignarProveedor
        '
        Me.btnAsignarProveedor.Name = "btnAsignarProveedor"
        Me.btnAsignarProveedor.Size = New System.Drawing.Size(249, 22)
        Me.btnAsignarProveedor.Text = "Asignar proveedor..."
        '
        'lblLineas
        '
        Me.lblLineas.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLineas.Location = New System.Drawing.Point(0, 0)
        Me.lblLineas.Name = "lblLineas"
        Me.lblLineas.Padding = New System.Windows.Forms.Padding(4, 4, 0, 0)
        Me.lblLineas.Size = New System.Drawing.Size(1184, 22)
        Me.lblLineas.TabIndex = 0
        Me.lblLineas.Text = "Líneas que se generarán (una por alícuota de IVA)"
        '
        'dgvLineas
        '
        Me.dgvLineas.AllowUserToAddRows = False
        Me.dgvLineas.AllowUserToDeleteRows = False
        Me.dgvLineas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLineas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLineas.Location = New System.Drawing.Point(0, 22)
        Me.dgvLineas.Name = "dgvLineas"
        Me.dgvLineas.ReadOnly = True
        Me.dgvLineas.RowHeadersVisible = False
        Me.dgvLineas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLineas.Size = New System.Drawing.Size(1184, 115)
        Me.dgvLineas.TabIndex = 1
        '
        'pnlPie
        '
        Me.pnlPie.Controls.Add(Me.lblResumen)
        Me.pnlPie.Controls.Add(Me.btnRegistrar)
        Me.pnlPie.Controls.Add(Me.btnCerrar)
        Me.pnlPie.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPie.Location = New System.Drawing.Point(0, 615)
        Me.pnlPie.Name = "pnlPie"
        Me.pnlPie.Size = New System.Drawing.Size(1184, 46)
        Me.pnlPie.TabIndex = 3
        '
        'lblResumen
        '
        Me.lblResumen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblResumen.AutoEllipsis = True
        Me.lblResumen.Location = New System.Drawing.Point(12, 8)
        Me.lblResumen.Name = "lblResumen"
        Me.lblResumen.Size = New System.Drawing.Size(830, 32)
        Me.lblResumen.TabIndex = 0
        '
        'btnRegistrar
        '
        Me.btnRegistrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegistrar.Enabled = False
        Me.btnRegistrar.Location = New System.Drawing.Point(852, 8)
        Me.btnRegistrar.Name = "btnRegistrar"
        Me.btnRegistrar.Size = New System.Drawing.Size(200, 30)
        Me.btnRegistrar.TabIndex = 1
        Me.btnRegistrar.Text = "Registrar facturas"
        Me.btnRegistrar.UseVisualStyleBackColor = True
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Location = New System.Drawing.Point(1060, 8)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(112, 30)
        Me.btnCerrar.TabIndex = 2
        Me.btnCerrar.Text = "Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'FrmImportarComprobantesAfip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(1184, 661)
        Me.Controls.Add(Me.spcGrillas)
        Me.Controls.Add(Me.gbxAsignar)
        Me.Controls.Add(Me.gbxArchivo)
        Me.Controls.Add(Me.pnlPie)
        Me.MinimumSize = New System.Drawing.Size(900, 500)
        Me.Name = "FrmImportarComprobantesAfip"
        Me.Text = "Importar Facturas de Compra desde AFIP"
        Me.gbxArchivo.ResumeLayout(False)
        Me.gbxAsignar.ResumeLayout(False)
        Me.gbxAsignar.PerformLayout()
        Me.spcGrillas.Panel1.ResumeLayout(False)
        Me.spcGrillas.Panel2.ResumeLayout(False)
        CType(Me.spcGrillas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcGrillas.ResumeLayout(False)
        CType(Me.dgvComprobantes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsComprobantes.ResumeLayout(False)
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPie.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbxArchivo As GroupBox
    Friend WithEvents lblArchivo As Label
    Friend WithEvents btnSeleccionarArchivo As Button
    Friend WithEvents gbxAsignar As GroupBox
    Friend WithEvents btnAsignar As Button
    Friend WithEvents cbxImpuestoMasivo As ComboBox
    Friend WithEvents lblImpuestoMasivo As Label
    Friend WithEvents cbxCentroMasivo As ComboBox
    Friend WithEvents lblCentroMasivo As Label
    Friend WithEvents cbxRubroMasivo As ComboBox
    Friend WithEvents lblRubroMasivo As Label
    Friend WithEvents spcGrillas As SplitContainer
    Friend WithEvents dgvComprobantes As DataGridView
    Friend WithEvents cmsComprobantes As ContextMenuStrip
    Friend WithEvents btnMarcarTodos As ToolStripMenuItem
    Friend WithEvents btnDesmarcarTodos As ToolStripMenuItem
    Friend WithEvents btnAsignarProveedor As ToolStripMenuItem
    Friend WithEvents lblLineas As Label
    Friend WithEvents dgvLineas As DataGridView
    Friend WithEvents pnlPie As Panel
    Friend WithEvents lblResumen As Label
    Friend WithEvents btnRegistrar As Button
    Friend WithEvents btnCerrar As Button
    Friend WithEvents ttpInfo As ToolTip
End Class
