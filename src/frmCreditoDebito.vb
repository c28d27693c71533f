' frmCreditoDebito: credit and debit notes against a purchase invoice. The purchase invoices of
' all suppliers in a date range (or by number) are listed; the chosen one opens the register
' screen (FrmRegistracionProv_2015) as its credit or debit note, which saves it.
Imports modEntities

Public Class frmCreditoDebito

    Public Sub New(sesion As ClsVariablesSesion)
        InitializeComponent()
    End Sub

    Private Sub frmCreditoDebito_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dgvFacturas.AutoGenerateColumns = False
        Dim hoy = ClsMain.FechaHoy
        dtpDesde.Value = New Date(hoy.Year, hoy.Month, 1).AddMonths(-2)
        dtpHasta.Value = hoy
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        Dim sql = "SELECT * FROM factura WHERE tipo_factura = @tipo AND anulado = 0"
        If txtNumero.Text.Trim <> "" Then
            sql &= " AND nro_factura LIKE @nro ORDER BY fecha DESC, id DESC"
            dgvFacturas.DataSource = EntidadBase.Listar(Of factura)(sql, ClsVariablesSesion.Instancia.getConn, "@tipo", "COMPRA", "@nro", "%" & txtNumero.Text.Trim & "%")
        Else
            sql &= " AND fecha BETWEEN @desde AND @hasta ORDER BY fecha DESC, id DESC"
            dgvFacturas.DataSource = EntidadBase.Listar(Of factura)(sql, ClsVariablesSesion.Instancia.getConn, "@tipo", "COMPRA", "@desde", dtpDesde.Value.Date, "@hasta", dtpHasta.Value.Date)
        End If
        btnNotaCredito.Enabled = dgvFacturas.RowCount > 0
        btnNotaDebito.Enabled = dgvFacturas.RowCount > 0
    End Sub

    Private Sub btnNota_Click(sender As Object, e As EventArgs) Handles btnNotaCredito.Click, btnNotaDebito.Click
        If dgvFacturas.CurrentRow Is Nothing Then Return
        Dim fac = CopiaParaNota(CType(dgvFacturas.CurrentRow.DataBoundItem, factura))
        Using frm As New FrmRegistracionProv_2015(If(sender Is btnNotaDebito, "D", "C"), fac)
            If frm.ShowDialog(Me) = DialogResult.OK Then btnBuscar_Click(Nothing, Nothing)
        End Using
    End Sub

    ''' <summary>
    ''' The invoice read again with its lines, prices, taxes and extras as new rows (id 0), so that
    ''' the note made from it is saved as a voucher of its own and the invoice stays as it is.
    ''' </summary>
    Friend Shared Function CopiaParaNota(fac As factura) As factura
        Dim c As New factura
        c.FillByfactura(fac.id, ClsVariablesSesion.Instancia.getConn)
        For Each fl In c.lst_FacturaLinea
            For Each flp In fl.lst_Factura_Linea_Precio
                flp.id = 0
            Next
            fl.id = 0
        Next
        c.lst_FacturaImpuesto.ForEach(Sub(fi) fi.id = 0)
        c.lst_FacturaExtra.ForEach(Sub(fe) fe.id = 0)
        c.id = 0
        c.proceso_id = 0
        c.Proceso = Nothing
        Return c
    End Function

    ''' <summary>Form1 shows the screen modeless, where the button's DialogResult alone does not close it.</summary>
    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Close()
    End Sub

    Private Sub dgvFacturas_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFacturas.CellDoubleClick
        If e.RowIndex >= 0 Then btnNota_Click(btnNotaCredito, Nothing)
    End Sub

End Class
