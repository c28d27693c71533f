<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmPagoTarjetaProv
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
        Me.components = New System.ComponentModel.Container()
        Me.pnlTarjeta = New System.Windows.Forms.Panel()
        Me.cbxServicio = New System.Windows.Forms.ComboBox()
        Me.txtNroCupon = New System.Windows.Forms.TextBox()
        Me.pnlDescPorc = New System.Windows.Forms.Panel()
        Me.txtTopeDesc = New System.Windows.Forms.TextBox()
        Me.lblImporteDescuento = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tlpTotales = New System.Windows.Forms.TableLayoutPanel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblPrimCuota = New System.Windows.Forms.Label()
        Me.lblImportePrimCuota = New System.Windows.Forms.Label()
        Me.lblImporteCuota = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblImporteTotal = New System.Windows.Forms.Label()
        Me.nudCuotas = New System.Windows.Forms.NumericUpDown()
        Me.cbxTipoDescuento = New System.Windows.Forms.ComboBox()
        Me.txtDescuento = New System.Windows.Forms.TextBox()
        Me.lblPorcentaje = New System.Windows.Forms.Label()
        Me.lblPeso = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxTarjetaPlastico = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dtpVencimiento = New System.Windows.Forms.DateTimePicker()
        Me.pnlTarjeta.SuspendLayout()
        Me.pnlDescPorc.SuspendLayout()
        Me.tlpTotales.SuspendLayout()
        CType(Me.nudCuotas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTarjeta
        '
        Me.pnlTarjeta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTarjeta.Controls.Add(Me.dtpVencimiento)
        Me.pnlTarjeta.Controls.Add(Me.cbxServicio)
        Me.pnlTarjeta.Controls.Add(Me.txtNroCupon)
        Me.pnlTarjeta.Controls.Add(Me.pnlDescPorc)
        Me.pnlTarjeta.Controls.Add(Me.tlpTotales)
        Me.pnlTarjeta.Controls.Add(Me.nudCuotas)
        Me.pnlTarjeta.Controls.Add(Me.cbxTipoDescuento)
        Me.pnlTarjeta.Controls.Add(Me.txtDescuento)
        Me.pnlTarjeta.Controls.Add(Me.lblPorcentaje)
        Me.pnlTarjeta.Controls.Add(Me.lblPeso)
        Me.pnlTarjeta.Controls.Add(Me.Label5)
        Me.pnlTarjeta.Controls.Add(Me.Label6)
        Me.pnlTarjeta.Controls.Add(Me.Label3)
        Me.pnlTarjeta.Controls.Add(Me.Label12)
        Me.pnlTarjeta.Controls.Add(Me.Label2)
        Me.pnlTarjeta.Controls.Add(Me.cbxTarjetaPlastico)
        Me.pnlTarjeta.Location = New System.Drawing.Point(12, 59)
        Me.pnlTarjeta.Name = "pnlTarjeta"
        Me.pnlTarjeta.Size = New System.Drawing.Size(442, 149)
        Me.pnlTarjeta.TabIndex = 0
        '
        'cbxServicio
        '
        Me.cbxServicio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxServicio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxServicio.FormattingEnabled = True
        Me.cbxServicio.Location = New System.Drawing.Point(296, 65)
        Me.cbxServicio.Name = "cbxServicio"
        Me.cbxServicio.Size = New System.Drawing.Size(142, 21)
        Me.cbxServicio.TabIndex = 6
        '
        'txtNroCupon
        '
        Me.txtNroCupon.Location = New System.Drawing.Point(207, 37)
        Me.txtNroCupon.Name = "txtNroCupon"
        Me.txtNroCupon.Size = New System.Drawing.Size(68, 20)
        Me.txtNroCupon.TabIndex = 2
        '
        'pnlDescPorc
        '
        Me.pnlDescPorc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDescPorc.Controls.Add(Me.txtTopeDesc)
        Me.pnlDescPorc.Controls.Add(Me.lblImporteDescuento)
        Me.pnlDescPorc.Controls.Add(Me.Label11)
        Me.pnlDescPorc.Controls.Add(Me.Label4)
        Me.pnlDescPorc.Location = New System.Drawing.Point(4, 91)
        Me.pnlDescPorc.Name = "pnlDescPorc"
        Me.pnlDescPorc.Size = New System.Drawing.Size(435, 26)
        Me.pnlDescPorc.TabIndex = 7
        '
        'txtTopeDesc
        '
        Me.txtTopeDesc.Location = New System.Drawing.Point(81, 3)
        Me.txtTopeDesc.Name = "txtTopeDesc"
        Me.txtTopeDesc.Size = New System.Drawing.Size(95, 20)
        Me.txtTopeDesc.TabIndex = 0
        '
        'lblImporteDescuento
        '
        Me.lblImporteDescuento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImporteDescuento.AutoEllipsis = True
        Me.lblImporteDescuento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporteDescuento.Location = New System.Drawing.Point(267, 7)
        Me.lblImporteDescuento.Name = "lblImporteDescuento"
        Me.lblImporteDescuento.Size = New System.Drawing.Size(97, 13)
        Me.lblImporteDescuento.TabIndex = 2
        Me.lblImporteDescuento.Text = "(.........)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(193, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(68, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Monto Desc:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(40, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Tope:"
        Me.ToolTip1.SetToolTip(Me.Label4, "Tope de Descuento")
        '
        'tlpTotales
        '
        Me.tlpTotales.ColumnCount = 6
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.43299!))
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.5567!))
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.43299!))
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.5567!))
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.43299!))
        Me.tlpTotales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.58763!))
        Me.tlpTotales.Controls.Add(Me.Label10, 2, 0)
        Me.tlpTotales.Controls.Add(Me.lblPrimCuota, 0, 0)
        Me.tlpTotales.Controls.Add(Me.lblImportePrimCuota, 1, 0)
        Me.tlpTotales.Controls.Add(Me.lblImporteCuota, 3, 0)
        Me.tlpTotales.Controls.Add(Me.Label7, 4, 0)
        Me.tlpTotales.Controls.Add(Me.lblImporteTotal, 5, 0)
        Me.tlpTotales.Location = New System.Drawing.Point(0, 124)
        Me.tlpTotales.Name = "tlpTotales"
        Me.tlpTotales.RowCount = 1
        Me.tlpTotales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpTotales.Size = New System.Drawing.Size(438, 16)
        Me.tlpTotales.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label10.Location = New System.Drawing.Point(146, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 16)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Cuota:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrimCuota
        '
        Me.lblPrimCuota.AutoSize = True
        Me.lblPrimCuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrimCuota.Location = New System.Drawing.Point(3, 0)
        Me.lblPrimCuota.Name = "lblPrimCuota"
        Me.lblPrimCuota.Size = New System.Drawing.Size(61, 16)
        Me.lblPrimCuota.TabIndex = 1
        Me.lblPrimCuota.Text = "1° Cuota:"
        Me.lblPrimCuota.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImportePrimCuota
        '
        Me.lblImportePrimCuota.AutoEllipsis = True
        Me.lblImportePrimCuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblImportePrimCuota.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportePrimCuota.Location = New System.Drawing.Point(70, 0)
        Me.lblImportePrimCuota.Name = "lblImportePrimCuota"
        Me.lblImportePrimCuota.Size = New System.Drawing.Size(70, 16)
        Me.lblImportePrimCuota.TabIndex = 0
        Me.lblImportePrimCuota.Text = "(.........)"
        Me.lblImportePrimCuota.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblImporteCuota
        '
        Me.lblImporteCuota.AutoEllipsis = True
        Me.lblImporteCuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblImporteCuota.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporteCuota.Location = New System.Drawing.Point(209, 0)
        Me.lblImporteCuota.Name = "lblImporteCuota"
        Me.lblImporteCuota.Size = New System.Drawing.Size(75, 16)
        Me.lblImporteCuota.TabIndex = 1
        Me.lblImporteCuota.Text = "(.........)"
        Me.lblImporteCuota.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(290, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 16)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Total:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImporteTotal
        '
        Me.lblImporteTotal.AutoEllipsis = True
        Me.lblImporteTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblImporteTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporteTotal.Location = New System.Drawing.Point(353, 0)
        Me.lblImporteTotal.Name = "lblImporteTotal"
        Me.lblImporteTotal.Size = New System.Drawing.Size(82, 16)
        Me.lblImporteTotal.TabIndex = 2
        Me.lblImporteTotal.Text = "(.........)"
        Me.lblImporteTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudCuotas
        '
        Me.nudCuotas.Location = New System.Drawing.Point(86, 38)
        Me.nudCuotas.Name = "nudCuotas"
        Me.nudCuotas.Size = New System.Drawing.Size(66, 20)
        Me.nudCuotas.TabIndex = 1
        '
        'cbxTipoDescuento
        '
        Me.cbxTipoDescuento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoDescuento.FormattingEnabled = True
        Me.cbxTipoDescuento.Location = New System.Drawing.Point(85, 64)
        Me.cbxTipoDescuento.Name = "cbxTipoDescuento"
        Me.cbxTipoDescuento.Size = New System.Drawing.Size(95, 21)
        Me.cbxTipoDescuento.TabIndex = 4
        '
        'txtDescuento
        '
        Me.txtDescuento.Location = New System.Drawing.Point(195, 64)
        Me.txtDescuento.Name = "txtDescuento"
        Me.txtDescuento.Size = New System.Drawing.Size(79, 20)
        Me.txtDescuento.TabIndex = 5
        '
        'lblPorcentaje
        '
        Me.lblPorcentaje.AutoSize = True
        Me.lblPorcentaje.Location = New System.Drawing.Point(281, 68)
        Me.lblPorcentaje.Name = "lblPorcentaje"
        Me.lblPorcentaje.Size = New System.Drawing.Size(15, 13)
        Me.lblPorcentaje.TabIndex = 1
        Me.lblPorcentaje.Text = "%"
        '
        'lblPeso
        '
        Me.lblPeso.AutoSize = True
        Me.lblPeso.Location = New System.Drawing.Point(183, 68)
        Me.lblPeso.Name = "lblPeso"
        Me.lblPeso.Size = New System.Drawing.Size(13, 13)
        Me.lblPeso.TabIndex = 1
        Me.lblPeso.Text = "$"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Descuento:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Cuotas:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(165, 41)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(41, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Cupón:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Tarjeta:"
        '
        'cbxTarjetaPlastico
        '
        Me.cbxTarjetaPlastico.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxTarjetaPlastico.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTarjetaPlastico.FormattingEnabled = True
        Me.cbxTarjetaPlastico.Location = New System.Drawing.Point(86, 12)
        Me.cbxTarjetaPlastico.Name = "cbxTarjetaPlastico"
        Me.cbxTarjetaPlastico.Size = New System.Drawing.Size(353, 21)
        Me.cbxTarjetaPlastico.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoEllipsis = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(441, 43)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Formulario sólo para tomar el panel y colocarlo dentro de otro form"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(277, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "1er Vencim:"
        '
        'dtpVencimiento
        '
        Me.dtpVencimiento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpVencimiento.Location = New System.Drawing.Point(341, 38)
        Me.dtpVencimiento.Name = "dtpVencimiento"
        Me.dtpVencimiento.Size = New System.Drawing.Size(98, 20)
        Me.dtpVencimiento.TabIndex = 3
        '
        'FrmPagoTarjetaProv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 220)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlTarjeta)
        Me.Name = "FrmPagoTarjetaProv"
        Me.Text = "FrmPagoTarjetaProv"
        Me.pnlTarjeta.ResumeLayout(False)
        Me.pnlTarjeta.PerformLayout()
        Me.pnlDescPorc.ResumeLayout(False)
        Me.pnlDescPorc.PerformLayout()
        Me.tlpTotales.ResumeLayout(False)
        Me.tlpTotales.PerformLayout()
        CType(Me.nudCuotas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxTipoDescuento As System.Windows.Forms.ComboBox
    Friend WithEvents txtDescuento As System.Windows.Forms.TextBox
    Friend WithEvents lblPorcentaje As System.Windows.Forms.Label
    Friend WithEvents lblPeso As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxTarjetaPlastico As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblImportePrimCuota As System.Windows.Forms.Label
    Friend WithEvents lblImporteCuota As System.Windows.Forms.Label
    Friend WithEvents lblImporteTotal As System.Windows.Forms.Label
    Friend WithEvents lblPrimCuota As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents nudCuotas As System.Windows.Forms.NumericUpDown
    Public WithEvents pnlTarjeta As System.Windows.Forms.Panel
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents tlpTotales As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlDescPorc As System.Windows.Forms.Panel
    Friend WithEvents txtTopeDesc As System.Windows.Forms.TextBox
    Friend WithEvents lblImporteDescuento As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtNroCupon As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cbxServicio As System.Windows.Forms.ComboBox
    Friend WithEvents dtpVencimiento As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
