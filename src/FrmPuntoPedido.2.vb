' Extends the order-point form, which is built with a supplier and flagged as inherited, and
' replaces its generate-purchase-order handler. After confirmation, the handler makes sure a
' supplier is set, asking for one through a supplier dialog when the current id is zero. It then
' opens a modal purchase-order form with the selected rows, and on OK it reruns the base search.
Imports modEstilos
Imports modFunciones
Imports modEntities
Imports modStock.ClsPuntoPedido
Public Class FrmPuntoPedido
    Sub New(Prov As proveedor)
        MyBase.New(Prov)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.esHeredado = True
    End Sub
    Protected Overrides Sub btnGenerarOC_Click(sender As Object, e As EventArgs)
        ' Nothing happens unless the grid has a current row.
        If dgvPuntoPedido.CurrentRow IsNot Nothing Then
            Dim reiniciarProv As Boolean = False
            ' Button2 makes No the default, so pressing Enter does not generate the order.
            If MessageBox.Show("¿Está seguro que desea generar la Orden de Compra?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                Dim Permiso As String = "COMPRA"
                If Cls.Proveedor.id = 0 Then
                    Dim dlg = modPermisos.ClsPermisos.loadMForm(New modEntidad.DlgProveedor())
                    ' Clearing MdiParent is required because Windows Forms cannot show an MDI
                    ' child modally.
                    dlg.MdiParent = Nothing
                    If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If dlg.Tag IsNot Nothing Then
                            ' The dialog returns the chosen supplier through its Tag.
                            Cls.Proveedor = dlg.Tag
                        Else
                            MessageBox.Show("Debe elegir un proveedor para poder continuar.", "Atención")
                            Return
                        End If
                    Else
                        Return
                    End If
                End If
                ' Only the order-point entries flagged as seleccionado are passed, together with
                ' the "COMPRA" permission.
                Dim frm = modPermisos.ClsPermisos.loadForm(New FrmOrdenCompra(Cls.Proveedor,
                                                                              ClsVariablesSesion.Instancia,
                                                                              False,
                                                                              Permiso,
                                                                              Cls.lstPuntoPedido.FindAll(Function(x) x.seleccionado).ToList()), False)
                frm.MdiParent = Nothing
                If frm.ShowDialog() = DialogResult.OK Then
                    If ResetProv Then Cls.Proveedor = Nothing
                    MyBase.btnBuscar_Click(Nothing, Nothing)
                End If
                ' This runs whatever the dialog result, so the supplier is also cleared on cancel
                ' when ResetProv is set.
                If ResetProv Then Cls.Proveedor = Nothing
                frm = Nothing
            End If
        End If
    End Sub
End Class
