Imports modEntities
Imports modEstilos

''' <summary>
''' The quantities received of each product line of a purchase order (vCantRecibida, which starts
''' at what is still to receive). FrmAutorizarOrdenesCompraNuevo saves them as the order's receipt.
''' </summary>
Public Class DlgRecibirOrdenCompra
    Private Ordencompra As ordencompra

    Public Sub New(ordencompra As ordencompra)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Me.Ordencompra = ordencompra
    End Sub

    Private Sub DlgRecibirOrdenCompra_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        lblOrden.Text = "Orden de Compra " & Ordencompra.vPrefNro & " - " & Ordencompra.Proveedor.razon_social
        dgvLineas.DataSource = Ordencompra.lst_OrdencompraLinea.FindAll(Function(l) l.producto_id <> 0)
    End Sub

    Private Sub dgvLineas_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvLineas.CellValidating
        If e.ColumnIndex <> colCantRecibida.Index Then Exit Sub
        Dim v As Decimal
        If Not Decimal.TryParse(CStr(e.FormattedValue), v) OrElse v < 0 Then
            dgvLineas.Rows(e.RowIndex).ErrorText = "Indique una cantidad válida."
            e.Cancel = True
        Else
            dgvLineas.Rows(e.RowIndex).ErrorText = ""
        End If
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        If Not dgvLineas.EndEdit() Then Exit Sub
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
