Partial Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnCerrar As Button
    Friend WithEvents btnAutorizar As ToolStripMenuItem
    Friend WithEvents gbxFiltros As GroupBox
    Friend WithEvents dtpHasta As DateTimePicker
    Friend WithEvents dtpDesde As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lklNuevas As LinkLabel
    Friend WithEvents lklAutorizadas As LinkLabel
    Friend WithEvents spcTodo As SplitContainer
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents btnImprimirOC As ToolStripMenuItem
    Friend WithEvents spcDerecha As SplitContainer
    Friend WithEvents dgvOrdenCompraLinea As DataGridView
    Friend WithEvents pnlOrden As Panel
    Friend WithEvents lblUsuAuth As Label
    Friend WithEvents lblTitUsuarioAuth As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lblEntregada As Label
    Friend WithEvents lblFecha As Label
    Friend WithEvents lblProveedor As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblOrdenCompra As Label
    Friend WithEvents lblGasto As Label
    Friend WithEvents pnlGasto As Panel
    Friend WithEvents lblGDescripcion As Label
    Friend WithEvents lblGTitDescripcion As Label
    Friend WithEvents lblGTotal As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents lblGVencimiento As Label
    Friend WithEvents lblGFecha As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents dgvGastoCompraLinea As DataGridView
    Friend WithEvents lblGDiferencia As Label
    Friend WithEvents lblSucursal As Label
    Friend WithEvents lklVerComprobante As LinkLabel
    Protected Friend WithEvents btnCargarFactura As ToolStripMenuItem
    Protected Friend WithEvents btnCargarFacturaPrueba As ToolStripMenuItem
    Protected Friend WithEvents btnCargarGastoCaja As ToolStripMenuItem
    Protected Friend WithEvents btnCargarGastoCajaPru As ToolStripMenuItem
    Friend WithEvents btnEliminarOrdenCompra As ToolStripMenuItem
    Friend WithEvents btnUsuarioCompra As ToolStripMenuItem
    Friend WithEvents btnUsuarioRecibe As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents lblPagado As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblUsuSolicito As Label
    Friend WithEvents lblUsuRecibio As Label
    Friend WithEvents lblUsuCompro As Label
    Protected Friend WithEvents cmsLineasAuth As ContextMenuStrip
    Friend WithEvents btnModificarOC As ToolStripMenuItem
    Protected Friend WithEvents dgvOrdenesCompra As DataGridView
    Protected Friend WithEvents btnBuscar As Button
End Class
