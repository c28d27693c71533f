<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIngresarOrdCompraLinea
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIngresarOrdCompraLinea))
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlMercaderia = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtDescProd = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodigoProducto = New System.Windows.Forms.TextBox()
        Me.lblTitCosto = New System.Windows.Forms.Label()
        Me.btnAgregarProducto = New System.Windows.Forms.Button()
        Me.txtCostoProducto = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.numCant = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cbxIvaProducto = New System.Windows.Forms.ComboBox()
        Me.btnCancelarProducto = New System.Windows.Forms.Button()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMercaderia.SuspendLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'pnlMercaderia
        '
        Me.pnlMercaderia.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlMercaderia.Controls.Add(Me.Label17)
        Me.pnlMercaderia.Controls.Add(Me.txtDescProd)
        Me.pnlMercaderia.Controls.Add(Me.Label1)
        Me.pnlMercaderia.Controls.Add(Me.txtCodigoProducto)
        Me.pnlMercaderia.Controls.Add(Me.lblTitCosto)
        Me.pnlMercaderia.Controls.Add(Me.btnAgregarProducto)
        Me.pnlMercaderia.Controls.Add(Me.txtCostoProducto)
        Me.pnlMercaderia.Controls.Add(Me.Label18)
        Me.pnlMercaderia.Controls.Add(Me.numCant)
        Me.pnlMercaderia.Controls.Add(Me.Label21)
        Me.pnlMercaderia.Controls.Add(Me.cbxIvaProducto)
        Me.pnlMercaderia.Controls.Add(Me.btnCancelarProducto)
        Me.pnlMercaderia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMercaderia.Location = New System.Drawing.Point(0, 0)
        Me.pnlMercaderia.Name = "pnlMercaderia"
        Me.pnlMercaderia.Size = New System.Drawing.Size(766, 75)
        Me.pnlMercaderia.TabIndex = 201
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(421, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(43, 13)
        Me.Label17.TabIndex = 193
        Me.Label17.Text = "Cant.:"
        '
        'txtDescProd
        '
        Me.txtDescProd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescProd.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescProd.Location = New System.Drawing.Point(244, 41)
        Me.txtDescProd.Name = "txtDescProd"
        Me.txtDescProd.Size = New System.Drawing.Size(482, 21)
        Me.txtDescProd.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(162, 45)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 174
        Me.Label1.Text = "Descripción:"
        '
        'txtCodigoProducto
        '
        Me.txtCodigoProducto.Location = New System.Drawing.Point(69, 11)
        Me.txtCodigoProducto.Name = "txtCodigoProducto"
        Me.txtCodigoProducto.Size = New System.Drawing.Size(329, 21)
        Me.txtCodigoProducto.TabIndex = 0
        '
        'lblTitCosto
        '
        Me.lblTitCosto.AutoSize = True
        Me.lblTitCosto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCosto.ForeColor = System.Drawing.Color.White
        Me.lblTitCosto.Location = New System.Drawing.Point(550, 15)
        Me.lblTitCosto.Name = "lblTitCosto"
        Me.lblTitCosto.Size = New System.Drawing.Size(62, 13)
        Me.lblTitCosto.TabIndex = 189
        Me.lblTitCosto.Text = "Costo Br:"
        Me.lblTitCosto.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAgregarProducto
        '
        Me.btnAgregarProducto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAgregarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnAgregarProducto.Image = CType(resources.GetObject("btnAgregarProducto.Image"), System.Drawing.Image)
        Me.btnAgregarProducto.Location = New System.Drawing.Point(732, 8)
        Me.btnAgregarProducto.Name = "btnAgregarProducto"
        Me.btnAgregarProducto.Size = New System.Drawing.Size(31, 25)
        Me.btnAgregarProducto.TabIndex = 10
        Me.btnAgregarProducto.UseVisualStyleBackColor = True
        '
        'txtCostoProducto
        '
        Me.txtCostoProducto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostoProducto.Location = New System.Drawing.Point(615, 12)
        Me.txtCostoProducto.Name = "txtCostoProducto"
        Me.txtCostoProducto.Size = New System.Drawing.Size(111, 21)
        Me.txtCostoProducto.TabIndex = 3
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(14, 14)
        Me.Label18.Margin = New System.Windows.Forms.Padding(0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(52, 13)
        Me.Label18.TabIndex = 173
        Me.Label18.Text = "Código:"
        '
        'numCant
        '
        Me.numCant.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numCant.Location = New System.Drawing.Point(468, 12)
        Me.numCant.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.numCant.Name = "numCant"
        Me.numCant.Size = New System.Drawing.Size(59, 21)
        Me.numCant.TabIndex = 2
        Me.numCant.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(35, 44)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(31, 13)
        Me.Label21.TabIndex = 176
        Me.Label21.Text = "Iva:"
        '
        'cbxIvaProducto
        '
        Me.cbxIvaProducto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIvaProducto.FormattingEnabled = True
        Me.cbxIvaProducto.Location = New System.Drawing.Point(69, 41)
        Me.cbxIvaProducto.Name = "cbxIvaProducto"
        Me.cbxIvaProducto.Size = New System.Drawing.Size(74, 21)
        Me.cbxIvaProducto.TabIndex = 6
        '
        'btnCancelarProducto
        '
        Me.btnCancelarProducto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarProducto.ForeColor = System.Drawing.Color.Black
        Me.btnCancelarProducto.Image = CType(resources.GetObject("btnCancelarProducto.Image"), System.Drawing.Image)
        Me.btnCancelarProducto.Location = New System.Drawing.Point(732, 39)
        Me.btnCancelarProducto.Name = "btnCancelarProducto"
        Me.btnCancelarProducto.Size = New System.Drawing.Size(31, 25)
        Me.btnCancelarProducto.TabIndex = 11
        Me.btnCancelarProducto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancelarProducto.UseVisualStyleBackColor = True
        '
        'FrmIngresarOrdCompraLinea
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(766, 75)
        Me.Controls.Add(Me.pnlMercaderia)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmIngresarOrdCompraLinea"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ingresar Datos"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMercaderia.ResumeLayout(False)
        Me.pnlMercaderia.PerformLayout()
        CType(Me.numCant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
