<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIngresar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIngresar))
        Me.lblNombreTxt = New System.Windows.Forms.Label()
        Me.txtDato = New System.Windows.Forms.TextBox()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.lblMensaje = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cbxDato = New System.Windows.Forms.ComboBox()
        Me.lblNombreCbx = New System.Windows.Forms.Label()
        Me.lblNombreDtp = New System.Windows.Forms.Label()
        Me.dtpDato = New System.Windows.Forms.DateTimePicker()
        Me.lblHs = New System.Windows.Forms.Label()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNombreTxt
        '
        Me.lblNombreTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNombreTxt.AutoSize = True
        Me.lblNombreTxt.Location = New System.Drawing.Point(25, 63)
        Me.lblNombreTxt.Name = "lblNombreTxt"
        Me.lblNombreTxt.Size = New System.Drawing.Size(39, 13)
        Me.lblNombreTxt.TabIndex = 1
        Me.lblNombreTxt.Text = "Dato:"
        Me.lblNombreTxt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDato
        '
        Me.txtDato.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDato.Location = New System.Drawing.Point(84, 59)
        Me.txtDato.Name = "txtDato"
        Me.txtDato.Size = New System.Drawing.Size(232, 21)
        Me.txtDato.TabIndex = 2
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAceptar.Location = New System.Drawing.Point(184, 156)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
        Me.btnAceptar.TabIndex = 3
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancelar.Location = New System.Drawing.Point(265, 156)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'lblMensaje
        '
        Me.lblMensaje.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMensaje.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensaje.Location = New System.Drawing.Point(12, 9)
        Me.lblMensaje.Name = "lblMensaje"
        Me.lblMensaje.Size = New System.Drawing.Size(328, 44)
        Me.lblMensaje.TabIndex = 4
        Me.lblMensaje.Text = "Mensaje"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'cbxDato
        '
        Me.cbxDato.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxDato.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDato.FormattingEnabled = True
        Me.cbxDato.Location = New System.Drawing.Point(84, 83)
        Me.cbxDato.Name = "cbxDato"
        Me.cbxDato.Size = New System.Drawing.Size(232, 21)
        Me.cbxDato.TabIndex = 5
        '
        'lblNombreCbx
        '
        Me.lblNombreCbx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNombreCbx.AutoSize = True
        Me.lblNombreCbx.Location = New System.Drawing.Point(25, 87)
        Me.lblNombreCbx.Name = "lblNombreCbx"
        Me.lblNombreCbx.Size = New System.Drawing.Size(39, 13)
        Me.lblNombreCbx.TabIndex = 1
        Me.lblNombreCbx.Text = "Dato:"
        Me.lblNombreCbx.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNombreDtp
        '
        Me.lblNombreDtp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNombreDtp.AutoSize = True
        Me.lblNombreDtp.Location = New System.Drawing.Point(25, 112)
        Me.lblNombreDtp.Name = "lblNombreDtp"
        Me.lblNombreDtp.Size = New System.Drawing.Size(39, 13)
        Me.lblNombreDtp.TabIndex = 6
        Me.lblNombreDtp.Text = "Dato:"
        Me.lblNombreDtp.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dtpDato
        '
        Me.dtpDato.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpDato.CustomFormat = "dd/MM/yyyy HH"
        Me.dtpDato.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDato.Location = New System.Drawing.Point(164, 108)
        Me.dtpDato.Name = "dtpDato"
        Me.dtpDato.Size = New System.Drawing.Size(124, 21)
        Me.dtpDato.TabIndex = 7
        Me.dtpDato.Value = New Date(2023, 2, 10, 11, 56, 2, 0)
        '
        'lblHs
        '
        Me.lblHs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHs.AutoSize = True
        Me.lblHs.Location = New System.Drawing.Point(296, 112)
        Me.lblHs.Name = "lblHs"
        Me.lblHs.Size = New System.Drawing.Size(20, 13)
        Me.lblHs.TabIndex = 6
        Me.lblHs.Text = "hs"
        Me.lblHs.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FrmIngresar
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(345, 185)
        Me.Controls.Add(Me.dtpDato)
        Me.Controls.Add(Me.lblHs)
        Me.Controls.Add(Me.lblNombreDtp)
        Me.Controls.Add(Me.cbxDato)
        Me.Controls.Add(Me.lblMensaje)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.txtDato)
        Me.Controls.Add(Me.lblNombreCbx)
        Me.Controls.Add(Me.lblNombreTxt)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmIngresar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ingresar Dato"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
