Imports modEntities
Imports modEstilos

''' <summary>
''' A simple supplier payment through ClsLiquidacionProv: load the pending debt, pick how much to
''' pay (the oldest due dates first), specify the payments with DlgPagoProveedor and confirm the
''' payment order with its journal entries.
''' </summary>
Public Class FrmLiquidacionSimple
    Private Cls As New ClsLiquidacionProv

    Public Sub New(proveedor As proveedor)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.Proveedor = proveedor
    End Sub

    Private Sub FrmLiquidacionSimple_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        lblProveedor.Text = "Proveedor: " & Cls.Proveedor.razon_social
        Cls.OrdenPago.Proveedor = Cls.Proveedor
        Cls.OrdenPago.EstadoFila = "N"
        dtpDesde.Value = New Date(2000, 1, 1)
        dtpHasta.Value = ClsMain.FechaHoy
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    Private Sub Mostrar()
        dgvDisponibles.DataSource = Nothing
        dgvDisponibles.DataSource = Cls.lstLibroDiarioDisp.ToList
        dgvSeleccion.DataSource = Nothing
        dgvSeleccion.DataSource = Cls.lstLibroDiarioSel.ToList
        dgvPagos.DataSource = Nothing
        dgvPagos.DataSource = Cls.OrdenPago.lst_PagoProv.ToList
        Dim aPagar = Cls.lstLibroDiarioSel.Sum(Function(l) l.vImporteModificado)
        Dim pagado = Cls.OrdenPago.lst_PagoProv.Sum(Function(p) p.importe)
        lblSaldo.Text = "A pagar: " & aPagar.ToString("N2") & "   Pagos: " & pagado.ToString("N2")
        btnConfirmar.Enabled = Cls.lstLibroDiarioSel.Count > 0 AndAlso Cls.OrdenPago.lst_PagoProv.Count > 0
    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        Cls.lstLibroDiarioSel.Clear()
        Cls.CargarComprobantesDisponibles(dtpDesde.Value.Date, dtpHasta.Value.Date)
        txtMonto.Text = Cls.lstLibroDiarioDisp.Sum(Function(l) CDec(l.v_ImporteAcreedor)).ToString("N2")
        Mostrar()
    End Sub

    Private Sub btnSeleccionar_Click(sender As Object, e As EventArgs) Handles btnSeleccionar.Click
        Dim monto As Decimal
        If Not Decimal.TryParse(txtMonto.Text, monto) OrElse monto <= 0 Then
            MessageBox.Show("Ingrese un monto válido.", "Atención")
            Exit Sub
        End If
        Cls.SeleccionarComprobantes(monto)
        Mostrar()
    End Sub

    Private Sub dgvPagos_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvPagos.CellFormatting
        If e.RowIndex < 0 OrElse e.ColumnIndex <> colPFormaPago.Index Then Exit Sub
        e.Value = CType(dgvPagos.Rows(e.RowIndex).DataBoundItem, pago_prov).Forma_pago.nombre
    End Sub

    Private Sub btnAgregarPago_Click(sender As Object, e As EventArgs) Handles btnAgregarPago.Click
        Dim dlg As New DlgPagoProveedor(ClsVariablesSesion.Instancia, Cls.OrdenPago)
        If dlg.ShowDialog = DialogResult.OK AndAlso dlg.Tag IsNot Nothing Then
            ' With cheques the dialog hands back every payment of the order (copies of those already
            ' in it, through ClsPagosProveedores.getPagosOrden) and the new cheques: that list
            ' replaces the order's. Otherwise it hands back only the new payment.
            If CType(dlg.Tag, List(Of pago_prov)).Exists(Function(p) p.Forma_pago.tipo.Contains("CHEQUE")) Then Cls.OrdenPago.lst_PagoProv.Clear()
            For Each pp As pago_prov In CType(dlg.Tag, List(Of pago_prov))
                If Not Cls.OrdenPago.lst_PagoProv.Contains(pp) Then Cls.OrdenPago.lst_PagoProv.Add(pp)
            Next
            Mostrar()
        End If
    End Sub

    Private Sub btnQuitarPago_Click(sender As Object, e As EventArgs) Handles btnQuitarPago.Click
        If dgvPagos.CurrentRow Is Nothing Then Exit Sub
        Cls.OrdenPago.lst_PagoProv.Remove(CType(dgvPagos.CurrentRow.DataBoundItem, pago_prov))
        Mostrar()
    End Sub

    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        ' The payments must cover exactly what is selected, so that the entry written balances.
        Dim aPagar = Cls.lstLibroDiarioSel.Sum(Function(l) l.vImporteModificado)
        Dim pagado = Cls.OrdenPago.lst_PagoProv.Sum(Function(p) p.importe)
        If pagado <> aPagar Then
            MessageBox.Show("Los pagos (" & pagado.ToString("N2") & ") deben sumar el importe seleccionado (" & aPagar.ToString("N2") & ").", "Atención")
            Exit Sub
        End If
        If MessageBox.Show("¿Confirma el pago?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Cls.CrearOrdenPagoSeleccion()
        ' The payments are linked (VincularPagoADedua) to the selected debts, each for the amount
        ' chosen to pay; a credit note taken keeps its debit.
        Cls.lstLibroDiario = Cls.lstLibroDiarioSel.Select(Function(l) DeudaSeleccionada(l)).ToList
        If Cls.OrdenPago.nro_orden = 0 Then Cls.OrdenPago.nro_orden = orden_pago.ReturnLastNro(Cls.OrdenPago.pto_vta_id)
        Cls.IniciarTrn()
        Try
            For Each pp In Cls.OrdenPago.lst_PagoProv
                Cls.VincularPagoADedua(pp)
            Next
            ' The order is paid at once, without the movement account: its process holds the
            ' payments against the debts its lines cancel, so voiding or deleting it undoes them.
            Cls.PreservarOrdenPagoPendiente(False)
            Cls.ConfirmarLiquidacion(Nothing, Nothing, Nothing, False)
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("No se pudo registrar el pago: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        MessageBox.Show("Se registró la Orden de Pago Nro. " & Cls.OrdenPago.nro_orden & ".", "Pago a Proveedor")
        Me.Close()
    End Sub

    Private Function DeudaSeleccionada(l As libro_diario) As libro_diario
        Dim ld As libro_diario = l.Clone
        ld.debe = If(l.vImporteModificado < 0, -l.vImporteModificado, 0)
        ld.haber = If(l.vImporteModificado > 0, l.vImporteModificado, 0)
        Return ld
    End Function

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

End Class
