Partial Class FrmRegistracionProv
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblServicioMerc As System.Windows.Forms.Label
    Friend WithEvents cmsNroFac As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnAutocompletarNro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbxCentroCostos As System.Windows.Forms.ComboBox
    Friend WithEvents lblTotalFactura As System.Windows.Forms.Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents lblTotImpuestos As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents lblTotSunt As Label
    Friend WithEvents pnlTipo As Panel
    Friend WithEvents pnlNro1 As Panel
    Friend WithEvents pnlNro2 As Panel
    Friend WithEvents pnlVencimiento As Panel
    Friend WithEvents pnlChkVencim As Panel
    Friend WithEvents pnlFecha As Panel
    Protected Friend WithEvents btnConfirmar As Button
    Protected Friend WithEvents dgvLineas As DataGridView
    Protected Friend WithEvents dgvMonedasOriginales As DataGridView
    Protected Friend WithEvents gbxTotalesOriginales As GroupBox
    Protected Friend WithEvents ErrorProvider1 As ErrorProvider
    Protected Friend WithEvents chkExcluirIva As CheckBox
    Protected Friend WithEvents gbxComprobante As GroupBox
    Protected Friend WithEvents tbcLineas As TabControl
    Protected Friend WithEvents pnlRojo As Panel
    Protected Friend WithEvents pnlAzul As Panel
    Protected Friend WithEvents pnlVerde As Panel
    Protected Friend WithEvents GroupBox4 As GroupBox
    Protected Friend WithEvents gbxFacturaImpuesto As GroupBox
    Protected Friend WithEvents dgvFacturaImpuesto As DataGridView
    Protected Friend WithEvents gbxFacturaExtra As GroupBox
    Protected Friend WithEvents dgvFacturaExtra As DataGridView
    Protected Friend WithEvents cmsLineas As ContextMenuStrip
    Protected Friend WithEvents cmsFacturaImpuesto As ContextMenuStrip
    Protected Friend WithEvents gbxFormaPago As GroupBox
    Protected Friend WithEvents btnModificarLinea As ToolStripMenuItem
    Protected Friend WithEvents btnQuitarLinea As ToolStripMenuItem
    Protected Friend WithEvents btnSeparador As ToolStripSeparator
    Protected Friend WithEvents btnModificarImporte As ToolStripMenuItem
    Protected Friend WithEvents btnModificarIva As ToolStripMenuItem
    Protected Friend WithEvents chkActualizarCatalogo As CheckBox
    Friend WithEvents gbxBulto As GroupBox
    Friend WithEvents tlpBulto As TableLayoutPanel
    Friend WithEvents lblTotalBulto As Label
    Friend WithEvents lblTitTotalBulto As Label
    Friend WithEvents lblDifBulto As Label
    Friend WithEvents lblTitDifBulto As Label
    Friend WithEvents erpLineas As ErrorProvider
    Friend WithEvents btnCambiarMoneda As ToolStripMenuItem
    Friend WithEvents colCantidad As DataGridViewTextBoxColumn
    Friend WithEvents colFacturaLinea As DataGridViewTextBoxColumn
    Friend WithEvents colId As DataGridViewTextBoxColumn
    Friend WithEvents codigoDataGridView As DataGridViewTextBoxColumn
    Friend WithEvents colCodProv As DataGridViewTextBoxColumn
    Friend WithEvents colDescripcion As DataGridViewTextBoxColumn
    Friend WithEvents colServicio As DataGridViewTextBoxColumn
    Friend WithEvents colGastoTipo As DataGridViewTextBoxColumn
End Class
