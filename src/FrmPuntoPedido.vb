' Extends the stock reorder-point form so its purchase-order button builds an order from the rows
' the user checked. If no supplier is set, a supplier dialog must supply one first. The order form
' is then shown modally. After a confirmed order the base search reruns to refresh the grid, and
' ResetProv decides whether the supplier is cleared.
Imports modPermisos
Imports modEntidad
Imports modEntities
Imports modStock
Imports modCuentas
Imports modVentas
Imports modServicios
Imports modFunciones
Public Class FrmPuntoPedido
    Inherits modStock.FrmPuntoPedido
    ''' <summary>
    ''' Filtra cuáles artículos pasará a proveedores seleccionados para generar una orden de compra
    ''' </summary>
    Public Sub New(Prov As proveedor)
        MyBase.New(Prov)
        InitializeComponent()
        esHeredado = True
    End Sub

    ''' <summary>
    ''' Genera ordenes de compra de los artículos filtrando por el proveedor
    ''' </summary>
    Protected Overrides Sub btnGenerarOC_Click(sender As Object, e As EventArgs)
        If dgvPuntoPedido.CurrentRow Is Nothing Then Exit Sub
        If MessageBox.Show("¿Está seguro que desea generar la Orden de Compra?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Dim tipoOpEntrada = "COMPRA"

        ' An id of 0 means no supplier is chosen yet; the dialog returns its pick through Tag.
        If Cls.Proveedor.id = 0 Then
            Dim dlgProveedor = ClsPermisos.loadMForm(New DlgProveedor)
            ' ShowDialog throws on an MDI child form, so the parent is detached first.
            dlgProveedor.MdiParent = Nothing
            If dlgProveedor.ShowDialog = DialogResult.OK Then
                If dlgProveedor.Tag IsNot Nothing Then
                    Cls.Proveedor = CType(dlgProveedor.Tag, proveedor)
                Else
                    MessageBox.Show("Debe elegir un proveedor para poder continuar.", "Atención")
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        ' Only rows flagged seleccionado go into the order.
        Dim frmOrdenCompra = ClsPermisos.loadForm(New FrmOrdenCompra(Cls.Proveedor, ClsVariablesSesion.Instancia, False, tipoOpEntrada, Cls.lstPuntoPedido.FindAll(Function(x) x.seleccionado).ToList()), False)
        frmOrdenCompra.MdiParent = Nothing
        If frmOrdenCompra.ShowDialog() = DialogResult.OK Then
            ' Clearing before the refresh makes the search run without the previous supplier.
            If ResetProv Then Cls.Proveedor = Nothing
            MyBase.btnBuscar_Click(Nothing, Nothing)
        End If
        ' Runs on cancel too, so the supplier is cleared whatever the dialog result.
        If ResetProv Then Cls.Proveedor = Nothing
    End Sub

End Class
