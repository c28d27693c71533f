Imports modEntities
Imports modEstilos

''' <summary>
''' Payment orders of a supplier between two dates, through ClsOrdenesDePago: search, see the
''' payments of an order, void it, delete it. FrmGestionBanco moves tbpPageOrdenesDePago into its
''' own tabs after calling Iniciar.
''' </summary>
Public Class FrmOrdenesDePago
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MOSTRAR leaves the payments panel open; OCULTAR makes Iniciar collapse it, and MostrarPagos
    ''' then never loads payments.
    ''' </summary>
    Public Enum mostrarFormasDePago
        MOSTRAR
        OCULTAR
    End Enum

    ''' <summary>
    ''' Holds the supplier given to the constructor; Iniciar reads its razon_social for the title,
    ''' and both actions on an order go through it.
    ''' </summary>
    Private Cls As New ClsOrdenesDePago
    Private _CuentaProveedor As cuenta
    Private iniciado As Boolean = False

    Public Property cfg_mostrarFormasDePago As mostrarFormasDePago = mostrarFormasDePago.MOSTRAR

    Public Property CuentaProveedor As cuenta
        Get
            ' Created on first read, so the search can always read CuentaProveedor.id; with no
            ' account assigned it searches with a new cuenta's id.
            If _CuentaProveedor Is Nothing Then _CuentaProveedor = New cuenta
            Return _CuentaProveedor
        End Get
        Set(value As cuenta)
            _CuentaProveedor = value
        End Set
    End Property

    Public Sub New(proveedor As proveedor, ClsVarSesion As ClsVariablesSesion)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Replaces the shared session instance, which Iniciar and the styling calls read
        ' afterwards.
        ClsVariablesSesion.Instancia = ClsVarSesion
        Cls.Proveedor = proveedor
    End Sub

    Private Sub FrmOrdenesDePago_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Iniciar()
        ' Load searches at once with the dates Iniciar has just set, so the grid opens filled.
        btnBuscarOrdenDePago_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Style, title, dates (the current month) and the payments grid as cfg_mostrarFormasDePago
    ''' says. Runs once.
    ''' </summary>
    Public Sub Iniciar()
        ' Iniciar may run twice, once from the host and again from Load; this flag makes the
        ' second call do nothing.
        If iniciado Then Exit Sub
        iniciado = True
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        Me.Text = "Órdenes de Pago - " & Cls.Proveedor.razon_social
        Dim hoy = ClsMain.FechaHoy
        ' The range opens on the first day of the current month and ends today.
        dtpDesde.Value = New Date(hoy.Year, hoy.Month, 1)
        dtpHasta.Value = hoy
        ' Set once here, so a change to cfg_mostrarFormasDePago after Iniciar has no effect.
        spcOrdenes.Panel2Collapsed = (cfg_mostrarFormasDePago = mostrarFormasDePago.OCULTAR)
    End Sub

    Public Sub btnBuscarOrdenDePago_Click(sender As Object, e As EventArgs) Handles btnBuscarOrdenDePago.Click
        ' .Date drops the time part, so whole days are compared; the payments grid is refreshed
        ' because the current row changes with the new data.
        dgvOrdenesDePago.DataSource = Cls.getOrdenesDePago(dtpDesde.Value.Date, dtpHasta.Value.Date, CuentaProveedor.id)
        MostrarPagos()
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row is current; every action below exits on that.
    ''' </summary>
    Private Function OrdenSeleccionada() As orden_pago
        If dgvOrdenesDePago.CurrentRow Is Nothing Then Return Nothing
        Return CType(dgvOrdenesDePago.CurrentRow.DataBoundItem, orden_pago)
    End Function

    Private Sub MostrarPagos()
        Dim op = OrdenSeleccionada()
        If op Is Nothing OrElse spcOrdenes.Panel2Collapsed Then
            ' Clearing rather than keeping the old list prevents payments of another order from
            ' staying visible.
            dgvFormasDePago.DataSource = Nothing
        Else
            dgvFormasDePago.DataSource = op.lst_PagoProv.ToList
        End If
    End Sub

    Private Sub dgvOrdenesDePago_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOrdenesDePago.SelectionChanged
        MostrarPagos()
    End Sub

    Private Sub dgvOrdenesDePago_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvOrdenesDePago.CellFormatting
        If e.RowIndex < 0 Then Exit Sub
        Dim op = CType(dgvOrdenesDePago.Rows(e.RowIndex).DataBoundItem, orden_pago)
        If e.ColumnIndex = colImporte.Index Then
            ' The amount is not a stored column: an order with lines of 100 and 50.50 shows
            ' 150.50.
            e.Value = op.lst_OrdenPagoLinea.Sum(Function(l) l.importe)
        ElseIf e.ColumnIndex = colEstado.Index Then
            ' Voided takes precedence, so a confirmed order that was later voided shows ANULADA;
            ' confirmed means a date later than the sentinel literal.
            If op.anulado > 0 Then
                e.Value = "ANULADA"
            ElseIf op.confirmado > #1/1/1900# Then
                e.Value = "CONFIRMADA"
            Else
                e.Value = "PENDIENTE"
            End If
        End If
    End Sub

    Private Sub dgvFormasDePago_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvFormasDePago.CellFormatting
        If e.RowIndex < 0 OrElse e.ColumnIndex <> colFormaPago.Index Then Exit Sub
        e.Value = CType(dgvFormasDePago.Rows(e.RowIndex).DataBoundItem, pago_prov).Forma_pago.nombre
    End Sub

    Private Sub cmsOrdenDePago_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsOrdenDePago.Opening
        Dim op = OrdenSeleccionada()
        ' No selected order means no menu at all.
        e.Cancel = (op Is Nothing)
        If op Is Nothing Then Exit Sub
        btnAnularOrden.Enabled = Not (op.anulado > 0)
    End Sub

    Private Sub btnVerPagos_Click(sender As Object, e As EventArgs) Handles btnVerPagos.Click
        Dim op = OrdenSeleccionada()
        If op Is Nothing Then Exit Sub
        Dim frm As New FrmPagosProv(op)
        frm.ShowDialog()
        ' Searches again after the dialog, since payments may have been confirmed there.
        btnBuscarOrdenDePago_Click(Nothing, Nothing)
    End Sub

    Private Sub btnAnularOrden_Click(sender As Object, e As EventArgs) Handles btnAnularOrden.Click
        Dim op = OrdenSeleccionada()
        If op Is Nothing Then Exit Sub
        If MessageBox.Show("¿Anular la Orden de Pago Nro. " & op.nro_orden & "?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        ' ClsLiquidacionProv voids it through ClsOrdenesDePago and reverses its journal entries.
        Dim Liq As New ClsLiquidacionProv With {.OrdenPago = op, .Proveedor = Cls.Proveedor}
        ' The transaction is opened before the Try, so both Commit and Rollback act on the same
        ' one; the grid is reloaded whether voiding worked or not.
        Liq.IniciarTrn()
        Try
            Liq.AnularOrdenPago()
            Liq.getTrn.Commit()
        Catch ex As Exception
            Liq.getTrn.Rollback()
            MessageBox.Show("No se pudo anular la orden: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        btnBuscarOrdenDePago_Click(Nothing, Nothing)
    End Sub

    Private Sub btnEliminarOrden_Click(sender As Object, e As EventArgs) Handles btnEliminarOrden.Click
        Dim op = OrdenSeleccionada()
        If op Is Nothing Then Exit Sub
        If MessageBox.Show("¿Eliminar la Orden de Pago Nro. " & op.nro_orden & "?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        ' The order is set before the transaction starts, since EliminarOrdenDePago works on
        ' Cls.OrdenPago.
        Cls.OrdenPago = op
        Cls.IniciarTrn()
        Try
            ' EliminarOrdenDePago refuses (and returns False) when its payments were used elsewhere;
            ' then nothing is kept.
            If Cls.EliminarOrdenDePago() Then
                Cls.getTrn.Commit()
            Else
                Cls.getTrn.Rollback()
            End If
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("No se pudo eliminar la orden: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        btnBuscarOrdenDePago_Click(Nothing, Nothing)
    End Sub

End Class
