<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmOrdenCompra
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws, so the
        ' form's handle is still released.
        Try
            ' Components are only disposed on an explicit Dispose call, not when disposing is
            ' False during finalization.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposes the designer's component container, which holds only non-visual
                ' components; child controls are not in it and are released by the base Form
                ' through its Controls collection.
                components.Dispose()
            End If
        Finally
            ' The same disposing flag is passed on, so Form runs its managed cleanup only on an
            ' explicit Dispose and not during finalization.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods in the other part of this partial class attach to these
    ''' controls with Handles clauses, and assigning a new instance to a field moves those handlers
    ''' to it.
    ''' </summary>
    Friend WithEvents btnAgregarProducto As Button
    Friend WithEvents txtCostoProducto As TextBox
    Friend WithEvents Label18 As Label
    ''' <summary>
    ''' NumericUpDown values are Decimal and are clamped to each control's Minimum and Maximum.
    ''' </summary>
    Friend WithEvents numCant As NumericUpDown
    Friend WithEvents Label21 As Label
    Friend WithEvents btnBuscarProducto As Button
    Friend WithEvents cbxIvaProducto As ComboBox
    Friend WithEvents btnCancelarProducto As Button
    ''' <summary>
    ''' Each TabPage field holds only a reference; the controls a page shows are set where they are
    ''' added to its Controls collection, not by the order of these declarations.
    ''' </summary>
    Friend WithEvents tbpGasto As TabPage
    Friend WithEvents pbxInfoGasto As PictureBox
    Friend WithEvents nudCantGasto As NumericUpDown
    Friend WithEvents lblSucGasto As Label
    Friend WithEvents lblCantidad As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents dtpVencimientoGastos As DateTimePicker
    Friend WithEvents txtDescripcionGasto As TextBox
    Friend WithEvents txtImporteGasto As TextBox
    Friend WithEvents cbxSucursalGasto As ComboBox
    Friend WithEvents lblLineaDesc As Label
    Friend WithEvents lblIva As Label
    Friend WithEvents btnCancelarGasto As Button
    Friend WithEvents btnAgregarGasto As Button
    Friend WithEvents cbxIvaGasto As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents tbpServicio As TabPage
    Friend WithEvents pbxInfoServ As PictureBox
    Friend WithEvents btnCancelarServ As Button
    Friend WithEvents btnAgregarServ As Button
    Friend WithEvents nudCantServ As NumericUpDown
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents cbxIvaServ As ComboBox
    Friend WithEvents txtImporteServ As TextBox
    Friend WithEvents txtDescripcionServ As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents cbxServicio As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents tbpImpuesto As TabPage
    ''' <summary>
    ''' A TextBox yields its content as a String, so any amount typed here has to be parsed before
    ''' it can be used in arithmetic.
    ''' </summary>
    Friend WithEvents txtImporteImp As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents btnCancelarImp As Button
    Friend WithEvents btnAgregarImp As Button
    Friend WithEvents cbxImpuesto As ComboBox
    Friend WithEvents Label17 As Label

#Region "Variables"

#End Region

End Class
