' Declares grid columns with events for a designer-generated partial Windows Forms form, plus the
' fields that hold its state: binding sources, helper objects, Boolean flags, color pairs, a list
' of tab pages and two integer bounds.
Imports System.Data.Common
Imports Newtonsoft.Json.Linq
Imports Spire.Pdf
Imports System.Threading
Imports System.Collections.Generic
Imports modFunciones
Imports modEntities
Imports modComunicacion
Imports modWebServices
Imports modServicios
Imports modEstilos
Imports modReportes
Imports Telerik.ReportViewer.WinForms
Imports Telerik.Reporting
Imports modVentas
Imports Telerik.WinControls.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmRegistracionProv
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These nine grid columns are declared WithEvents, so handlers can bind to them through
    ''' Handles clauses; colSuntuario is the only checkbox column and the other eight are text
    ''' columns.
    ''' </summary>
    Friend WithEvents colEntidad As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVencimiento As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSucursal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ivaDataGridView As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSuntuarioPorcentaje As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSuntuario As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colIMMoneda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIMImporte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIMPesos As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "Atributos"
    ''' <summary>
    ''' Cls, the three BindingSource fields and azul are Protected, so derived forms can reach them;
    ''' every other field here is Private to this class.
    ''' </summary>
    Protected Cls As ClsFacturas
    Protected bgsLineas As System.Windows.Forms.BindingSource
    Protected bgsFacturaExtra As System.Windows.Forms.BindingSource
    Protected bgsFacturaImpueso As System.Windows.Forms.BindingSource
    Private ClsCom As modComunicacion.ClsComunicacion
    Private ClsServ As modServicios.ClsServicios
    ''' <summary>
    ''' Each Boolean flag in this block starts as False until code assigns it.
    ''' </summary>
    Private guardar As Boolean
    Private modificar As Boolean
    Private BloquearFacturaModificar As Boolean
    Private composturas As Boolean
    Private bkpTabs As List(Of System.Windows.Forms.TabPage)
    Private permitirColores As Boolean
    Protected azul As Boolean
    Private nombreForm As String
    Private duplicarFact As Boolean
    ''' <summary>
    ''' Color is a structure, so each color field holds Color.Empty until assigned.
    ''' </summary>
    Private colFore, colBack As System.Drawing.Color
    Private colSelFore, colSelBack As System.Drawing.Color
    Private perteneceGasto As String
    Private Agrupa As Boolean
    Private strPestanias As String
    Private sinPintarColor As Boolean
    Private _CuentaProveedor As modEntities.cuenta
    Private colorFactura, colorSelFactura As System.Drawing.Color
    Private ClsV As ClsVarios
    ''' <summary>
    ''' min and max share one declaration and both start at zero.
    ''' </summary>
    Private min, max As Integer
#End Region

End Class
