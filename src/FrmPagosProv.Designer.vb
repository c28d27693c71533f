<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPagosProv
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
        Me.lblProveedor = New System.Windows.Forms.Label()
        Me.colFormaPago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvPagos = New System.Windows.Forms.DataGridView()
        Me.lblTotalTit = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.btnAgregar = New System.Windows.Forms.Button()
        Me.btnQuitar = New System.Windows.Forms.Button()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        CType(Me.dgvPagos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProveedor
        '
        Me.lblProveedor.Name = "lblProveedor"
        Me.lblProveedor.Location = New System.Drawing.Point(12, 12)
        Me.lblProveedor.AutoSize = True
        Me.lblProveedor.Text = "Proveedor"
        '
        'colFormaPago
        '
        Me.colFormaPago.Name = "colFormaPago"
        Me.colFormaPago.HeaderText = "Forma de pago"
        Me.colFormaPago.ReadOnly = True
        Me.colFormaPago.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colFecha
        '
        Me.colFecha.Name = "colFecha"
        Me.colFecha.DataPropertyName = "fecha"
        Me.colFecha.HeaderText = "Fecha"
        Me.colFecha.ReadOnly = True
        '
        'colImporte
        '
        Me.colImporte.Name = "colImporte"
        Me.colImporte.DataPropertyName = "importe"
        Me.colImporte.HeaderText = "Importe"
        Me.colImporte.ReadOnly = True
        Me.colImporte.DefaultCellStyle.Format = "N2"
        Me.colImporte.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        '
        'dgvPagos
        '
        Me.dgvPagos.Name = "dgvPagos"
        Me.dgvPagos.AllowUserToAddRows = False
        Me.dgvPagos.AllowUserToDeleteRows = False
        Me.dgvPagos.AutoGenerateColumns = False
        Me.dgvPagos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPagos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFormaPago, Me.colFecha, Me.colImporte})
        Me.dgvPagos.Location = New System.Drawing.Point(12, 36)
        Me.dgvPagos.Size = New System.Drawing.Size(560, 260)
        Me.dgvPagos.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvPagos.MultiSelect = False
        Me.dgvPagos.RowHeadersVisible = False
        Me.dgvPagos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPagos.ReadOnly = True
        '
        'lblTotalTit
        '
        Me.lblTotalTit.Name = "lblTotalTit"
        Me.lblTotalTit.Location = New System.Drawing.Point(12, 309)
        Me.lblTotalTit.AutoSize = True
        Me.lblTotalTit.Text = "Total"
        Me.lblTotalTit.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'lblTotal
        '
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Location = New System.Drawing.Point(60, 309)
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Text = "0,00"
        Me.lblTotal.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'btnAgregar
        '
        Me.btnAgregar.Name = "btnAgregar"
        Me.btnAgregar.Location = New System.Drawing.Point(174, 304)
        Me.btnAgregar.Size = New System.Drawing.Size(90, 23)
        Me.btnAgregar.Text = "Agregar pago"
        Me.btnAgregar.UseVisualStyleBackColor = True
        Me.btnAgregar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'btnQuitar
        '
        Me.btnQuitar.Name = "btnQuitar"
        Me.btnQuitar.Location = New System.Drawing.Point(270, 304)
        Me.btnQuitar.Size = New System.Drawing.Size(90, 23)
        Me.btnQuitar.Text = "Quitar"
        Me.btnQuitar.UseVisualStyleBackColor = True
        Me.btnQuitar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'btnConfirmar
        '
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Location = New System.Drawing.Point(386, 304)
        Me.btnConfirmar.Size = New System.Drawing.Size(90, 23)
        Me.btnConfirmar.Text = "Confirmar"
        Me.btnConfirmar.UseVisualStyleBackColor = True
        Me.btnConfirmar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'btnCerrar
        '
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Location = New System.Drawing.Point(482, 304)
        Me.btnCerrar.Size = New System.Drawing.Size(90, 23)
        Me.btnCerrar.Text = "Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        Me.btnCerrar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'FrmPagosProv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 339)
        Me.Controls.Add(Me.lblProveedor)
        Me.Controls.Add(Me.dgvPagos)
        Me.Controls.Add(Me.lblTotalTit)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.btnAgregar)
        Me.Controls.Add(Me.btnQuitar)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.btnCerrar)
        Me.Name = "FrmPagosProv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pagos a Proveedor"
        CType(Me.dgvPagos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProveedor As Label
    Friend WithEvents colFormaPago As DataGridViewTextBoxColumn
    Friend WithEvents colFecha As DataGridViewTextBoxColumn
    Friend WithEvents colImporte As DataGridViewTextBoxColumn
    Friend WithEvents dgvPagos As DataGridView
    Friend WithEvents lblTotalTit As Label
    Friend WithEvents lblTotal As Label
    Friend WithEvents btnAgregar As Button
    Friend WithEvents btnQuitar As Button
    Friend WithEvents btnConfirmar As Button
    Friend WithEvents btnCerrar As Button
End Class
