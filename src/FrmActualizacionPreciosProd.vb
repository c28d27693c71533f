' Holds the designer-managed half of a Windows Forms form, which is a partial class: the control
' fields, the component container and a few private state fields. Controls are declared Friend
' WithEvents, so code in the same assembly can reach them and Handles clauses can attach to their
' events. Dispose releases the container's components before handing off to the base Form. The
' private fields start at their type defaults until other code assigns them.
Imports System.Threading
Imports Telerik.WinControls
Imports modEntities
Imports System.ComponentModel

Imports Telerik.WinControls.UI


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmActualizacionPreciosProd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Form dispose run even if disposing the component container
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose; when called from a
            ' finalizer (disposing False) they are left alone. The Nothing check covers a form
            ' whose designer created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs last so the base Form disposes its child controls and window handle after the
            ' container's components are gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind through Handles; reassigning one of these fields moves the
    ''' handlers to the new control and detaches them from the old one.
    ''' </summary>
    Friend WithEvents spcTodo As System.Windows.Forms.SplitContainer
    Friend WithEvents ErrorProvider2 As System.Windows.Forms.ErrorProvider
    Friend WithEvents cmsProductos As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnBuscarDescripcion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgvProductos As System.Windows.Forms.DataGridView
    Friend WithEvents btnBuscar As System.Windows.Forms.Button
    Friend WithEvents cbxRubPadres As System.Windows.Forms.ComboBox
    Friend WithEvents txtBuscar As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnBuscarRubro As System.Windows.Forms.Button
    ''' <summary>
    ''' Its Tick event only fires while the timer is enabled; WithEvents lets a Handles clause
    ''' receive each tick.
    ''' </summary>
    Friend WithEvents tmrBuscar As System.Windows.Forms.Timer
    Friend WithEvents lblCantidadProdSeleccionados As System.Windows.Forms.Label
    Friend WithEvents tlpMostrar As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCantidadProductos As System.Windows.Forms.Label
    Friend WithEvents btnModificarProducto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCopiarCod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dtpFechaActualizacion As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbxFechaActualizacion As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnExportar As System.Windows.Forms.Button
    Friend WithEvents lblListaSeleccionada As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lklTodos As System.Windows.Forms.LinkLabel
    Friend WithEvents lklNinguno As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EtiquetasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GondolaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerduleriaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Oferta1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Oferta2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents splGrillaFiltros As System.Windows.Forms.SplitContainer
    Friend WithEvents cbxFiltros As System.Windows.Forms.ComboBox
    Friend WithEvents btnBuscarFiltro As System.Windows.Forms.Button
    Friend WithEvents chkTodos As System.Windows.Forms.CheckBox
    Friend WithEvents txtColor As System.Windows.Forms.TextBox
    Friend WithEvents lblProdPrecioVtaMenor As System.Windows.Forms.Label
    Friend WithEvents btnCopiarCodProv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnVerHistorialPrecios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents flpModificarPrecios As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblModificarPrecios As System.Windows.Forms.Label
    Friend WithEvents pnlOperacion As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cbxOperacion As System.Windows.Forms.ComboBox
    Friend WithEvents pnlCategoriaModificacion As System.Windows.Forms.Panel
    Friend WithEvents lblAlertaCostoBruto As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbxImporteTipo As System.Windows.Forms.ComboBox
    Friend WithEvents cbxTipoCalculo As System.Windows.Forms.ComboBox
    Friend WithEvents txtImporte As System.Windows.Forms.TextBox
    Friend WithEvents cbxTipoPromocion As System.Windows.Forms.ComboBox
    Friend WithEvents rbtnProducoCalculo As System.Windows.Forms.RadioButton
    Friend WithEvents cmsExportarCSV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnExportarFormatoCSV As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' An Integer field, so it reads 0 until assigned.
    ''' </summary>
    Private distancia As Integer


    ''' <summary>
    ''' Protected, so derived forms can read and set it; renaming or changing its type affects any
    ''' subclass, not only this form.
    ''' </summary>
    ''' <summary>
    ''' Starts False, so searching is enabled by default until this is set.
    ''' </summary>

    Friend WithEvents frmAdmActPrecioProg As FrmAdmActPreciosProgramados

    ''' <summary>
    ''' Date is a value type, so before assignment this holds Date.MinValue, not Nothing; code must
    ''' not treat it as unset by checking for Nothing.
    ''' </summary>
    Private FechaAActualizar As Date

    ''' <summary>
    ''' Declared without New, so it is Nothing until a list is created; calling Add or Count before
    ''' that throws NullReferenceException.
    ''' </summary>
    Private lstProdSinComponente As List(Of producto)

    ''' <summary>
    ''' A Const is fixed at compile time, so changing it needs a rebuild.
    ''' </summary>
    Const MAX_RENGLONES_LISTAS_PRECIO As Integer = 5

    ''' <summary>
    ''' Starts at 0, so any size math that reads it before it is assigned gets 0.
    ''' </summary>
    Private altoFlpTodoOriginal As Integer

End Class
