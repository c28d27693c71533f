<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgDatosContratacionOC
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
        Me.tlpDatos = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTipoOperacion = New System.Windows.Forms.Label()
        Me.lblTipoOperacionValor = New System.Windows.Forms.Label()
        Me.lblNroConcurso = New System.Windows.Forms.Label()
        Me.txtNroConcurso = New System.Windows.Forms.TextBox()
        Me.lblDisposicionInterna = New System.Windows.Forms.Label()
        Me.txtDisposicionInterna = New System.Windows.Forms.TextBox()
        Me.lblPlazoEntrega = New System.Windows.Forms.Label()
        Me.txtPlazoEntrega = New System.Windows.Forms.TextBox()
        Me.lblLugarEntrega = New System.Windows.Forms.Label()
        Me.txtLugarEntrega = New System.Windows.Forms.TextBox()
        Me.lblSellado = New System.Windows.Forms.Label()
        Me.flpBotones = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tlpDatos.SuspendLayout()
        Me.flpBotones.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpDatos
        '
        Me.tlpDatos.AutoSize = True
        Me.tlpDatos.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpDatos.ColumnCount = 2
        Me.tlpDatos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpDatos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpDatos.Controls.Add(Me.lblTipoOperacion, 0, 0)
        Me.tlpDatos.Controls.Add(Me.lblTipoOperacionValor, 1, 0)
        Me.tlpDatos.Controls.Add(Me.lblNroConcurso, 0, 1)
        Me.tlpDatos.Controls.Add(Me.txtNroConcurso, 1, 1)
        Me.tlpDatos.Controls.Add(Me.lblDisposicionInterna, 0, 2)
        Me.tlpDatos.Controls.Add(Me.txtDisposicionInterna, 1, 2)
        Me.tlpDatos.Controls.Add(Me.lblPlazoEntrega, 0, 3)
        Me.tlpDatos.Controls.Add(Me.txtPlazoEntrega, 1, 3)
        Me.tlpDatos.Controls.Add(Me.lblLugarEntrega, 0, 4)
        Me.tlpDatos.Controls.Add(Me.txtLugarEntrega, 1, 4)
        Me.tlpDatos.Controls.Add(Me.lblSellado, 0, 5)
        Me.tlpDatos.Controls.Add(Me.flpBotones, 0, 6)
        Me.tlpDatos.Location = New System.Drawing.Point(12, 12)
        Me.tlpDatos.Name = "tlpDatos"
        Me.tlpDatos.RowCount = 7
        Me.tlpDatos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatos.Size = New System.Drawing.Size(560, 250)
        Me.tlpDatos.TabIndex = 0
        '
        'lblTipoOperacion
        '
        Me.lblTipoOperacion.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTipoOperacion.AutoSize = True
        Me.lblTipoOperacion.Name = "lblTipoOperacion"
        Me.lblTipoOperacion.TabIndex = 0
        Me.lblTipoOperacion.Text = "Tipo de operación:"
        '
        'lblTipoOperacionValor
        '
        Me.lblTipoOperacionValor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTipoOperacionValor.AutoSize = True
        Me.lblTipoOperacionValor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTipoOperacionValor.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.lblTipoOperacionValor.Name = "lblTipoOperacionValor"
        Me.lblTipoOperacionValor.TabIndex = 1
        '
        'lblNroConcurso
        '
        Me.lblNroConcurso.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblNroConcurso.AutoSize = True
        Me.lblNroConcurso.Name = "lblNroConcurso"
        Me.lblNroConcurso.TabIndex = 2
        Me.lblNroConcurso.Text = "N° de concurso:"
        '
        'txtNroConcurso
        '
        Me.txtNroConcurso.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNroConcurso.MaxLength = 50
        Me.txtNroConcurso.MinimumSize = New System.Drawing.Size(380, 0)
        Me.txtNroConcurso.Name = "txtNroConcurso"
        Me.txtNroConcurso.TabIndex = 3
        '
        'lblDisposicionInterna
        '
        Me.lblDisposicionInterna.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDisposicionInterna.AutoSize = True
        Me.lblDisposicionInterna.Name = "lblDisposicionInterna"
        Me.lblDisposicionInterna.TabIndex = 4
        Me.lblDisposicionInterna.Text = "Disposición interna N°:"
        '
        'txtDisposicionInterna
        '
        Me.txtDisposicionInterna.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisposicionInterna.MaxLength = 50
        Me.txtDisposicionInterna.MinimumSize = New System.Drawing.Size(380, 0)
        Me.txtDisposicionInterna.Name = "txtDisposicionInterna"
        Me.txtDisposicionInterna.TabIndex = 5
        '
        'lblPlazoEntrega
        '
        Me.lblPlazoEntrega.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPlazoEntrega.AutoSize = True
        Me.lblPlazoEntrega.Name = "lblPlazoEntrega"
        Me.lblPlazoEntrega.TabIndex = 8
        Me.lblPlazoEntrega.Text = "Plazo de entrega:"
        '
        'txtPlazoEntrega
        '
        Me.txtPlazoEntrega.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPlazoEntrega.MaxLength = 80
        Me.txtPlazoEntrega.MinimumSize = New System.Drawing.Size(380, 0)
        Me.txtPlazoEntrega.Name = "txtPlazoEntrega"
        Me.txtPlazoEntrega.TabIndex = 9
        '
        'lblLugarEntrega
        '
        Me.lblLugarEntrega.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLugarEntrega.AutoSize = True
        Me.lblLugarEntrega.Name = "lblLugarEntrega"
        Me.lblLugarEntrega.TabIndex = 10
        Me.lblLugarEntrega.Text = "Lugar de entrega:"
        '
        'txtLugarEntrega
        '
        Me.txtLugarEntrega.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLugarEntrega.MaxLength = 120
        Me.txtLugarEntrega.MinimumSize = New System.Drawing.Size(380, 40)
        Me.txtLugarEntrega.Multiline = True
        Me.txtLugarEntrega.Name = "txtLugarEntrega"
        Me.txtLugarEntrega.TabIndex = 11
        '
        'lblSellado
        '
        Me.lblSellado.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSellado.AutoSize = True
        Me.tlpDatos.SetColumnSpan(Me.lblSellado, 2)
        Me.lblSellado.Margin = New System.Windows.Forms.Padding(3, 10, 3, 3)
        Me.lblSellado.Name = "lblSellado"
        Me.lblSellado.TabIndex = 12
        Me.lblSellado.Text = "Sellado:"
        '
        'flpBotones
        '
        Me.flpBotones.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.flpBotones.AutoSize = True
        Me.flpBotones.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpDatos.SetColumnSpan(Me.flpBotones, 2)
        Me.flpBotones.Controls.Add(Me.btnCancelar)
        Me.flpBotones.Controls.Add(Me.btnAceptar)
        Me.flpBotones.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpBotones.Margin = New System.Windows.Forms.Padding(3, 10, 0, 0)
        Me.flpBotones.Name = "flpBotones"
        Me.flpBotones.TabIndex = 13
        Me.flpBotones.WrapContents = False
        '
        'btnCancelar
        '
        Me.btnCancelar.AutoSize = True
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.MinimumSize = New System.Drawing.Size(90, 30)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.TabIndex = 1
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnAceptar
        '
        Me.btnAceptar.AutoSize = True
        Me.btnAceptar.MinimumSize = New System.Drawing.Size(90, 30)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.TabIndex = 0
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DlgDatosContratacionOC
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(584, 274)
        Me.Controls.Add(Me.tlpDatos)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgDatosContratacionOC"
        Me.Padding = New System.Windows.Forms.Padding(12)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Datos de la contratación"
        Me.tlpDatos.ResumeLayout(False)
        Me.tlpDatos.PerformLayout()
        Me.flpBotones.ResumeLayout(False)
        Me.flpBotones.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tlpDatos As TableLayoutPanel
    Friend WithEvents lblTipoOperacion As Label
    Friend WithEvents lblTipoOperacionValor As Label
    Friend WithEvents lblNroConcurso As Label
    Friend WithEvents txtNroConcurso As TextBox
    Friend WithEvents lblDisposicionInterna As Label
    Friend WithEvents txtDisposicionInterna As TextBox
    Friend WithEvents lblPlazoEntrega As Label
    Friend WithEvents txtPlazoEntrega As TextBox
    Friend WithEvents lblLugarEntrega As Label
    Friend WithEvents txtLugarEntrega As TextBox
    Friend WithEvents lblSellado As Label
    Friend WithEvents flpBotones As FlowLayoutPanel
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnAceptar As Button
    Friend WithEvents ErrorProvider1 As ErrorProvider
End Class
