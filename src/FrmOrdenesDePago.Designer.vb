<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOrdenesDePago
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
        Me.components = New System.ComponentModel.Container()
        Me.tbcOrdenesDePago = New System.Windows.Forms.TabControl()
        Me.tbpPageOrdenesDePago = New System.Windows.Forms.TabPage()
        Me.spcOrdenes = New System.Windows.Forms.SplitContainer()
        Me.dgvOrdenesDePago = New System.Windows.Forms.DataGridView()
        Me.colNroOrden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEstado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colObservaciones = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsOrdenDePago = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnVerPagos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAnularOrden = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEliminarOrden = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnVincularRecibo = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgvFormasDePago = New System.Windows.Forms.DataGridView()
        Me.colFormaPago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFechaPago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImportePago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlFiltros = New System.Windows.Forms.Panel()
        Me.lblDesde = New System.Windows.Forms.Label()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.lblHasta = New System.Windows.Forms.Label()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.btnBuscarOrdenDePago = New System.Windows.Forms.Button()
        Me.tbcOrdenesDePago.SuspendLayout()
        Me.tbpPageOrdenesDePago.SuspendLayout()
        CType(Me.spcOrdenes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcOrdenes.Panel1.SuspendLayout()
        Me.spcOrdenes.Panel2.SuspendLayout()
        Me.spcOrdenes.SuspendLayout()
        CType(Me.dgvOrdenesDePago, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsOrdenDePago.SuspendLayout()
        CType(Me.dgvFormasDePago, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFiltros.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcOrdenesDePago
        '
        Me.tbcOrdenesDePago.Controls.Add(Me.tbpPageOrdenesDePago)
        Me.tbcOrdenesDePago.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcOrdenesDePago.Location = New System.Drawing.Point(0, 0)
        Me.tbcOrdenesDePago.Name = "tbcOrdenesDePago"
        Me.tbcOrdenesDePago.SelectedIndex = 0
        Me.tbcOrdenesDePago.Size = New System.Drawing.Size(784, 461)
        Me.tbcOrdenesDePago.TabIndex = 0
        '
        'tbpPageOrdenesDePago
        '
        Me.tbpPageOrdenesDePago.Controls.Add(Me.spcOrdenes)
        Me.tbpPageOrdenesDePago.Controls.Add(Me.pnlFiltros)
        Me.tbpPageOrdenesDePago.Location = New System.Drawing.Point(4, 22)
        Me.tbpPageOrdenesDePago.Name = "tbpPageOrdenesDePago"
        Me.tbpPageOrdenesDePago.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpPageOrdenesDePago.Size = New System.Drawing.Size(776, 435)
        Me.tbpPageOrdenesDePago.TabIndex = 0
        Me.tbpPageOrdenesDePago.Text = "Órdenes de Pago"
        Me.tbpPageOrdenesDePago.UseVisualStyleBackColor = True
        '
        'spcOrdenes
        '
        Me.spcOrdenes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcOrdenes.Location = New System.Drawing.Point(3, 39)
        Me.spcOrdenes.Name = "spcOrdenes"
        Me.spcOrdenes.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.spcOrdenes.Panel1.Controls.Add(Me.dgvOrdenesDePago)
        Me.spcOrdenes.Panel2.Controls.Add(Me.dgvFormasDePago)
        Me.spcOrdenes.Size = New System.Drawing.Size(770, 393)
        Me.spcOrdenes.SplitterDistance = 260
        Me.spcOrdenes.TabIndex = 1
        '
        'dgvOrdenesDePago
        '
        Me.dgvOrdenesDePago.AllowUserToAddRows = False
        Me.dgvOrdenesDePago.AllowUserToDeleteRows = False
        Me.dgvOrdenesDePago.AutoGenerateColumns = False
        Me.dgvOrdenesDePago.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOrdenesDePago.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNroOrden, Me.colFecha, Me.colImporte, Me.colEstado, Me.colObservaciones})
        Me.dgvOrdenesDePago.ContextMenuStrip = Me.cmsOrdenDePago
        Me.dgvOrdenesDePago.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvOrdenesDePago.Location = New System.Drawing.Point(0, 0)
        Me.dgvOrdenesDePago.MultiSelect = False
        Me.dgvOrdenesDePago.Name = "dgvOrdenesDePago"
        Me.dgvOrdenesDePago.ReadOnly = True
        Me.dgvOrdenesDePago.RowHeadersVisible = False
        Me.dgvOrdenesDePago.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOrdenesDePago.Size = New System.Drawing.Size(770, 260)
        Me.dgvOrdenesDePago.TabIndex = 0
        '
        'colNroOrden
        '
        Me.colNroOrden.DataPropertyName = "nro_orden"
        Me.colNroOrden.HeaderText = "Nro. Orden"
        Me.colNroOrden.Name = "colNroOrden"
        Me.colNroOrden.ReadOnly = True
        '
        'colFecha
        '
        Me.colFecha.DataPropertyName = "fechahora"
        Me.colFecha.HeaderText = "Fecha"
        Me.colFecha.Name = "colFecha"
        Me.colFecha.ReadOnly = True
        '
        'colImporte
        '
        Me.colImporte.DefaultCellStyle.Format = "N2"
        Me.colImporte.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colImporte.HeaderText = "Importe"
        Me.colImporte.Name = "colImporte"
        Me.colImporte.ReadOnly = True
        '
        'colEstado
        '
        Me.colEstado.HeaderText = "Estado"
        Me.colEstado.Name = "colEstado"
        Me.colEstado.ReadOnly = True
        '
        'colObservaciones
        '
        Me.colObservaciones.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colObservaciones.DataPropertyName = "observaciones"
        Me.colObservaciones.HeaderText = "Observaciones"
        Me.colObservaciones.Name = "colObservaciones"
        Me.colObservaciones.ReadOnly = True
        '
        'cmsOrdenDePago
        '
        Me.cmsOrdenDePago.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnVerPagos, Me.btnAnularOrden, Me.btnEliminarOrden, Me.btnVincularRecibo})
        Me.cmsOrdenDePago.Name = "cmsOrdenDePago"
        Me.cmsOrdenDePago.Size = New System.Drawing.Size(181, 92)
        '
        'btnVerPagos
        '
        Me.btnVerPagos.Name = "btnVerPagos"
        Me.btnVerPagos.Size = New System.Drawing.Size(180, 22)
        Me.btnVerPagos.Text = "Ver pagos"
        '
        'btnAnularOrden
        '
        Me.btnAnularOrden.Name = "btnAnularOrden"
        Me.btnAnularOrden.Size = New System.Drawing.Size(180, 22)
        Me.btnAnularOrden.Text = "Anular orden"
        '
        'btnEliminarOrden
        '
        Me.btnEliminarOrden.Name = "btnEliminarOrden"
        Me.btnEliminarOrden.Size = New System.Drawing.Size(180, 22)
        Me.btnEliminarOrden.Text = "Eliminar orden"
        '
        'btnVincularRecibo
        '
        Me.btnVincularRecibo.Enabled = False
        Me.btnVincularRecibo.Name = "btnVincularRecibo"
        Me.btnVincularRecibo.Size = New System.Drawing.Size(180, 22)
        Me.btnVincularRecibo.Text = "Vincular recibo"
        '
        'dgvFormasDePago
        '
        Me.dgvFormasDePago.AllowUserToAddRows = False
        Me.dgvFormasDePago.AllowUserToDeleteRows = False
        Me.dgvFormasDePago.AutoGenerateColumns = False
        Me.dgvFormasDePago.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFormasDePago.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFormaPago, Me.colFechaPago, Me.colImportePago})
        Me.dgvFormasDePago.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFormasDePago.Location = New System.Drawing.Point(0, 0)
        Me.dgvFormasDePago.Name = "dgvFormasDePago"
        Me.dgvFormasDePago.ReadOnly = True
        Me.dgvFormasDePago.RowHeadersVisible = False
        Me.dgvFormasDePago.Size = New System.Drawing.Size(770, 129)
        Me.dgvFormasDePago.TabIndex = 0
        '
        'colFormaPago
        '
        Me.colFormaPago.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFormaPago.HeaderText = "Forma de pago"
        Me.colFormaPago.Name = "colFormaPago"
        Me.colFormaPago.ReadOnly = True
        '
        'colFechaPago
        '
        Me.colFechaPago.DataPropertyName = "fecha"
        Me.colFechaPago.HeaderText = "Fecha"
        Me.colFechaPago.Name = "colFechaPago"
        Me.colFechaPago.ReadOnly = True
        '
        'colImportePago
        '
        Me.colImportePago.DataPropertyName = "importe"
        Me.colImportePago.DefaultCellStyle.Format = "N2"
        Me.colImportePago.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colImportePago.HeaderText = "Importe"
        Me.colImportePago.Name = "colImportePago"
        Me.colImportePago.ReadOnly = True
        '
        'pnlFiltros
        '
        Me.pnlFiltros.Controls.Add(Me.lblDesde)
        Me.pnlFiltros.Controls.Add(Me.dtpDesde)
        Me.pnlFiltros.Controls.Add(Me.lblHasta)
        Me.pnlFiltros.Controls.Add(Me.dtpHasta)
        Me.pnlFiltros.Controls.Add(Me.btnBuscarOrdenDePago)
        Me.pnlFiltros.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFiltros.Location = New System.Drawing.Point(3, 3)
        Me.pnlFiltros.Name = "pnlFiltros"
        Me.pnlFiltros.Size = New System.Drawing.Size(770, 36)
        Me.pnlFiltros.TabIndex = 0
        '
        'lblDesde
        '
        Me.lblDesde.AutoSize = True
        Me.lblDesde.Location = New System.Drawing.Point(3, 10)
        Me.lblDesde.Name = "lblDesde"
        Me.lblDesde.Text = "Desde"
        '
        'dtpDesde
        '
        Me.dtpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDesde.Location = New System.Drawing.Point(48, 6)
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Size = New System.Drawing.Size(100, 20)
        Me.dtpDesde.TabIndex = 1
        '
        'lblHasta
        '
        Me.lblHasta.AutoSize = True
        Me.lblHasta.Location = New System.Drawing.Point(160, 10)
        Me.lblHasta.Name = "lblHasta"
        Me.lblHasta.Text = "Hasta"
        '
        'dtpHasta
        '
        Me.dtpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpHasta.Location = New System.Drawing.Point(202, 6)
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Size = New System.Drawing.Size(100, 20)
        Me.dtpHasta.TabIndex = 2
        '
        'btnBuscarOrdenDePago
        '
        Me.btnBuscarOrdenDePago.Location = New System.Drawing.Point(316, 5)
        Me.btnBuscarOrdenDePago.Name = "btnBuscarOrdenDePago"
        Me.btnBuscarOrdenDePago.Size = New System.Drawing.Size(75, 23)
        Me.btnBuscarOrdenDePago.TabIndex = 3
        Me.btnBuscarOrdenDePago.Text = "Buscar"
        Me.btnBuscarOrdenDePago.UseVisualStyleBackColor = True
        '
        'FrmOrdenesDePago
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.tbcOrdenesDePago)
        Me.Name = "FrmOrdenesDePago"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Órdenes de Pago"
        Me.tbcOrdenesDePago.ResumeLayout(False)
        Me.tbpPageOrdenesDePago.ResumeLayout(False)
        Me.spcOrdenes.Panel1.ResumeLayout(False)
        Me.spcOrdenes.Panel2.ResumeLayout(False)
        CType(Me.spcOrdenes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcOrdenes.ResumeLayout(False)
        CType(Me.dgvOrdenesDePago, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsOrdenDePago.ResumeLayout(False)
        CType(Me.dgvFormasDePago, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFiltros.ResumeLayout(False)
        Me.pnlFiltros.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tbcOrdenesDePago As TabControl
    Friend WithEvents tbpPageOrdenesDePago As TabPage
    Friend WithEvents spcOrdenes As SplitContainer
    Friend WithEvents dgvOrdenesDePago As DataGridView
    Friend WithEvents colNroOrden As DataGridViewTextBoxColumn
    Friend WithEvents colFecha As DataGridViewTextBoxColumn
    Friend WithEvents colImporte As DataGridViewTextBoxColumn
    Friend WithEvents colEstado As DataGridViewTextBoxColumn
    Friend WithEvents colObservaciones As DataGridViewTextBoxColumn
    Friend WithEvents cmsOrdenDePago As ContextMenuStrip
    Friend WithEvents btnVerPagos As ToolStripMenuItem
    Friend WithEvents btnAnularOrden As ToolStripMenuItem
    Friend WithEvents btnEliminarOrden As ToolStripMenuItem
    Friend WithEvents btnVincularRecibo As ToolStripMenuItem
    Friend WithEvents dgvFormasDePago As DataGridView
    Friend WithEvents colFormaPago As DataGridViewTextBoxColumn
    Friend WithEvents colFechaPago As DataGridViewTextBoxColumn
    Friend WithEvents colImportePago As DataGridViewTextBoxColumn
    Friend WithEvents pnlFiltros As Panel
    Friend WithEvents lblDesde As Label
    Friend WithEvents dtpDesde As DateTimePicker
    Friend WithEvents lblHasta As Label
    Friend WithEvents dtpHasta As DateTimePicker
    Friend WithEvents btnBuscarOrdenDePago As Button
End Class
