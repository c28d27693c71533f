Imports modEntities
Imports modEstilos

''' <summary>
''' The payments of one payment order of a supplier (ClsPagosProveedores.getPagosOrden). New
''' payments are specified with DlgPagoProveedor and saved with the order through
''' ClsLiquidacionProv when confirmed.
''' </summary>
Public Class FrmPagosProv
    Private Cls As New ClsPagosProveedores

    Public Sub New(ordenPago As orden_pago)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.OrdenPago = ordenPago
        Cls.Proveedor = ordenPago.Proveedor
    End Sub

    Private Sub FrmPagosProv_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        lblProveedor.Text = "Proveedor: " & Cls.Proveedor.razon_social & If(Cls.OrdenPago.id > 0, "  -  Orden de Pago Nro. " & Cls.OrdenPago.nro_orden, "")
        Cls.getPagosOrden()
        ' A saved order (opened from FrmOrdenesDePago) is only shown: its lines were already posted
        ' when it was confirmed, so no payments are added to it here.
        btnAgregar.Enabled = (Cls.OrdenPago.id = 0)
        MostrarPagos()
    End Sub

    Private Sub MostrarPagos()
        dgvPagos.DataSource = Nothing
        dgvPagos.DataSource = Cls.lst_PagoProv.ToList
        lblTotal.Text = Cls.lst_PagoProv.Sum(Function(p) p.importe).ToString("N2")
        btnConfirmar.Enabled = Cls.lst_PagoProv.Exists(Function(p) p.id = 0)
    End Sub

    Private Sub dgvPagos_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvPagos.CellFormatting
        If e.RowIndex < 0 OrElse e.ColumnIndex <> colFormaPago.Index Then Exit Sub
        e.Value = CType(dgvPagos.Rows(e.RowIndex).DataBoundItem, pago_prov).Forma_pago.nombre
    End Sub

    Private Sub btnAgregar_Click(sender As Object, e As EventArgs) Handles btnAgregar.Click
        Dim dlg As New DlgPagoProveedor(ClsVariablesSesion.Instancia, Cls.OrdenPago)
        If dlg.ShowDialog = DialogResult.OK AndAlso dlg.Tag IsNot Nothing Then
            ' The dialog hands back the payments it specified; only the unsaved ones are new.
            For Each pp As pago_prov In CType(dlg.Tag, List(Of pago_prov))
                If pp.id = 0 AndAlso Not Cls.lst_PagoProv.Contains(pp) Then Cls.lst_PagoProv.Add(pp)
            Next
            MostrarPagos()
        End If
    End Sub

    Private Sub btnQuitar_Click(sender As Object, e As EventArgs) Handles btnQuitar.Click
        If dgvPagos.CurrentRow Is Nothing Then Exit Sub
        Dim pp = CType(dgvPagos.CurrentRow.DataBoundItem, pago_prov)
        If pp.id > 0 Then
            MessageBox.Show("El pago ya está registrado en la orden; para quitarlo elimine o anule la orden.", "Atención")
            Exit Sub
        End If
        Cls.lst_PagoProv.Remove(pp)
        MostrarPagos()
    End Sub

    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        If MessageBox.Show("¿Confirma los pagos?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Dim Liq As New ClsLiquidacionProv
        Liq.Proveedor = Cls.Proveedor
        Liq.OrdenPago = Cls.OrdenPago
        If Cls.OrdenPago.id = 0 Then Cls.OrdenPago.EstadoFila = "N"
        If Cls.OrdenPago.nro_orden = 0 Then Cls.OrdenPago.nro_orden = orden_pago.ReturnLastNro(Cls.OrdenPago.pto_vta_id)
        Cls.OrdenPago.lst_PagoProv = Cls.lst_PagoProv.FindAll(Function(p) p.id = 0)
        If Cls.OrdenPago.id = 0 Then
            ' A new order cancels the supplier's pending debts, the oldest due first, for what its
            ' payments add up to; the payments are then linked to those debts.
            Liq.CargarComprobantesDisponibles(Date.MinValue, Date.MaxValue)
            Liq.SeleccionarComprobantes(Cls.OrdenPago.lst_PagoProv.Sum(Function(p) p.importe))
            ' The payments must not go beyond what is pending, so that the entry written balances.
            Dim aPagar = Liq.lstLibroDiarioSel.Sum(Function(l) l.vImporteModificado)
            Dim pagado = Cls.OrdenPago.lst_PagoProv.Sum(Function(p) p.importe)
            If pagado <> aPagar Then
                MessageBox.Show("Los pagos (" & pagado.ToString("N2") & ") superan lo pendiente del proveedor (" & aPagar.ToString("N2") & ").", "Atención")
                Cls.OrdenPago.lst_PagoProv = Nothing
                Exit Sub
            End If
            Liq.CrearOrdenPagoSeleccion()
            Liq.lstLibroDiario = Liq.lstLibroDiarioSel.Select(Function(l)
                                                                   Dim ld As libro_diario = l.Clone
                                                                   ld.debe = If(l.vImporteModificado < 0, -l.vImporteModificado, 0)
                                                                   ld.haber = If(l.vImporteModificado > 0, l.vImporteModificado, 0)
                                                                   Return ld
                                                               End Function).ToList
        End If
        Liq.IniciarTrn()
        Try
            For Each pp In Cls.OrdenPago.lst_PagoProv
                Liq.VincularPagoADedua(pp)
            Next
            ' The order is paid at once, without the movement account: its process holds the
            ' payments against the debts its lines cancel, so voiding or deleting it undoes them.
            Liq.PreservarOrdenPagoPendiente(False)
            Liq.ConfirmarLiquidacion(Nothing, Nothing, Nothing, False)
            Liq.getTrn.Commit()
        Catch ex As Exception
            Liq.getTrn.Rollback()
            MessageBox.Show("No se pudieron registrar los pagos: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Cls.OrdenPago.lst_PagoProv = Nothing
        Cls.getPagosOrden()
        MostrarPagos()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

End Class
