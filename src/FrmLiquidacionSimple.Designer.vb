<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLiquidacionSimple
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
        Me.lblDesde = New System.Windows.Forms.Label()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.lblHasta = New System.Windows.Forms.Label()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.lblDisponibles = New System.Windows.Forms.Label()
        Me.colDComprobante = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDVencimiento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDCuota = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvDisponibles = New System.Windows.Forms.DataGridView()
        Me.lblMonto = New System.Windows.Forms.Label()
        Me.txtMonto = New System.Windows.Forms.TextBox()
        Me.btnSeleccionar = New System.Windows.Forms.Button()
        Me.lblSeleccion = New System.Windows.Forms.Label()
        Me.colSComprobante = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSVencimiento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvSeleccion = New System.Windows.Forms.DataGridView()
        Me.lblPagos = New System.Windows.Forms.Label()
        Me.colPFormaPago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvPagos = New System.Windows.Forms.DataGridView()
        Me.btnAgregarPago = New System.Windows.Forms.Button()
        Me.btnQuitarPago = New System.Windows.Forms.Button()
        Me.lblSaldo = New System.Windows.Forms.Label()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        CType(Me.dgvDisponibles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSeleccion, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'lblDesde
        '
        Me.lblDesde.Name = "lblDesde"
        Me.lblDesde.Location = New System.Drawing.Point(12, 40)
        Me.lblDesde.AutoSize = True
        Me.lblDesde.Text = "Desde"
        '
        'dtpDesde
        '
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Location = New System.Drawing.Point(56, 36)
        Me.dtpDesde.Size = New System.Drawing.Size(100, 20)
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        '
        'lblHasta
        '
        Me.lblHasta.Name = "lblHasta"
        Me.lblHasta.Location = New System.Drawing.Point(166, 40)
        Me.lblHasta.AutoSize = True
        Me.lblHasta.Text = "Hasta"
        '
        'dtpHasta
        '
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Location = New System.Drawing.Point(208, 36)
        Me.dtpHasta.Size = New System.Drawing.Size(100, 20)
        Me.dtpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        '
        'btnBuscar
        '
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Location = New System.Drawing.Point(318, 35)
        Me.btnBuscar.Size = New System.Drawing.Size(75, 23)
        Me.btnBuscar.Text = "Buscar"
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'lblDisponibles
        '
        Me.lblDisponibles.Name = "lblDisponibles"
        Me.lblDisponibles.Location = New System.Drawing.Point(12, 66)
        Me.lblDisponibles.AutoSize = True
        Me.lblDisponibles.Text = "Deuda pendiente"
        '
        'colDComprobante
        '
        Me.colDComprobante.Name = "colDComprobante"
        Me.colDComprobante.DataPropertyName = "vComprobante"
        Me.colDComprobante.HeaderText = "Comprobante"
        Me.colDComprobante.ReadOnly = True
        Me.colDComprobante.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colDVencimiento
        '
        Me.colDVencimiento.Name = "colDVencimiento"
        Me.colDVencimiento.DataPropertyName = "vencimiento"
        Me.colDVencimiento.HeaderText = "Vencimiento"
        Me.colDVencimiento.ReadOnly = True
        '
        'colDCuota
        '
        Me.colDCuota.Name = "colDCuota"
        Me.colDCuota.DataPropertyName = "cuota"
        Me.colDCuota.HeaderText = "Cuota"
        Me.colDCuota.ReadOnly = True
        '
        'colDImporte
        '
        Me.colDImporte.Name = "colDImporte"
        Me.colDImporte.DataPropertyName = "v_ImporteAcreedor"
        Me.colDImporte.HeaderText = "Saldo"
        Me.colDImporte.ReadOnly = True
        Me.colDImporte.DefaultCellStyle.Format = "N2"
        Me.colDImporte.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        '
        'dgvDisponibles
        '
        Me.dgvDisponibles.Name = "dgvDisponibles"
        Me.dgvDisponibles.AllowUserToAddRows = False
        Me.dgvDisponibles.AllowUserToDeleteRows = False
        Me.dgvDisponibles.AutoGenerateColumns = False
        Me.dgvDisponibles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDisponibles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDComprobante, Me.colDVencimiento, Me.colDCuota, Me.colDImporte})
        Me.dgvDisponibles.Location = New System.Drawing.Point(12, 84)
        Me.dgvDisponibles.Size = New System.Drawing.Size(660, 150)
        Me.dgvDisponibles.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvDisponibles.MultiSelect = False
        Me.dgvDisponibles.RowHeadersVisible = False
        Me.dgvDisponibles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDisponibles.ReadOnly = True
        '
        'lblMonto
        '
        Me.lblMonto.Name = "lblMonto"
        Me.lblMonto.Location = New System.Drawing.Point(12, 246)
        Me.lblMonto.AutoSize = True
        Me.lblMonto.Text = "Monto a pagar"
        '
        'txtMonto
        '
        Me.txtMonto.Name = "txtMonto"
        Me.txtMonto.Location = New System.Drawing.Point(96, 242)
        Me.txtMonto.Size = New System.Drawing.Size(100, 20)
        '
        'btnSeleccionar
        '
        Me.btnSeleccionar.Name = "btnSeleccionar"
        Me.btnSeleccionar.Location = New System.Drawing.Point(206, 241)
        Me.btnSeleccionar.Size = New System.Drawing.Size(90, 23)
        Me.btnSeleccionar.Text = "Seleccionar"
        Me.btnSeleccionar.UseVisualStyleBackColor = True
        '
        'lblSeleccion
        '
        Me.lblSeleccion.Name = "lblSeleccion"
        Me.lblSeleccion.Location = New System.Drawing.Point(12, 272)
        Me.lblSeleccion.AutoSize = True
        Me.lblSeleccion.Text = "A pagar"
        '
        'colSComprobante
        '
        Me.colSComprobante.Name = "colSComprobante"
        Me.colSComprobante.DataPropertyName = "vComprobante"
        Me.colSComprobante.HeaderText = "Comprobante"
        Me.colSComprobante.ReadOnly = True
        Me.colSComprobante.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colSVencimiento
        '
        Me.colSVencimiento.Name = "colSVencimiento"
        Me.colSVencimiento.DataPropertyName = "vencimiento"
        Me.colSVencimiento.HeaderText = "Vencimiento"
        Me.colSVencimiento.ReadOnly = True
        '
        'colSImporte
        '
        Me.colSImporte.Name = "colSImporte"
        Me.colSImporte.DataPropertyName = "vImporteModificado"
        Me.colSImporte.HeaderText = "Importe"
        Me.colSImporte.ReadOnly = True
        Me.colSImporte.DefaultCellStyle.Format = "N2"
        Me.colSImporte.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        '
        'dgvSeleccion
        '
        Me.dgvSeleccion.Name = "dgvSeleccion"
        Me.dgvSeleccion.AllowUserToAddRows = False
        Me.dgvSeleccion.AllowUserToDeleteRows = False
        Me.dgvSeleccion.AutoGenerateColumns = False
        Me.dgvSeleccion.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSeleccion.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSComprobante, Me.colSVencimiento, Me.colSImporte})
        Me.dgvSeleccion.Location = New System.Drawing.Point(12, 290)
        Me.dgvSeleccion.Size = New System.Drawing.Size(660, 110)
        Me.dgvSeleccion.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvSeleccion.MultiSelect = False
        Me.dgvSeleccion.RowHeadersVisible = False
        Me.dgvSeleccion.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSeleccion.ReadOnly = True
        '
        'lblPagos
        '
        Me.lblPagos.Name = "lblPagos"
        Me.lblPagos.Location = New System.Drawing.Point(12, 408)
        Me.lblPagos.AutoSize = True
        Me.lblPagos.Text = "Pagos"
        '
        'colPFormaPago
        '
        Me.colPFormaPago.Name = "colPFormaPago"
        Me.colPFormaPago.HeaderText = "Forma de pago"
        Me.colPFormaPago.ReadOnly = True
        Me.colPFormaPago.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colPImporte
        '
        Me.colPImporte.Name = "colPImporte"
        Me.colPImporte.DataPropertyName = "importe"
        Me.colPImporte.HeaderText = "Importe"
        Me.colPImporte.ReadOnly = True
        Me.colPImporte.DefaultCellStyle.Format = "N2"
        Me.colPImporte.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        '
        'dgvPagos
        '
        Me.dgvPagos.Name = "dgvPagos"
        Me.dgvPagos.AllowUserToAddRows = False
        Me.dgvPagos.AllowUserToDeleteRows = False
        Me.dgvPagos.AutoGenerateColumns = False
        Me.dgvPagos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPagos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colPFormaPago, Me.colPImporte})
        Me.dgvPagos.Location = New System.Drawing.Point(12, 426)
        Me.dgvPagos.Size = New System.Drawing.Size(660, 100)
        Me.dgvPagos.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvPagos.MultiSelect = False
        Me.dgvPagos.RowHeadersVisible = False
        Me.dgvPagos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPagos.ReadOnly = True
        '
        'btnAgregarPago
        '
        Me.btnAgregarPago.Name = "btnAgregarPago"
        Me.btnAgregarPago.Location = New System.Drawing.Point(12, 536)
        Me.btnAgregarPago.Size = New System.Drawing.Size(100, 23)
        Me.btnAgregarPago.Text = "Agregar pago"
        Me.btnAgregarPago.UseVisualStyleBackColor = True
        Me.btnAgregarPago.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'btnQuitarPago
        '
        Me.btnQuitarPago.Name = "btnQuitarPago"
        Me.btnQuitarPago.Location = New System.Drawing.Point(118, 536)
        Me.btnQuitarPago.Size = New System.Drawing.Size(100, 23)
        Me.btnQuitarPago.Text = "Quitar pago"
        Me.btnQuitarPago.UseVisualStyleBackColor = True
        Me.btnQuitarPago.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'lblSaldo
        '
        Me.lblSaldo.Name = "lblSaldo"
        Me.lblSaldo.Location = New System.Drawing.Point(230, 541)
        Me.lblSaldo.AutoSize = True
        Me.lblSaldo.Text = ""
        Me.lblSaldo.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        '
        'btnConfirmar
        '
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Location = New System.Drawing.Point(496, 536)
        Me.btnConfirmar.Size = New System.Drawing.Size(85, 23)
        Me.btnConfirmar.Text = "Confirmar"
        Me.btnConfirmar.UseVisualStyleBackColor = True
        Me.btnConfirmar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'btnCerrar
        '
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Location = New System.Drawing.Point(587, 536)
        Me.btnCerrar.Size = New System.Drawing.Size(85, 23)
        Me.btnCerrar.Text = "Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        Me.btnCerrar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'FrmLiquidacionSimple
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 571)
        Me.Controls.Add(Me.lblProveedor)
        Me.Controls.Add(Me.lblDesde)
        Me.Controls.Add(Me.dtpDesde)
        Me.Controls.Add(Me.lblHasta)
        Me.Controls.Add(Me.dtpHasta)
        Me.Controls.Add(Me.btnBuscar)
        Me.Controls.Add(Me.lblDisponibles)
        Me.Controls.Add(Me.dgvDisponibles)
        Me.Controls.Add(Me.lblMonto)
        Me.Controls.Add(Me.txtMonto)
        Me.Controls.Add(Me.btnSeleccionar)
        Me.Controls.Add(Me.lblSeleccion)
        Me.Controls.Add(Me.dgvSeleccion)
        Me.Controls.Add(Me.lblPagos)
        Me.Controls.Add(Me.dgvPagos)
        Me.Controls.Add(Me.btnAgregarPago)
        Me.Controls.Add(Me.btnQuitarPago)
        Me.Controls.Add(Me.lblSaldo)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.btnCerrar)
        Me.Name = "FrmLiquidacionSimple"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pago a Proveedor"
        CType(Me.dgvDisponibles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSeleccion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvPagos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProveedor As Label
    Friend WithEvents lblDesde As Label
    Friend WithEvents dtpDesde As DateTimePicker
    Friend WithEvents lblHasta As Label
    Friend WithEvents dtpHasta As DateTimePicker
    Friend WithEvents btnBuscar As Button
    Friend WithEvents lblDisponibles As Label
    Friend WithEvents colDComprobante As DataGridViewTextBoxColumn
    Friend WithEvents colDVencimiento As DataGridViewTextBoxColumn
    Friend WithEvents colDCuota As DataGridViewTextBoxColumn
    Friend WithEvents colDImporte As DataGridViewTextBoxColumn
    Friend WithEvents dgvDisponibles As DataGridView
    Friend WithEvents lblMonto As Label
    Friend WithEvents txtMonto As TextBox
    Friend WithEvents btnSeleccionar As Button
    Friend WithEvents lblSeleccion As Label
    Friend WithEvents colSComprobante As DataGridViewTextBoxColumn
    Friend WithEvents colSVencimiento As DataGridViewTextBoxColumn
    Friend WithEvents colSImporte As DataGridViewTextBoxColumn
    Friend WithEvents dgvSeleccion As DataGridView
    Friend WithEvents lblPagos As Label
    Friend WithEvents colPFormaPago As DataGridViewTextBoxColumn
    Friend WithEvents colPImporte As DataGridViewTextBoxColumn
    Friend WithEvents dgvPagos As DataGridView
    Friend WithEvents btnAgregarPago As Button
    Friend WithEvents btnQuitarPago As Button
    Friend WithEvents lblSaldo As Label
    Friend WithEvents btnConfirmar As Button
    Friend WithEvents btnCerrar As Button
End Class
