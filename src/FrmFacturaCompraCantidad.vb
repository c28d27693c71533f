Imports System.Data.SqlClient
Imports Telerik.WinControls.UI
Imports modFuncionesLocales
Imports modServicios
Imports modComunicacion


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control here is declared Friend WithEvents, so any method with a Handles clause naming
    ''' it is wired to its events, and assigning a new instance to the field moves those handlers
    ''' onto that instance. The Global prefix makes the type resolve from the root namespace, so a
    ''' project namespace called System cannot shadow it.
    ''' </summary>
    Friend WithEvents lblPorcUtil As Global.System.Windows.Forms.Label
    Friend WithEvents lblUtilidadProducto As Global.System.Windows.Forms.Label
    Friend WithEvents txtUtilidadProducto As Global.System.Windows.Forms.TextBox
    Friend WithEvents pbxAutorizarActualizarCostos As Global.System.Windows.Forms.PictureBox
    Friend WithEvents Label17 As Global.System.Windows.Forms.Label
    Friend WithEvents Label18 As Global.System.Windows.Forms.Label
    ''' <summary>
    ''' The NumericUpDown value is a Decimal that the control keeps between its Minimum and Maximum,
    ''' so code reading it never sees an out-of-range number.
    ''' </summary>
    Friend WithEvents nudCantGasto As Global.System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' The DateTimePicker value is always a full DateTime, including a time part, even when only
    ''' the date is shown.
    ''' </summary>
    Friend WithEvents dtpVencimientoGastos As Global.System.Windows.Forms.DateTimePicker
    Friend WithEvents Label24 As Global.System.Windows.Forms.Label
    Friend WithEvents cbxSucursalGasto As Global.System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As Global.System.Windows.Forms.Label
    Friend WithEvents Label15 As Global.System.Windows.Forms.Label
    Friend WithEvents lblCotiz As Global.System.Windows.Forms.Label
    Friend WithEvents txtCotizacion As Global.System.Windows.Forms.TextBox
    ''' <summary>
    ''' A ContextMenuStrip only appears once it is attached to a control or shown in code, and its
    ''' item raises its own Click event when chosen.
    ''' </summary>
    Friend WithEvents cmsMonedas As Global.System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CargarLasMonedasToolStripMenuItem As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlMoneda As Global.System.Windows.Forms.Panel
    Friend WithEvents btnMoneda As Global.System.Windows.Forms.Button
    Friend WithEvents lblTitMoneda As Global.System.Windows.Forms.Label
    ''' <summary>
    ''' Each grid column is a field of its own, so code can refer to a column through its field as
    ''' well as by name.
    ''' </summary>
    Friend WithEvents nro_remito As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cod_bar As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cantidad As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents descripcion As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CostoSIVA As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents vSubtotal As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents periodo As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBonifPosta As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBonificacion As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBonifPorc As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents vMontoIvaPeso As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUtilidad As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents vPrecioVtaProdStock As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSubtotal As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSubtotalConIva As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStrip1 As Global.System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' A ToolStripSplitButton raises ButtonClick for its main part and opens a drop-down for the
    ''' rest, so pressing the button and choosing btnGuardarParcial from its list run as separate
    ''' events.
    ''' </summary>
    Friend WithEvents btnAceptar As Global.System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnGuardarParcial As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCancelar As Global.System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' This menu and ImportarFacturaToolStripMenuItem follow the same rule as cmsMonedas: nothing
    ''' shows until the strip is attached or opened.
    ''' </summary>
    Friend WithEvents cmsAccionesFactura As Global.System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImportarFacturaToolStripMenuItem As Global.System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Radio buttons that share a container are mutually exclusive, so checking one of these two
    ''' unchecks the other.
    ''' </summary>
    Friend WithEvents rbtnSubTotal As Global.System.Windows.Forms.RadioButton
    Friend WithEvents rbtnBonif As Global.System.Windows.Forms.RadioButton
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents gbxFacturaExtra As Global.System.Windows.Forms.GroupBox
    Friend WithEvents btnFacturaImpuesto As Global.System.Windows.Forms.Button
    Friend WithEvents Label45 As Global.System.Windows.Forms.Label
    Friend WithEvents dgvFacturaImpuesto As Global.System.Windows.Forms.DataGridView
    Friend WithEvents colImpuestoImporte As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridFinder1 As modFunciones.GridFinder
    Friend WithEvents btnImportarFacturaIA As ToolStripMenuItem

    ''' <summary>
    ''' A class-level Dim is Private, so only this class reads this field, and it stays 0 until code
    ''' assigns it.
    ''' </summary>
    Dim listaPrecioDefId As Integer
    ''' <summary>
    ''' Also Private; it reads False until set, so any branch on it takes the False path before
    ''' then.
    ''' </summary>
    Dim Agrupa As Boolean
    ''' <summary>
    ''' _MonedaCarga starts as Nothing until a value is assigned.
    ''' </summary>
    Dim _MonedaCarga As modEntities.moneda

End Class
