<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmIngresarOrdCompraLinea
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FrmIngresarOrdCompraLinea))
        Me.ErrorProvider1 = New ErrorProvider(components)
        Me.pnlMercaderia = New Panel()
        Me.Label17 = New Label()
        Me.txtDescProd = New TextBox()
        Me.Label1 = New Label()
        Me.txtCodigoProducto = New TextBox()
        Me.lblTitCosto = New Label()
        Me.btnAgregarProducto = New Button()
        Me.txtCostoProducto = New TextBox()
        Me.Label18 = New Label()
        Me.numCant = New NumericUpDown()
        Me.Label21 = New Label()
        Me.cbxIvaProducto = New ComboBox()
        Me.btnCancelarProducto = New Button()
        CType(Me.ErrorProvider1, ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMercaderia.SuspendLayout()
        CType(Me.numCant, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'pnlMercaderia
        '
        Me.pnlMercaderia.BackColor = Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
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
        Me.pnlMercaderia.Dock = DockStyle.Fill
        Me.pnlMercaderia.Location = New Point(0, 0)
        Me.pnlMercaderia.Name = "pnlMercaderia"
        Me.pnlMercaderia.Size = New Size(766, 75)
        Me.pnlMercaderia.TabIndex = 201
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = Color.White
        Me.Label17.Location = New Point(421, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New Size(43, 13)
        Me.Label17.TabIndex = 193
        Me.Label17.Text = "Cant.:"
        '
        'txtDescProd
        '
        Me.txtDescProd.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
            Or AnchorStyles.Right), AnchorStyles)
        Me.txtDescProd.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescProd.Location = New Point(244, 41)
        Me.txtDescProd.Name = "txtDescProd"
        Me.txtDescProd.Size = New Size(482, 21)
        Me.txtDescProd.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = Color.White
        Me.Label1.Location = New Point(162, 45)
        Me.Label1.Margin = New Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New Size(78, 13)
        Me.Label1.TabIndex = 174
        Me.Label1.Text = "Descripción:"
        '
        'txtCodigoProducto
        '
        Me.txtCodigoProducto.Location = New Point(69, 11)
        Me.txtCodigoProducto.Name = "txtCodigoProducto"
        Me.txtCodigoProducto.Size = New Size(329, 21)
        Me.txtCodigoProducto.TabIndex = 0
        '
        'lblTitCosto
        '
        Me.lblTitCosto.AutoSize = True
        Me.lblTitCosto.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCosto.ForeColor = Color.White
        Me.lblTitCosto.Location = New Point(550, 15)
        Me.lblTitCosto.Name = "lblTitCosto"
        Me.lblTitCosto.Size = New Size(62, 13)
        Me.lblTitCosto.TabIndex = 189
        Me.lblTitCosto.Text = "Costo Br:"
        Me.lblTitCosto.TextAlign = ContentAlignment.TopRight
        '
        'btnAgregarProducto
        '
        Me.btnAgregarProducto.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        Me.btnAgregarProducto.ForeColor = Color.Black
        Me.btnAgregarProducto.Image = CType(resources.GetObject("btnAgregarProducto.Image"), Image)
        Me.btnAgregarProducto.Location = New Point(732, 8)
        Me.btnAgregarProducto.Name = "btnAgregarProducto"
        Me.btnAgregarProducto.Size = New Size(31, 25)
        Me.btnAgregarProducto.TabIndex = 10
        Me.btnAgregarProducto.UseVisualStyleBackColor = True
        '
        'txtCostoProducto
        '
        Me.txtCostoProducto.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostoProducto.Location = New Point(615, 12)
        Me.txtCostoProducto.Name = "txtCostoProducto"
        Me.txtCostoProducto.Size = New Size(111, 21)
        Me.txtCostoProducto.TabIndex = 3
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = Color.White
        Me.Label18.Location = New Point(14, 14)
        Me.Label18.Margin = New Padding(0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New Size(52, 13)
        Me.Label18.TabIndex = 173
        Me.Label18.Text = "Código:"
        '
        'numCant
        '
        Me.numCant.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.numCant.Location = New Point(468, 12)
        Me.numCant.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.numCant.Name = "numCant"
        Me.numCant.Size = New Size(59, 21)
        Me.numCant.TabIndex = 2
        Me.numCant.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = Color.White
        Me.Label21.Location = New Point(35, 44)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New Size(31, 13)
        Me.Label21.TabIndex = 176
        Me.Label21.Text = "Iva:"
        '
        'cbxIvaProducto
        '
        Me.cbxIvaProducto.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cbxIvaProducto.FormattingEnabled = True
        Me.cbxIvaProducto.Location = New Point(69, 41)
        Me.cbxIvaProducto.Name = "cbxIvaProducto"
        Me.cbxIvaProducto.Size = New Size(74, 21)
        Me.cbxIvaProducto.TabIndex = 6
        '
        'btnCancelarProducto
        '
        Me.btnCancelarProducto.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        Me.btnCancelarProducto.ForeColor = Color.Black
        Me.btnCancelarProducto.Image = CType(resources.GetObject("btnCancelarProducto.Image"), Image)
        Me.btnCancelarProducto.Location = New Point(732, 39)
        Me.btnCancelarProducto.Name = "btnCancelarProducto"
        Me.btnCancelarProducto.Size = New Size(31, 25)
        Me.btnCancelarProducto.TabIndex = 11
        Me.btnCancelarProducto.TextImageRelation = TextImageRelation.ImageAboveText
        Me.btnCancelarProducto.UseVisualStyleBackColor = True
        '
        'FrmIngresarOrdCompraLinea
        '
        Me.AutoScaleDimensions = New SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.AutoValidate = AutoValidate.EnableAllowFocusChange
        Me.BackColor = Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.ClientSize = New Size(766, 75)
        Me.Controls.Add(Me.pnlMercaderia)
        Me.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmIngresarOrdCompraLinea"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Ingresar Datos"
        CType(Me.ErrorProvider1, ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMercaderia.ResumeLayout(False)
        Me.pnlMercaderia.PerformLayout()
        CType(Me.numCant, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents pnlMercaderia As Panel
    Friend WithEvents Label17 As Label
    Friend WithEvents txtDescProd As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtCodigoProducto As TextBox
    Friend WithEvents lblTitCosto As Label
    Friend WithEvents btnAgregarProducto As Button
    Friend WithEvents txtCostoProducto As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents numCant As NumericUpDown
    Friend WithEvents Label21 As Label
    Friend WithEvents cbxIvaProducto As ComboBox
    Friend WithEvents btnCancelarProducto As Button
End Class
