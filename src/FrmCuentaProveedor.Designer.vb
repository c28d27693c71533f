<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCuentaProveedor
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
        Me.tbcCuenta = New System.Windows.Forms.TabControl()
        Me.tbpCuenta = New System.Windows.Forms.TabPage()
        Me.rvCuenta = New Telerik.ReportViewer.WinForms.ReportViewer()
        Me.gbxBuscar = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lklNuevoEstadoCuenta = New System.Windows.Forms.LinkLabel()
        Me.dtpHastaCuenta = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpDesdeCuenta = New System.Windows.Forms.DateTimePicker()
        Me.btnBuscarCuenta = New System.Windows.Forms.Button()
        Me.tbcCuenta.SuspendLayout()
        Me.tbpCuenta.SuspendLayout()
        Me.gbxBuscar.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcCuenta
        '
        Me.tbcCuenta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcCuenta.Controls.Add(Me.tbpCuenta)
        Me.tbcCuenta.Location = New System.Drawing.Point(2, 3)
        Me.tbcCuenta.Name = "tbcCuenta"
        Me.tbcCuenta.SelectedIndex = 0
        Me.tbcCuenta.Size = New System.Drawing.Size(778, 456)
        Me.tbcCuenta.TabIndex = 0
        '
        'tbpCuenta
        '
        Me.tbpCuenta.Controls.Add(Me.rvCuenta)
        Me.tbpCuenta.Controls.Add(Me.gbxBuscar)
        Me.tbpCuenta.Location = New System.Drawing.Point(4, 22)
        Me.tbpCuenta.Name = "tbpCuenta"
        Me.tbpCuenta.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpCuenta.Size = New System.Drawing.Size(770, 430)
        Me.tbpCuenta.TabIndex = 1
        Me.tbpCuenta.Text = "Cuenta"
        Me.tbpCuenta.UseVisualStyleBackColor = True
        '
        'rvCuenta
        '
        Me.rvCuenta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rvCuenta.Location = New System.Drawing.Point(6, 43)
        Me.rvCuenta.Name = "rvCuenta"
        Me.rvCuenta.Size = New System.Drawing.Size(758, 381)
        Me.rvCuenta.TabIndex = 178
        '
        'gbxBuscar
        '
        Me.gbxBuscar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxBuscar.BackColor = System.Drawing.Color.Transparent
        Me.gbxBuscar.Controls.Add(Me.Label1)
        Me.gbxBuscar.Controls.Add(Me.lklNuevoEstadoCuenta)
        Me.gbxBuscar.Controls.Add(Me.dtpHastaCuenta)
        Me.gbxBuscar.Controls.Add(Me.Label3)
        Me.gbxBuscar.Controls.Add(Me.dtpDesdeCuenta)
        Me.gbxBuscar.Controls.Add(Me.btnBuscarCuenta)
        Me.gbxBuscar.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxBuscar.Location = New System.Drawing.Point(0, 0)
        Me.gbxBuscar.Name = "gbxBuscar"
        Me.gbxBuscar.Size = New System.Drawing.Size(758, 41)
        Me.gbxBuscar.TabIndex = 60
        Me.gbxBuscar.TabStop = False
        Me.gbxBuscar.Text = "Buscar"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(174, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 172
        Me.Label1.Text = "Hasta"
        '
        'lklNuevoEstadoCuenta
        '
        Me.lklNuevoEstadoCuenta.AutoSize = True
        Me.lklNuevoEstadoCuenta.LinkColor = System.Drawing.Color.DodgerBlue
        Me.lklNuevoEstadoCuenta.Location = New System.Drawing.Point(406, 15)
        Me.lklNuevoEstadoCuenta.Name = "lklNuevoEstadoCuenta"
        Me.lklNuevoEstadoCuenta.Size = New System.Drawing.Size(148, 13)
        Me.lklNuevoEstadoCuenta.TabIndex = 177
        Me.lklNuevoEstadoCuenta.TabStop = True
        Me.lklNuevoEstadoCuenta.Text = "Nuevo Estado de Cuenta"
        Me.lklNuevoEstadoCuenta.Visible = False
        '
        'dtpHastaCuenta
        '
        Me.dtpHastaCuenta.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpHastaCuenta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpHastaCuenta.Location = New System.Drawing.Point(215, 12)
        Me.dtpHastaCuenta.Name = "dtpHastaCuenta"
        Me.dtpHastaCuenta.Size = New System.Drawing.Size(98, 21)
        Me.dtpHastaCuenta.TabIndex = 171
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(26, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 170
        Me.Label3.Text = "Desde"
        '
        'dtpDesdeCuenta
        '
        Me.dtpDesdeCuenta.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDesdeCuenta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDesdeCuenta.Location = New System.Drawing.Point(70, 12)
        Me.dtpDesdeCuenta.Name = "dtpDesdeCuenta"
        Me.dtpDesdeCuenta.Size = New System.Drawing.Size(98, 21)
        Me.dtpDesdeCuenta.TabIndex = 169
        '
        'btnBuscarCuenta
        '
        Me.btnBuscarCuenta.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarCuenta.ForeColor = System.Drawing.Color.Black
        Me.btnBuscarCuenta.Image = My.Resources.Resources.actualizar
        Me.btnBuscarCuenta.Location = New System.Drawing.Point(340, 7)
        Me.btnBuscarCuenta.Name = "btnBuscarCuenta"
        Me.btnBuscarCuenta.Size = New System.Drawing.Size(41, 30)
        Me.btnBuscarCuenta.TabIndex = 3
        Me.btnBuscarCuenta.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarCuenta.UseVisualStyleBackColor = True
        '
        'FrmCuentaProveedor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 462)
        Me.Controls.Add(Me.tbcCuenta)
        Me.Name = "FrmCuentaProveedor"
        Me.Text = "FrmCuentaProveedor"
        Me.tbcCuenta.ResumeLayout(False)
        Me.tbpCuenta.ResumeLayout(False)
        Me.gbxBuscar.ResumeLayout(False)
        Me.gbxBuscar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbcCuenta As System.Windows.Forms.TabControl
    Friend WithEvents lklNuevoEstadoCuenta As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpHastaCuenta As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtpDesdeCuenta As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnBuscarCuenta As System.Windows.Forms.Button
    Public WithEvents tbpCuenta As System.Windows.Forms.TabPage
    Private WithEvents rvCuenta As Telerik.ReportViewer.WinForms.ReportViewer
    Public WithEvents gbxBuscar As System.Windows.Forms.GroupBox
End Class
