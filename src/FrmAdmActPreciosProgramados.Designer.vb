<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAdmActPreciosProgramados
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbcProgramadas = New System.Windows.Forms.TabControl()
        Me.tbpActProgramadas = New System.Windows.Forms.TabPage()
        Me.lblDesde = New System.Windows.Forms.Label()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.lblHasta = New System.Windows.Forms.Label()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.cbxEstado = New System.Windows.Forms.ComboBox()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.dgvProgramadas = New System.Windows.Forms.DataGridView()
        Me.btnEliminar = New System.Windows.Forms.Button()
        Me.btnAplicarPendientes = New System.Windows.Forms.Button()
        CType(Me.dgvProgramadas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbcProgramadas
        '
        Me.tbcProgramadas.Name = "tbcProgramadas"
        Me.tbcProgramadas.Location = New System.Drawing.Point(0, 0)
        Me.tbcProgramadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcProgramadas.SelectedIndex = 0
        Me.tbcProgramadas.Controls.Add(Me.tbpActProgramadas)
        '
        'tbpActProgramadas
        '
        Me.tbpActProgramadas.Name = "tbpActProgramadas"
        Me.tbpActProgramadas.Text = "Actualizaciones Programadas"
        Me.tbpActProgramadas.UseVisualStyleBackColor = True
        Me.tbpActProgramadas.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpActProgramadas.Size = New System.Drawing.Size(776, 435)
        Me.tbpActProgramadas.Controls.Add(Me.lblDesde)
        Me.tbpActProgramadas.Controls.Add(Me.dtpDesde)
        Me.tbpActProgramadas.Controls.Add(Me.lblHasta)
        Me.tbpActProgramadas.Controls.Add(Me.dtpHasta)
        Me.tbpActProgramadas.Controls.Add(Me.cbxEstado)
        Me.tbpActProgramadas.Controls.Add(Me.btnBuscar)
        Me.tbpActProgramadas.Controls.Add(Me.dgvProgramadas)
        Me.tbpActProgramadas.Controls.Add(Me.btnEliminar)
        Me.tbpActProgramadas.Controls.Add(Me.btnAplicarPendientes)
        '
        'lblDesde
        '
        Me.lblDesde.Name = "lblDesde"
        Me.lblDesde.Location = New System.Drawing.Point(6, 10)
        Me.lblDesde.AutoSize = True
        Me.lblDesde.Text = "Desde"
        '
        'dtpDesde
        '
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Location = New System.Drawing.Point(50, 6)
        Me.dtpDesde.Size = New System.Drawing.Size(100, 20)
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        '
        'lblHasta
        '
        Me.lblHasta.Name = "lblHasta"
        Me.lblHasta.Location = New System.Drawing.Point(160, 10)
        Me.lblHasta.AutoSize = True
        Me.lblHasta.Text = "Hasta"
        '
        'dtpHasta
        '
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Location = New System.Drawing.Point(200, 6)
        Me.dtpHasta.Size = New System.Drawing.Size(100, 20)
        Me.dtpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        '
        'cbxEstado
        '
        Me.cbxEstado.Name = "cbxEstado"
        Me.cbxEstado.Location = New System.Drawing.Point(310, 6)
        Me.cbxEstado.Size = New System.Drawing.Size(110, 21)
        Me.cbxEstado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxEstado.Items.AddRange(New Object() {"PENDIENTE", "ACTUALIZADO", "TODOS"})
        '
        'btnBuscar
        '
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Location = New System.Drawing.Point(430, 5)
        Me.btnBuscar.Size = New System.Drawing.Size(75, 23)
        Me.btnBuscar.Text = "Buscar"
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'dgvProgramadas
        '
        Me.dgvProgramadas.Name = "dgvProgramadas"
        Me.dgvProgramadas.AllowUserToAddRows = False
        Me.dgvProgramadas.AllowUserToDeleteRows = False
        Me.dgvProgramadas.AutoGenerateColumns = True
        Me.dgvProgramadas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvProgramadas.Location = New System.Drawing.Point(6, 36)
        Me.dgvProgramadas.Size = New System.Drawing.Size(764, 360)
        Me.dgvProgramadas.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvProgramadas.RowHeadersVisible = False
        Me.dgvProgramadas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvProgramadas.ReadOnly = True
        '
        'btnEliminar
        '
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Location = New System.Drawing.Point(6, 404)
        Me.btnEliminar.Size = New System.Drawing.Size(90, 23)
        Me.btnEliminar.Text = "Eliminar"
        Me.btnEliminar.UseVisualStyleBackColor = True
        Me.btnEliminar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'btnAplicarPendientes
        '
        Me.btnAplicarPendientes.Name = "btnAplicarPendientes"
        Me.btnAplicarPendientes.Location = New System.Drawing.Point(102, 404)
        Me.btnAplicarPendientes.Size = New System.Drawing.Size(150, 23)
        Me.btnAplicarPendientes.Text = "Aplicar pendientes a hoy"
        Me.btnAplicarPendientes.UseVisualStyleBackColor = True
        Me.btnAplicarPendientes.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'FrmAdmActPreciosProgramados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.tbcProgramadas)
        Me.Name = "FrmAdmActPreciosProgramados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Actualizaciones de Precios Programadas"
        CType(Me.dgvProgramadas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tbcProgramadas As TabControl
    Friend WithEvents tbpActProgramadas As TabPage
    Friend WithEvents lblDesde As Label
    Friend WithEvents dtpDesde As DateTimePicker
    Friend WithEvents lblHasta As Label
    Friend WithEvents dtpHasta As DateTimePicker
    Friend WithEvents cbxEstado As ComboBox
    Friend WithEvents btnBuscar As Button
    Friend WithEvents dgvProgramadas As DataGridView
    Friend WithEvents btnEliminar As Button
    Friend WithEvents btnAplicarPendientes As Button
End Class
