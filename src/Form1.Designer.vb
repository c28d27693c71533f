<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.btnDesconectar = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPass = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDb = New System.Windows.Forms.TextBox()
        Me.btnConectar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHost = New System.Windows.Forms.TextBox()
        Me.gbxAcciones = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnRemExIngrSuc = New System.Windows.Forms.Button()
        Me.btnRemExEgrSuc = New System.Windows.Forms.Button()
        Me.btnRemExEgrProv = New System.Windows.Forms.Button()
        Me.btnRemExIngProv = New System.Windows.Forms.Button()
        Me.btnFrmRegInfCompVentas = New System.Windows.Forms.Button()
        Me.btnImportarPreciosExcel = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btnOrdenesDePago = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btnPagoSimple = New System.Windows.Forms.Button()
        Me.btnCentroCostos = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnAutorizarOC = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnActualizarPrecio = New System.Windows.Forms.Button()
        Me.FacturaCompraCantidad = New System.Windows.Forms.Button()
        Me.btnPagoDetalle = New System.Windows.Forms.Button()
        Me.FacturaCompra = New System.Windows.Forms.Button()
        Me.btnPagosProv = New System.Windows.Forms.Button()
        Me.btnPagoProv = New System.Windows.Forms.Button()
        Me.txtSucId = New System.Windows.Forms.TextBox()
        Me.txtUsuId = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblId = New System.Windows.Forms.Label()
        Me.txtId = New System.Windows.Forms.TextBox()
        Me.grpId = New System.Windows.Forms.GroupBox()
        Me.gbxAcciones.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpId.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDesconectar
        '
        Me.btnDesconectar.Enabled = False
        Me.btnDesconectar.Location = New System.Drawing.Point(657, 23)
        Me.btnDesconectar.Name = "btnDesconectar"
        Me.btnDesconectar.Size = New System.Drawing.Size(101, 23)
        Me.btnDesconectar.TabIndex = 7
        Me.btnDesconectar.Text = "DESCONECTAR"
        Me.btnDesconectar.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(348, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Password"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(351, 25)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.Size = New System.Drawing.Size(110, 20)
        Me.txtPass.TabIndex = 3
        Me.txtPass.Text = "<PASSWORD>"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(242, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "User"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(238, 25)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(107, 20)
        Me.txtUser.TabIndex = 2
        Me.txtUser.Text = "antuansis"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(124, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Database"
        '
        'txtDb
        '
        Me.txtDb.Location = New System.Drawing.Point(125, 25)
        Me.txtDb.Name = "txtDb"
        Me.txtDb.Size = New System.Drawing.Size(107, 20)
        Me.txtDb.TabIndex = 1
        Me.txtDb.Text = "garsania"
        '
        'btnConectar
        '
        Me.btnConectar.Location = New System.Drawing.Point(573, 23)
        Me.btnConectar.Name = "btnConectar"
        Me.btnConectar.Size = New System.Drawing.Size(78, 23)
        Me.btnConectar.TabIndex = 6
        Me.btnConectar.Text = "CONECTAR"
        Me.btnConectar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Host"
        '
        'txtHost
        '
        Me.txtHost.Location = New System.Drawing.Point(12, 25)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(107, 20)
        Me.txtHost.TabIndex = 0
        Me.txtHost.Text = "zentanix2.example"
        '
        'gbxAcciones
        '
        Me.gbxAcciones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxAcciones.Controls.Add(Me.grpId)
        Me.gbxAcciones.Controls.Add(Me.GroupBox1)
        Me.gbxAcciones.Controls.Add(Me.btnFrmRegInfCompVentas)
        Me.gbxAcciones.Controls.Add(Me.btnImportarPreciosExcel)
        Me.gbxAcciones.Controls.Add(Me.Button5)
        Me.gbxAcciones.Controls.Add(Me.btnOrdenesDePago)
        Me.gbxAcciones.Controls.Add(Me.Button4)
        Me.gbxAcciones.Controls.Add(Me.DataGridView1)
        Me.gbxAcciones.Controls.Add(Me.Button3)
        Me.gbxAcciones.Controls.Add(Me.btnPagoSimple)
        Me.gbxAcciones.Controls.Add(Me.btnCentroCostos)
        Me.gbxAcciones.Controls.Add(Me.Button2)
        Me.gbxAcciones.Controls.Add(Me.btnAutorizarOC)
        Me.gbxAcciones.Controls.Add(Me.Button1)
        Me.gbxAcciones.Controls.Add(Me.btnActualizarPrecio)
        Me.gbxAcciones.Controls.Add(Me.FacturaCompraCantidad)
        Me.gbxAcciones.Controls.Add(Me.btnPagoDetalle)
        Me.gbxAcciones.Controls.Add(Me.FacturaCompra)
        Me.gbxAcciones.Controls.Add(Me.btnPagosProv)
        Me.gbxAcciones.Controls.Add(Me.btnPagoProv)
        Me.gbxAcciones.Enabled = False
        Me.gbxAcciones.Location = New System.Drawing.Point(12, 52)
        Me.gbxAcciones.Name = "gbxAcciones"
        Me.gbxAcciones.Size = New System.Drawing.Size(746, 315)
        Me.gbxAcciones.TabIndex = 23
        Me.gbxAcciones.TabStop = False
        Me.gbxAcciones.Text = "Genericos"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnRemExIngrSuc)
        Me.GroupBox1.Controls.Add(Me.btnRemExEgrSuc)
        Me.GroupBox1.Controls.Add(Me.btnRemExEgrProv)
        Me.GroupBox1.Controls.Add(Me.btnRemExIngProv)
        Me.GroupBox1.Location = New System.Drawing.Point(540, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Remito Existencias"
        '
        'btnRemExIngrSuc
        '
        Me.btnRemExIngrSuc.Location = New System.Drawing.Point(105, 49)
        Me.btnRemExIngrSuc.Name = "btnRemExIngrSuc"
        Me.btnRemExIngrSuc.Size = New System.Drawing.Size(92, 23)
        Me.btnRemExIngrSuc.TabIndex = 1
        Me.btnRemExIngrSuc.Text = "R Ingreso a Suc"
        Me.btnRemExIngrSuc.UseVisualStyleBackColor = True
        '
        'btnRemExEgrSuc
        '
        Me.btnRemExEgrSuc.Location = New System.Drawing.Point(105, 20)
        Me.btnRemExEgrSuc.Name = "btnRemExEgrSuc"
        Me.btnRemExEgrSuc.Size = New System.Drawing.Size(92, 23)
        Me.btnRemExEgrSuc.TabIndex = 1
        Me.btnRemExEgrSuc.Text = "R Egreso a Suc"
        Me.btnRemExEgrSuc.UseVisualStyleBackColor = True
        '
        'btnRemExEgrProv
        '
        Me.btnRemExEgrProv.Location = New System.Drawing.Point(7, 49)
        Me.btnRemExEgrProv.Name = "btnRemExEgrProv"
        Me.btnRemExEgrProv.Size = New System.Drawing.Size(92, 23)
        Me.btnRemExEgrProv.TabIndex = 0
        Me.btnRemExEgrProv.Text = "R Egreso Prov"
        Me.btnRemExEgrProv.UseVisualStyleBackColor = True
        '
        'btnRemExIngProv
        '
        Me.btnRemExIngProv.Location = New System.Drawing.Point(7, 20)
        Me.btnRemExIngProv.Name = "btnRemExIngProv"
        Me.btnRemExIngProv.Size = New System.Drawing.Size(92, 23)
        Me.btnRemExIngProv.TabIndex = 0
        Me.btnRemExIngProv.Text = "R Ingreso Prov"
        Me.btnRemExIngProv.UseVisualStyleBackColor = True
        '
        'btnFrmRegInfCompVentas
        '
        Me.btnFrmRegInfCompVentas.Location = New System.Drawing.Point(444, 19)
        Me.btnFrmRegInfCompVentas.Name = "btnFrmRegInfCompVentas"
        Me.btnFrmRegInfCompVentas.Size = New System.Drawing.Size(74, 24)
        Me.btnFrmRegInfCompVentas.TabIndex = 13
        Me.btnFrmRegInfCompVentas.Text = "FrmRegInfCompVentas"
        Me.btnFrmRegInfCompVentas.UseVisualStyleBackColor = True
        '
        'btnImportarPreciosExcel
        '
        Me.btnImportarPreciosExcel.Location = New System.Drawing.Point(210, 222)
        Me.btnImportarPreciosExcel.Name = "btnImportarPreciosExcel"
        Me.btnImportarPreciosExcel.Size = New System.Drawing.Size(143, 23)
        Me.btnImportarPreciosExcel.TabIndex = 12
        Me.btnImportarPreciosExcel.Text = "Importar Precios xls"
        Me.btnImportarPreciosExcel.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(210, 106)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(193, 23)
        Me.Button5.TabIndex = 11
        Me.Button5.Text = "Factura Compra Garsania"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'btnOrdenesDePago
        '
        Me.btnOrdenesDePago.Location = New System.Drawing.Point(210, 135)
        Me.btnOrdenesDePago.Name = "btnOrdenesDePago"
        Me.btnOrdenesDePago.Size = New System.Drawing.Size(143, 23)
        Me.btnOrdenesDePago.TabIndex = 10
        Me.btnOrdenesDePago.Text = "Ordenes de pago"
        Me.btnOrdenesDePago.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(210, 19)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(220, 23)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "ABM Crédito y Débito Tipo"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(443, 155)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(288, 150)
        Me.DataGridView1.TabIndex = 8
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(6, 222)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(193, 23)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "FrmNotaCredDeb"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'btnPagoSimple
        '
        Me.btnPagoSimple.Location = New System.Drawing.Point(323, 48)
        Me.btnPagoSimple.Name = "btnPagoSimple"
        Me.btnPagoSimple.Size = New System.Drawing.Size(107, 23)
        Me.btnPagoSimple.TabIndex = 6
        Me.btnPagoSimple.Text = "Pago Simple"
        Me.btnPagoSimple.UseVisualStyleBackColor = True
        '
        'btnCentroCostos
        '
        Me.btnCentroCostos.Location = New System.Drawing.Point(210, 48)
        Me.btnCentroCostos.Name = "btnCentroCostos"
        Me.btnCentroCostos.Size = New System.Drawing.Size(107, 23)
        Me.btnCentroCostos.TabIndex = 6
        Me.btnCentroCostos.Text = "ABM Centro Costos"
        Me.btnCentroCostos.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(443, 126)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnAutorizarOC
        '
        Me.btnAutorizarOC.Location = New System.Drawing.Point(210, 77)
        Me.btnAutorizarOC.Name = "btnAutorizarOC"
        Me.btnAutorizarOC.Size = New System.Drawing.Size(107, 23)
        Me.btnAutorizarOC.TabIndex = 5
        Me.btnAutorizarOC.Text = "Autorizar OC"
        Me.btnAutorizarOC.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 193)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(193, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "FrmOrdenCompra"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnActualizarPrecio
        '
        Me.btnActualizarPrecio.Location = New System.Drawing.Point(6, 164)
        Me.btnActualizarPrecio.Name = "btnActualizarPrecio"
        Me.btnActualizarPrecio.Size = New System.Drawing.Size(193, 23)
        Me.btnActualizarPrecio.TabIndex = 4
        Me.btnActualizarPrecio.Text = "FrmActualizarPrecio"
        Me.btnActualizarPrecio.UseVisualStyleBackColor = True
        '
        'FacturaCompraCantidad
        '
        Me.FacturaCompraCantidad.Location = New System.Drawing.Point(6, 106)
        Me.FacturaCompraCantidad.Name = "FacturaCompraCantidad"
        Me.FacturaCompraCantidad.Size = New System.Drawing.Size(193, 23)
        Me.FacturaCompraCantidad.TabIndex = 3
        Me.FacturaCompraCantidad.Text = "FrmFacturaCompraCantidad"
        Me.FacturaCompraCantidad.UseVisualStyleBackColor = True
        '
        'btnPagoDetalle
        '
        Me.btnPagoDetalle.Location = New System.Drawing.Point(6, 135)
        Me.btnPagoDetalle.Name = "btnPagoDetalle"
        Me.btnPagoDetalle.Size = New System.Drawing.Size(193, 23)
        Me.btnPagoDetalle.TabIndex = 2
        Me.btnPagoDetalle.Text = "Detalle de Pagos"
        Me.btnPagoDetalle.UseVisualStyleBackColor = True
        '
        'FacturaCompra
        '
        Me.FacturaCompra.Location = New System.Drawing.Point(6, 77)
        Me.FacturaCompra.Name = "FacturaCompra"
        Me.FacturaCompra.Size = New System.Drawing.Size(193, 23)
        Me.FacturaCompra.TabIndex = 2
        Me.FacturaCompra.Text = "FrmFacturaCompra"
        Me.FacturaCompra.UseVisualStyleBackColor = True
        '
        'btnPagosProv
        '
        Me.btnPagosProv.Location = New System.Drawing.Point(6, 48)
        Me.btnPagosProv.Name = "btnPagosProv"
        Me.btnPagosProv.Size = New System.Drawing.Size(193, 23)
        Me.btnPagosProv.TabIndex = 1
        Me.btnPagosProv.Text = "Pagos a Proveedor"
        Me.btnPagosProv.UseVisualStyleBackColor = True
        '
        'btnPagoProv
        '
        Me.btnPagoProv.Location = New System.Drawing.Point(6, 19)
        Me.btnPagoProv.Name = "btnPagoProv"
        Me.btnPagoProv.Size = New System.Drawing.Size(193, 23)
        Me.btnPagoProv.TabIndex = 0
        Me.btnPagoProv.Text = "Pago a Proveedor"
        Me.btnPagoProv.UseVisualStyleBackColor = True
        '
        'txtSucId
        '
        Me.txtSucId.Location = New System.Drawing.Point(467, 25)
        Me.txtSucId.Name = "txtSucId"
        Me.txtSucId.Size = New System.Drawing.Size(46, 20)
        Me.txtSucId.TabIndex = 4
        Me.txtSucId.Text = "3"
        '
        'txtUsuId
        '
        Me.txtUsuId.Location = New System.Drawing.Point(519, 25)
        Me.txtUsuId.Name = "txtUsuId"
        Me.txtUsuId.Size = New System.Drawing.Size(46, 20)
        Me.txtUsuId.TabIndex = 5
        Me.txtUsuId.Text = "1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(464, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "SucId"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(516, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "UsuId"
        '
        'lblId
        '
        Me.lblId.AutoSize = True
        Me.lblId.Location = New System.Drawing.Point(11, 12)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(60, 13)
        Me.lblId.TabIndex = 0
        Me.lblId.Text = "Id a utilizar:"
        '
        'txtId
        '
        Me.txtId.Location = New System.Drawing.Point(77, 9)
        Me.txtId.Name = "txtId"
        Me.txtId.Size = New System.Drawing.Size(100, 20)
        Me.txtId.TabIndex = 1
        '
        'grpId
        '
        Me.grpId.Controls.Add(Me.txtId)
        Me.grpId.Controls.Add(Me.lblId)
        Me.grpId.Location = New System.Drawing.Point(540, 10)
        Me.grpId.Name = "grpId"
        Me.grpId.Size = New System.Drawing.Size(200, 33)
        Me.grpId.TabIndex = 16
        Me.grpId.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(770, 379)
        Me.Controls.Add(Me.gbxAcciones)
        Me.Controls.Add(Me.btnDesconectar)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUsuId)
        Me.Controls.Add(Me.txtSucId)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDb)
        Me.Controls.Add(Me.btnConectar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtHost)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.gbxAcciones.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpId.ResumeLayout(False)
        Me.grpId.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnDesconectar As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDb As System.Windows.Forms.TextBox
    Friend WithEvents btnConectar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents gbxAcciones As System.Windows.Forms.GroupBox
    Friend WithEvents btnPagoProv As System.Windows.Forms.Button
    Friend WithEvents btnPagosProv As System.Windows.Forms.Button
    Friend WithEvents txtSucId As System.Windows.Forms.TextBox
    Friend WithEvents txtUsuId As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FacturaCompra As System.Windows.Forms.Button
    Friend WithEvents btnPagoDetalle As System.Windows.Forms.Button
    Friend WithEvents FacturaCompraCantidad As System.Windows.Forms.Button
    Friend WithEvents btnActualizarPrecio As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents btnOrdenesDePago As System.Windows.Forms.Button
    Friend WithEvents btnCentroCostos As System.Windows.Forms.Button
    Friend WithEvents btnPagoSimple As System.Windows.Forms.Button
    Friend WithEvents btnAutorizarOC As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents btnImportarPreciosExcel As System.Windows.Forms.Button
    Friend WithEvents btnFrmRegInfCompVentas As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemExIngrSuc As System.Windows.Forms.Button
    Friend WithEvents btnRemExEgrSuc As System.Windows.Forms.Button
    Friend WithEvents btnRemExEgrProv As System.Windows.Forms.Button
    Friend WithEvents btnRemExIngProv As System.Windows.Forms.Button
    Friend WithEvents grpId As System.Windows.Forms.GroupBox
    Friend WithEvents txtId As System.Windows.Forms.TextBox
    Friend WithEvents lblId As System.Windows.Forms.Label

End Class
