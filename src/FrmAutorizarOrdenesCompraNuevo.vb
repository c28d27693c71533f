' Declares the designer-side half of a Windows Forms form: the grid columns, search helper,
' tooltip, export button and menu item it holds, plus a Dispose override that frees the designer's
' component container before the base form.
Imports System.ComponentModel
Imports modComunicacion
Imports modComunicacion.WebAfipServicio
Imports modEntidad.ClsEntidad
Imports modFunciones.ClsFunciones
Imports modTesoreria.ClsReciboOrden
Imports modVentas.ClsFacturas
Imports MySql.Data.MySqlClient
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, not during finalization, and the
            ' container may be Nothing if no designer component was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is still disposed even if releasing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents colCantPendienteRemito As DataGridViewTextBoxColumn
    Friend WithEvents colVencimiento As DataGridViewTextBoxColumn
    Friend WithEvents colSucursal As DataGridViewTextBoxColumn
    Friend WithEvents colPrecioUnitarioLinea As DataGridViewTextBoxColumn
    Friend WithEvents colNroRemitos As DataGridViewTextBoxColumn
    Friend WithEvents colNroFacturas As DataGridViewTextBoxColumn
    Friend WithEvents colTotalLinea As DataGridViewTextBoxColumn
    Friend WithEvents GridFinder1 As modFunciones.GridFinder
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents btnExportarExcel As Button
    Friend WithEvents btnModificarFechaRecepcion As ToolStripMenuItem

    ''' <summary>
    ''' Has no initializer, so it holds Nothing until something assigns it.
    ''' </summary>
    Private listaOcultarAcciones As List(Of String)
End Class
