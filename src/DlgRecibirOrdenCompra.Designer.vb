<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgRecibirOrdenCompra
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
        Me.lblOrden = New System.Windows.Forms.Label()
        Me.colDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPendiente = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCantRecibida = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvLineas = New System.Windows.Forms.DataGridView()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblOrden
        '
        Me.lblOrden.Name = "lblOrden"
        Me.lblOrden.Location = New System.Drawing.Point(12, 12)
        Me.lblOrden.AutoSize = True
        Me.lblOrden.Text = "Orden de Compra"
        '
        'colDescripcion
        '
        Me.colDescripcion.Name = "colDescripcion"
        Me.colDescripcion.DataPropertyName = "descripcion"
        Me.colDescripcion.HeaderText = "Producto"
        Me.colDescripcion.ReadOnly = True
        Me.colDescripcion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colCantidad
        '
        Me.colCantidad.Name = "colCantidad"
        Me.colCantidad.DataPropertyName = "cantidad"
        Me.colCantidad.HeaderText = "Cantidad"
        Me.colCantidad.ReadOnly = True
        Me.colCantidad.DefaultCellStyle.Format = "N2"
        Me.colCantidad.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        '
        'colPendiente
        '
        Me.colPendiente.Name = "colPendiente"
        Me.colPendiente.DataPropertyName = "v_CantidadPendienteRemitoLinea"
        Me.colPendiente.HeaderText = "Pendiente"
        Me.colPendiente.ReadOnly = True
        Me.colPendiente.DefaultCellStyle.Format = "N2"
        Me.colPendiente.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        '
        'colCantRecibida
        '
        Me.colCantRecibida.Name = "colCantRecibida"
        Me.colCantRecibida.DataPropertyName = "vCantRecibida"
        Me.colCantRecibida.HeaderText = "Cant. recibida"
        Me.colCantRecibida.DefaultCellStyle.Format = "N2"
        Me.colCantRecibida.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colCantRecibida.ReadOnly = False
        '
        'dgvLineas
        '
        Me.dgvLineas.Name = "dgvLineas"
        Me.dgvLineas.AllowUserToAddRows = False
        Me.dgvLineas.AllowUserToDeleteRows = False
        Me.dgvLineas.AutoGenerateColumns = False
        Me.dgvLineas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLineas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDescripcion, Me.colCantidad, Me.colPendiente, Me.colCantRecibida})
        Me.dgvLineas.Location = New System.Drawing.Point(12, 36)
        Me.dgvLineas.Size = New System.Drawing.Size(560, 260)
        Me.dgvLineas.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvLineas.RowHeadersVisible = False
        Me.dgvLineas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btnAceptar
        '
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Location = New System.Drawing.Point(416, 304)
        Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        Me.btnAceptar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'btnCancelar
        '
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Location = New System.Drawing.Point(497, 304)
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        Me.btnCancelar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        'DlgRecibirOrdenCompra
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 339)
        Me.Controls.Add(Me.lblOrden)
        Me.Controls.Add(Me.dgvLineas)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.btnCancelar)
        Me.Name = "DlgRecibirOrdenCompra"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recibir Compra"
        CType(Me.dgvLineas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblOrden As Label
    Friend WithEvents colDescripcion As DataGridViewTextBoxColumn
    Friend WithEvents colCantidad As DataGridViewTextBoxColumn
    Friend WithEvents colPendiente As DataGridViewTextBoxColumn
    Friend WithEvents colCantRecibida As DataGridViewTextBoxColumn
    Friend WithEvents dgvLineas As DataGridView
    Friend WithEvents btnAceptar As Button
    Friend WithEvents btnCancelar As Button
End Class
