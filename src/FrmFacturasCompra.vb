' Designer-side half of a partial Windows Forms class that declares the form's controls and some
' of its private state. It releases its component container on disposal and exposes as WithEvents
' fields a group box, several toolbar menu items and many grid text columns, so that Handles
' clauses elsewhere in the class can bind to their events. It also holds two private dates, an
' account reference and a RefreshNeeded event for subscribers to hook.
Imports modFunciones.Funciones
Imports modEstilos.ClsEstilo
Imports modRecursos.Recursos
Imports modTesoreria.Tesoreria
Imports modPermisos.Permisos
Imports modServicios
Imports modReportes.Reportes
Imports modWebServices
Imports modEntidad
Imports modComunicacion.Comunicacion
Imports modStock.Stock
Imports System.ComponentModel
Imports modVentas.Ventas

Imports Telerik.WinControls.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base class dispose run even if disposing the component container
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone; components stays Nothing if the designer created no container-tracked
            ' components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form releases its window handle and child controls here, which is why this
            ' call must run last and unconditionally.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events; assigning a new object to
    ''' any of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents gbxImpuestos As System.Windows.Forms.GroupBox
    Friend WithEvents colImpuestoImporte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnEtiquetaCompra As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSeguirCargandoFactura As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFacturaAsociada As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnActCostosProd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSuperUsuario As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnReasiento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGenerarRemitoEgr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnExcluirControlRemitos As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These column fields give code typed access to grid columns; their order and names here do
    ''' not set their display order in the grid.
    ''' </summary>
    Friend WithEvents colFacAzul As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProveedor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFecha As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTotalFactura As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMonedaCarga As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCotizacion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRegistro As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMarcado As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colObs As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colExcluirControl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnGenerarRemitoVNL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModificarPeriodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnImprimirComprobante As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colCantidadLineas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescripcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrecio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrecioNeto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrecioCotiz As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPeriodo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBonif As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBonifPorc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIva As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSubtotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSubTotalNeto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNroRemito As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCantidadPendienteRL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNrosRemitos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProductoId As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Private Date fields start at Date.MinValue until assigned, so a range check against them
    ''' before assignment compares with that minimum.
    ''' </summary>
    Private desde As Date
    Private hasta As Date

    ''' <summary>
    ''' RaiseEvent on this event does nothing when no handler is attached, so raising it needs no
    ''' Nothing check.
    ''' </summary>
    Public Event RefreshNeeded As RefreshNeededEventHandler


    ''' <summary>
    ''' Reference-type field defaulting to Nothing; any code that filters by this account must
    ''' handle that case.
    ''' </summary>
    Private _CuentaAFiltrar As modEntities.cuenta

End Class
