<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGestionBanco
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
        Me.tbcBanco = New System.Windows.Forms.TabControl()
        Me.lblTituloCuenta = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'tbcBanco
        '
        Me.tbcBanco.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcBanco.Location = New System.Drawing.Point(12, 38)
        Me.tbcBanco.Name = "tbcBanco"
        Me.tbcBanco.SelectedIndex = 0
        Me.tbcBanco.Size = New System.Drawing.Size(660, 451)
        Me.tbcBanco.TabIndex = 0
        '
        'lblTituloCuenta
        '
        Me.lblTituloCuenta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTituloCuenta.AutoEllipsis = True
        Me.lblTituloCuenta.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTituloCuenta.Location = New System.Drawing.Point(12, 3)
        Me.lblTituloCuenta.Name = "lblTituloCuenta"
        Me.lblTituloCuenta.Size = New System.Drawing.Size(660, 32)
        Me.lblTituloCuenta.TabIndex = 1
        Me.lblTituloCuenta.Text = "Label1"
        Me.lblTituloCuenta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmGestionBanco
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 501)
        Me.Controls.Add(Me.lblTituloCuenta)
        Me.Controls.Add(Me.tbcBanco)
        Me.Name = "FrmGestionBanco"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestión Banco"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tbcBanco As TabControl
    Friend WithEvents lblTituloCuenta As Label
End Class
