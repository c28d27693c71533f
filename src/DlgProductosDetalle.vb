Imports System.ComponentModel
Imports modEntities
Imports modFiscal.ClsComprobanteFiscal
Imports modFunciones
Imports modFunciones.FuncUtiles
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DlgProductosDetalle
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is always disposed, even if disposing the designer
        ' components throws.
        Try
            ' components stays Nothing when the designer added no container-held components. When
            ' disposing is False the call comes from the finalizer, and managed objects must not
            ' be touched then.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents colActualizarCheck As DataGridViewCheckBoxColumn
    Friend WithEvents colAplicarBonifCheck As DataGridViewCheckBoxColumn
    Friend WithEvents colSeleccFlete As DataGridViewCheckBoxColumn
    Friend WithEvents btnAsignarGrupo As ToolStripMenuItem
    Friend WithEvents btnQuitarDelGrupo As ToolStripMenuItem
    Friend WithEvents btnDefinirIVA As ToolStripMenuItem

    Dim Cls As ClsFacturaCompraCantidad 'Clase donde se guarda el detalle de factura de compra
    Dim ClsProd As ClsProducto 'Clase donde se guardan temporalmente los datos del componente que se está ingresando (dicha clase es temporaria dentrodel detalle de la factura, por lo tanto no debería tener las collection dentro)
    Dim lstPrecios As List(Of FuncUtiles.datoCadena) 'Lista con el tipo de precio calculado (utilidad o flete), y el porcentaje calculado
    Dim bgsProducto As BindingSource
    Dim moneda As modEntities.moneda
    ''' <summary>
    ''' These Telerik dropdowns are plain fields, not WithEvents, so Handles clauses cannot bind to
    ''' them. Any event handling has to be wired with AddHandler and removed with RemoveHandler.
    ''' </summary>
    Dim cbxRadComponentesAct As RadCheckedDropDownList
    Dim cbxRadListasDePrecio As RadCheckedDropDownList
    Dim inicializarComponentes As Boolean

    Private Const FORMA_CALCULO_IMPORTE As String = "Importe"
    Private Const FORMA_CALCULO_PORCENTAJE As String = "Porcentaje"
    Private Const FORMA_CALCULO_TEXTO As String = "Texto"
    ''' <summary>
    ''' All four fields are Color structures, not references. Until they are assigned they hold
    ''' Color.Empty, never Nothing, so a test for Nothing cannot detect an unset color.
    ''' </summary>
    Dim colBack, colSelBack As Color, colRojo, colVerde As Color
End Class
