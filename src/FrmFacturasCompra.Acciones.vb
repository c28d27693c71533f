' FrmFacturasCompra: handlers of the management screen's events: new invoice / petty cash /
' credit and debit notes (real, test, blue), modify,
' cancel, delete, mark, reconcile a test invoice, re-post, remitos from an invoice, cost update,
' the line menu (expense type, cost centre, labels) and the grid and filter events.
Imports modEntities
Imports modPermisos

Partial Public Class FrmFacturasCompra

    ''' <summary>
    ''' Focus goes to the invoice grid so Enter and Delete reach dgvFacturas_KeyDown straight away.
    ''' </summary>
    Private Sub FrmFacturasCompra_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ColocarHotKeys(True)
        dgvFacturas.Select()
    End Sub

    ''' <summary>
    ''' True only when the current row is bound to a factura; every action on the selected voucher
    ''' checks this before using Cls.Factura.
    ''' </summary>
    Private Function HayFactura() As Boolean
        Return dgvFacturas.CurrentRow IsNot Nothing AndAlso TypeOf dgvFacturas.CurrentRow.DataBoundItem Is factura
    End Function

    ''' <summary>With the parameter on, registering needs the user's authorisation.</summary>
    Private Function PuedeRegistrar() As Boolean
        ' With pideAutorizacion off, no permission check is made.
        If Not pideAutorizacion Then Return True
        Return ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "REGISTRAR FACTURA COMPRA", True)
    End Function

    ''' <summary>
    ''' The list is reloaded only when the dialog returns OK. The form is disposed in every case,
    ''' because a form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub AbrirRegistracion(frm As Form)
        If frm.ShowDialog(Me) = DialogResult.OK Then
            btnBuscarFacturas_Click(Nothing, Nothing)
        End If
        frm.Dispose()
    End Sub

    ''' <summary>Runs a job of ClsFacturasCompra in one transaction and reloads the list.</summary>
    Private Sub EnTransaccion(trabajo As Action, mensajeError As String)
        ' Cls owns the transaction: the job commits as a whole, or any exception rolls all of it
        ' back and shows the message. The list is reloaded after success and after failure alike.
        Cls.IniciarTrn()
        Try
            trabajo()
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show(mensajeError & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        btnBuscarFacturas_Click(Nothing, Nothing)
    End Sub

#Region "Nuevos comprobantes"

    ''' <summary>
    ''' The three buttons share this handler and are told apart by reference: the test button passes
    ''' False as the fourth argument, the blue button passes False as the fifth, and the plain
    ''' button passes True for both.
    ''' </summary>
    Private Sub btnNuevaFactura_Click(sender As Object, e As EventArgs) Handles btnNuevaFactura.Click, btnNuevaFactuarPrueba.Click, btnFacturaAzul.Click
        If Not PuedeRegistrar() Then Return
        ' Real (green), test (red) or real without accounting of the other colour (blue).
        AbrirRegistracion(New FrmRegistracionProv_2015(Cls.Proveedor, "COMPRA", Nothing, sender IsNot btnNuevaFactuarPrueba, sender IsNot btnFacturaAzul))
    End Sub

    Private Sub btnCajaChica_Click(sender As Object, e As EventArgs) Handles btnCajaChica.Click, btnCajaChicaPrueba.Click
        If Not PuedeRegistrar() Then Return
        ' The typed Nothing picks the constructor overload that takes a comunicacion. The real
        ' button passes True, the test button False.
        AbrirRegistracion(New FrmRegistracionProv_2015(Cls.Proveedor, CType(Nothing, comunicacion), sender Is btnCajaChica, True))
    End Sub

    Private Sub btnNuevaNotaCredito_Click(sender As Object, e As EventArgs) Handles btnNuevaNotaCredito.Click, btnNuevaNotaCreditoPrueba.Click
        ' The real-note button passes True; the test-note button passes False.
        AbrirRegistracion(New FrmRegistracionProv_2015(Cls.Proveedor, "NC COMPRA", Nothing, sender Is btnNuevaNotaCredito))
    End Sub

    Private Sub btnNuevaNotaDebito_Click(sender As Object, e As EventArgs) Handles btnNuevaNotaDebito.Click, btnNuevaNotaDebitoPrueba.Click
        AbrirRegistracion(New FrmRegistracionProv_2015(Cls.Proveedor, "ND COMPRA", Nothing, sender Is btnNuevaNotaDebito))
    End Sub

    ''' <summary>Rejected cheques given back to the supplier: each goes back on its invoice line's movement.</summary>
    Private Sub btnDevolverCheques_Click(sender As Object, e As EventArgs) Handles btnDevolverCheques.Click
        Using dlg As New modTesoreria.DlgCheque(Cls.Proveedor, Nothing, False, True, True, ClsVariablesSesion.Instancia, True)
            ' Nothing is done when the dialog is cancelled or returns no cheque.
            If dlg.ShowDialog(Me) <> DialogResult.OK OrElse dlg.Tag Is Nothing Then Return
            Dim lst As New List(Of cheque)
            ' Tag holds either a single cheque or a collection of them, so both cases are gathered
            ' into one list.
            If TypeOf dlg.Tag Is cheque Then lst.Add(dlg.Tag) Else lst.AddRange(dlg.Tag)
            ' All cheques are returned in one transaction, so a failure on any of them rolls back
            ' the whole batch.
            EnTransaccion(Sub()
                              For Each c In lst
                                  Cls.DevolverChequeRechazado(c)
                              Next
                          End Sub, "No se pudieron devolver los cheques.")
        End Using
    End Sub

#End Region

#Region "Comprobante seleccionado"

    ''' <summary>
    ''' The menu is not shown at all unless the current row is an invoice.
    ''' </summary>
    Private Sub cmsFactura_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsFactura.Opening
        If Not HayFactura() Then
            e.Cancel = True
            Return
        End If
        ' For a cancelled voucher, only delete, the associated-voucher jump and the entry remito
        ' (decided by Cls) can remain enabled.
        Dim f = Cls.Factura
        Dim activa = Not f.anulado
        btnAnularFactura.Enabled = activa
        btnEliminarFactura.Enabled = True
        btnModificarFactura.Enabled = activa
        btnConciliarFactura.Enabled = activa AndAlso Not f.conciliado
        btnNotaCreditoFcCompra.Enabled = activa AndAlso f.tipo_factura = "COMPRA"
        ' Continue-loading is enabled only when vFacturaParcialAdic equals 1.
        btnSeguirCargandoFactura.Enabled = activa AndAlso f.vFacturaParcialAdic = 1
        btnFacturaAsociada.Enabled = f.factura_id > 0
        btnActCostosProd.Enabled = activa AndAlso f.lst_FacturaLinea.Exists(Function(fl) fl.producto_id > 0)
        btnGenerarRemitoIngr.Enabled = Cls.PodemosGenerarRemitoDeVariasFacturas(dgvFacturas.SelectedRows)
        ' An exit remito is offered only for an active credit note that has at least one remito
        ' number from GenerarLstNrosRemitos.
        btnGenerarRemitoEgr.Enabled = activa AndAlso f.tipo_factura = "NC COMPRA" AndAlso Cls.GenerarLstNrosRemitos(New List(Of factura) From {f}).Any
        ' The same item toggles excluir_control_remito, so its caption shows the action opposite
        ' to the current value.
        btnExcluirControlRemitos.Text = If(f.excluir_control_remito, "Incluir en control de remitos pendientes", "Excluir del control de remitos pendientes")
    End Sub

    Private Sub btnModificarFactura_Click(sender As Object, e As EventArgs) Handles btnModificarFactura.Click
        If Not HayFactura() Then Return
        AbrirRegistracion(New FrmRegistracionProv_2015(Cls.Factura))
    End Sub

    Private Sub dgvFacturas_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFacturas.CellDoubleClick
        ' Double-clicks on the header row (RowIndex -1) are ignored.
        If e.RowIndex >= 0 Then btnModificarFactura_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Enter opens the voucher for modification, and Delete cancels it (it does not delete it).
    ''' Handled stops the grid's own handling of the key, such as Enter moving to the next row.
    ''' </summary>
    Private Sub dgvFacturas_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvFacturas.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            btnModificarFactura_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Delete Then
            e.Handled = True
            btnAnularFactura_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnAnularFactura_Click(sender As Object, e As EventArgs) Handles btnAnularFactura.Click
        ' A voucher that is already cancelled is left alone. In the confirmation, the default
        ' button is No, so pressing Enter does not confirm.
        If Not HayFactura() OrElse Cls.Factura.anulado Then Return
        If MessageBox.Show("¿Está seguro que desea anular el comprobante " & Cls.Factura.nro_factura & "?", "Anular", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
        ' AnularFactura takes no arguments and acts on the invoice Cls currently holds.
        EnTransaccion(AddressOf Cls.AnularFactura, "No se pudo anular el comprobante.")
    End Sub

    Private Sub btnEliminarFactura_Click(sender As Object, e As EventArgs) Handles btnEliminarFactura.Click
        If Not HayFactura() Then Return
        If MessageBox.Show("¿Está seguro que desea eliminar el comprobante " & Cls.Factura.nro_factura & "? Esta operación no se puede deshacer.", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
        EnTransaccion(AddressOf Cls.EliminarFactura, "No se pudo eliminar el comprobante.")
    End Sub

    Private Sub btnMarcar_Click(sender As Object, e As EventArgs) Handles btnMarcar.Click
        If dgvFacturas.SelectedRows.Count = 0 Then Return
        ' All selected rows are marked in one transaction.
        Dim filas = dgvFacturas.SelectedRows
        EnTransaccion(Sub() Cls.MarcarFactura(filas), "No se pudieron marcar los comprobantes.")
    End Sub

    ''' <summary>A test invoice becomes conciliated under the number of the supplier's real voucher.</summary>
    Private Sub btnConciliarFactura_Click(sender As Object, e As EventArgs) Handles btnConciliarFactura.Click
        If Not HayFactura() OrElse Cls.Factura.conciliado Then Return
        ' The old number is saved because nro_factura is overwritten before the transaction, and
        ' ConciliarPrueba receives the old one. If the dialog is cancelled, the number stays
        ' unchanged.
        Dim nroAnterior = Cls.Factura.nro_factura
        Using frm As New FrmIngresar("Indique el número del comprobante del proveedor (0000-00000000).", "Número", nroAnterior, "S"c, 13D, True, False)
            If frm.ShowDialog(Me) <> DialogResult.OK Then Return
            Cls.Factura.nro_factura = CStr(frm.Tag).Trim
        End Using
        EnTransaccion(Sub() Cls.ConciliarPrueba(nroAnterior), "No se pudo conciliar el comprobante.")
    End Sub

    Private Sub btnReasiento_Click(sender As Object, e As EventArgs) Handles btnReasiento.Click
        If Not HayFactura() Then Return
        If MessageBox.Show("¿Rehacer el asiento contable del comprobante " & Cls.Factura.nro_factura & "?", "Reasiento", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
        EnTransaccion(AddressOf Cls.ReAsiento, "No se pudo rehacer el asiento.")
    End Sub

    Private Sub btnNotaCreditoFcCompra_Click(sender As Object, e As EventArgs) Handles btnNotaCreditoFcCompra.Click
        If Not HayFactura() Then Return
        ' The credit note is registered from the copy that CopiaParaNota makes of the selected
        ' invoice.
        AbrirRegistracion(New FrmRegistracionProv_2015("C", frmCreditoDebito.CopiaParaNota(Cls.Factura)))
    End Sub

    ''' <summary>A partial invoice is taken up again where it was left.</summary>
    Private Sub btnSeguirCargandoFactura_Click(sender As Object, e As EventArgs) Handles btnSeguirCargandoFactura.Click
        If Not HayFactura() Then Return
        AbrirRegistracion(New FrmFacturaCompraCantidad(Cls.Factura, True))
    End Sub

    ''' <summary>The invoice this one was made from is found and selected in the list.</summary>
    Private Sub btnFacturaAsociada_Click(sender As Object, e As EventArgs) Handles btnFacturaAsociada.Click
        If Not HayFactura() OrElse Cls.Factura.factura_id = 0 Then Return
        Dim asociada As New factura
        ' The grid is repositioned only when FillByfactura reports that it found the invoice.
        If asociada.FillByfactura(Cls.Factura.factura_id, ClsVariablesSesion.Instancia.getConn) Then UbicarFactura(asociada)
    End Sub

    ''' <summary>The products of the invoice take its costs (net of VAT) as their new cost.</summary>
    Private Sub btnActCostosProd_Click(sender As Object, e As EventArgs) Handles btnActCostosProd.Click
        If Not HayFactura() Then Return
        If Not ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "ACTUALIZAR COSTOS DESDE FACTURA COMPRA", True) Then Return
        ClsFactCompraCantidad.Factura = Cls.Factura
        ' The load currency is used when vMonedaCargaIdAdic is positive; otherwise currency id 1
        ' is used.
        Dim monedaId = If(Cls.Factura.vMonedaCargaIdAdic > 0, Cls.Factura.vMonedaCargaIdAdic, 1)
        ' Only product lines without a cost yet get one: the price net of VAT. For example, a
        ' price of 121 with 21% VAT gives 121 / 1.21 = 100, rounded to CantDecimalesAMostrar.
        ' These values stay on the lines even if the dialog below is cancelled.
        For Each fl In Cls.Factura.lst_FacturaLinea.FindAll(Function(x) x.producto_id > 0 AndAlso x.vCostoBrutoAct = 0)
            fl.vCostoBrutoAct = Math.Round(fl.precio / (1 + fl.iva / 100), CantDecimalesAMostrar)
        Next
        ' The products to update, and what to update in them, are chosen in DlgProductosDetalle.
        Using dlg As New DlgProductosDetalle(ClsFactCompraCantidad, ClsEnumerados.Instancia.lst_Moneda.Find(Function(m) m.id = monedaId))
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
        End Using
        EnTransaccion(Sub()
                          ' Only the product lines left with vSeleccionadoAct set are updated, all
                          ' of them in one transaction.
                          For Each fl In Cls.Factura.lst_FacturaLinea.FindAll(Function(x) x.producto_id > 0 AndAlso x.vSeleccionadoAct)
                              ClsFactCompraCantidad.ActualizarComponentesCosto(fl, monedaId)
                          Next
                      End Sub, "No se pudieron actualizar los costos.")
    End Sub

    ''' <summary>
    ''' A remito (entry for the selected invoices, exit for a credit note) with the goods still
    ''' pending of the remito number chosen among the lines' numbers (all of them with TODOS).
    ''' </summary>
    Private Sub btnGenerarRemito_Click(sender As Object, e As EventArgs) Handles btnGenerarRemitoIngr.Click, btnGenerarRemitoEgr.Click
        If Not HayFactura() Then Return
        ' An entry remito takes every selected invoice; an exit remito takes only the current
        ' voucher.
        Dim ingreso = sender Is btnGenerarRemitoIngr
        Dim facturas = If(ingreso, Cls.FacturasSeleccionadas(dgvFacturas.SelectedRows), New List(Of factura) From {Cls.Factura})
        Dim nros = Cls.GenerarLstNrosRemitos(facturas)
        ' The first number is the default, and a choice is asked for only when there is more than
        ' one. With no numbers, nro is Nothing. VB compares Nothing as an empty string, so no line
        ' matches below and the "no products" message is shown.
        Dim nro = nros.FirstOrDefault
        If nros.Count > 1 Then
            Using frm As New FrmIngresar("Seleccione el remito a generar", "Remito", nros, "", "", nro)
                If frm.ShowDialog(Me) <> DialogResult.OK OrElse frm.Tag Is Nothing Then Return
                nro = CStr(frm.Tag)
            End Using
        End If
        Dim rem1 As New remito With {
            .tipo = If(ingreso, remito.EnumTipoRemito.INGRESO.ToString, remito.EnumTipoRemito.EGRESO.ToString),
            .pertenece = "PROVEEDOR", .fechahora = ClsMain.FechaHora, .num_remito = If(nro = "TODOS" OrElse nro = "SIN NRO.", Cls.Factura.nro_factura, nro),
            .sucursal_origen_id = ClsVariablesSesion.Instancia.Sucursal.id, .sucursal_destino_id = ClsVariablesSesion.Instancia.Sucursal.id,
            .entidad_origen_id = If(ingreso, Cls.Factura.entidad_id, 0), .entidad_destino_id = If(ingreso, 0, Cls.Factura.entidad_id),
            .usuario_id = ClsVariablesSesion.Instancia.Usuario.id, .observaciones = "Desde comprobante " & String.Join(", ", facturas.Select(Function(f) f.nro_factura))}
        ' Lines are taken from every chosen invoice when they have a product or stock product,
        ' still have a pending quantity, and match the number. A blank nro_remito counts as "SIN
        ' NRO.". Each remito line carries the pending quantity, and a cost net of VAT rounded to 2
        ' decimals.
        Dim lineas = facturas.SelectMany(Function(f) f.lst_FacturaLinea).
            Where(Function(fl) (fl.producto_id > 0 OrElse fl.producto_stk_id > 0) AndAlso fl.v_CantidadPendienteRemitoLinea > 0 AndAlso
                               (nro = "TODOS" OrElse If(String.IsNullOrWhiteSpace(fl.nro_remito), "SIN NRO.", fl.nro_remito) = nro)).
            Select(Function(fl) New remito_linea With {.producto_id = fl.producto_id, .producto_stk_id = fl.producto_stk_id, .factura_linea_id = fl.id,
                                                       .cod_bar = fl.cod_bar, .descripcion = fl.descripcion, .cantidad = fl.v_CantidadPendienteRemitoLinea,
                                                       .costo = Math.Round(fl.precio / (1 + fl.iva / 100), 2)}).ToList
        If lineas.Count = 0 Then
            MessageBox.Show("El comprobante no tiene productos.", "Remito", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        AbrirRegistracion(New modStock.FrmRemito(Cls.Proveedor, rem1, lineas))
    End Sub

#End Region

#Region "Líneas"

    ''' <summary>
    ''' Returns Nothing when there is no current line or the row is not bound to a factura_linea.
    ''' </summary>
    Private Function LineaActual() As factura_linea
        If dgvFacturaLinea.CurrentRow Is Nothing Then Return Nothing
        Return TryCast(dgvFacturaLinea.CurrentRow.DataBoundItem, factura_linea)
    End Function

    Private Sub cmsFacturaLinea_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsFacturaLinea.Opening
        Dim fl = LineaActual()
        If fl Is Nothing Then
            e.Cancel = True
            Return
        End If
        ' The expense actions need an expense line, and labels need a product line.
        btnModificarConcepto.Enabled = fl.gasto_tipo_id > 0
        btnModificarCentroCosto.Enabled = fl.gasto_tipo_id > 0
        ModificarPeriodoToolStripMenuItem.Enabled = fl.gasto_tipo_id > 0
        btnEtiquetaCompra.Enabled = fl.producto_id > 0
    End Sub

    Private Sub btnModificarConcepto_Click(sender As Object, e As EventArgs) Handles btnModificarConcepto.Click
        Dim fl = LineaActual()
        If fl Is Nothing Then Return
        Dim lst = ClsEnumerados.Instancia.lst_Gasto_tipo.OrderBy(Function(g) g.descripcion).ToList
        ' The line's current expense type id is passed as a string to preselect it.
        Using frm As New FrmIngresar("Seleccione el nuevo tipo de gasto", "Gasto", lst, "id", "descripcion", CStr(fl.gasto_tipo_id))
            If frm.ShowDialog(Me) <> DialogResult.OK OrElse frm.Tag Is Nothing Then Return
            Dim nuevo As gasto_tipo = frm.Tag
            ' The change runs in its own ClsFacturas transaction, apart from the one Cls holds.
            Dim clsAux As New ClsFacturas
            clsAux.IniciarTrn()
            Try
                clsAux.ActualizarGastoTipoFacLin(fl, nuevo)
                clsAux.getTrn.Commit()
            Catch ex As Exception
                clsAux.getTrn.Rollback()
                MessageBox.Show("No se pudo modificar el gasto: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
        ' Reached only after the dialog returns OK with a selection, whether the save succeeded or
        ' not. Re-running the selection handler reloads the detail.
        dgvFacturas_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub btnModificarCentroCosto_Click(sender As Object, e As EventArgs) Handles btnModificarCentroCosto.Click
        Dim fl = LineaActual()
        If fl Is Nothing Then Return
        Dim lst = ClsEnumerados.Instancia.lstCentroCostos.OrderBy(Function(c) c.nombre).ToList
        ' Centre choices are keyed by entidad_id and matched against the line's entidad_id.
        Using frm As New FrmIngresar("Seleccione el nuevo centro de costos", "Centro de Costos", lst, "entidad_id", "nombre", CStr(fl.entidad_id))
            If frm.ShowDialog(Me) <> DialogResult.OK OrElse frm.Tag Is Nothing Then Return
            Dim nuevo As centro_costo = frm.Tag
            Dim clsAux As New ClsFacturas
            clsAux.IniciarTrn()
            Try
                clsAux.ActualizarCentroCostoFacLin(fl, nuevo)
                clsAux.getTrn.Commit()
            Catch ex As Exception
                clsAux.getTrn.Rollback()
                MessageBox.Show("No se pudo modificar el centro de costos: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
        dgvFacturas_SelectionChanged(Nothing, Nothing)
    End Sub

    ''' <summary>Price labels of the line's product, as many as the quantity bought.</summary>
    Private Sub btnEtiquetaCompra_Click(sender As Object, e As EventArgs) Handles btnEtiquetaCompra.Click
        Dim fl = LineaActual()
        ' Lines without a product have no label to print.
        If fl Is Nothing OrElse fl.producto_id = 0 Then Return
        Dim etiqueta As New FrmEtiquetas.Etiqueta With {.codigo = fl.Producto.cod_bar, .descripcion = fl.Producto.DescMarc, .precio = fl.Producto.vPrecioVta}
        Using frmE As New FrmEtiquetas()
            ' The number of labels is the absolute quantity rounded up, with a minimum of 1. For
            ' example, 2.5 gives 3, -4 gives 4 and 0 gives 1. The same Etiqueta instance fills the
            ' list.
            frmE.CargarEtiquetas("Compra " & Cls.Factura.nro_factura, Enumerable.Repeat(etiqueta, CInt(Math.Max(1, Math.Ceiling(Math.Abs(fl.cantidad))))).ToList)
            frmE.ShowDialog(Me)
        End Using
    End Sub

    Private Sub dgvFacturaLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturaLinea.DataBindingComplete
        ' No detail line stays highlighted after the lines are rebound.
        dgvFacturaLinea.ClearSelection()
    End Sub

#End Region

#Region "Lista y filtros"

    ''' <summary>Cancelled vouchers grey, test ones red, blue ones (not real) blue.</summary>
    Private Sub dgvFacturas_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturas.DataBindingComplete
        ' Colours follow a precedence: cancelled beats test, and test beats non-real. Conciliated
        ' real rows keep the default colour.
        For Each row As DataGridViewRow In dgvFacturas.Rows
            Dim f = TryCast(row.DataBoundItem, factura)
            If f Is Nothing Then Continue For
            If f.anulado Then
                row.DefaultCellStyle.ForeColor = Color.Gray
            ElseIf Not f.conciliado Then
                row.DefaultCellStyle.ForeColor = Color.Red
            ElseIf Not f.EsReal Then
                row.DefaultCellStyle.ForeColor = Color.Blue
            End If
        Next
    End Sub

    Private Sub dtpDesde_ValueChanged(sender As Object, e As EventArgs) Handles dtpDesde.ValueChanged
        ' Each date handler moves the other picker to an equal value, so the other handler's
        ' condition is then false and the two do not loop.
        If dtpHasta.Value < dtpDesde.Value Then dtpHasta.Value = dtpDesde.Value
    End Sub

    Private Sub dtpHasta_ValueChanged(sender As Object, e As EventArgs) Handles dtpHasta.ValueChanged
        If dtpDesde.Value > dtpHasta.Value Then dtpDesde.Value = dtpHasta.Value
    End Sub

    ''' <summary>A search by number ignores the dates (CargarlstFacturasCompra), so they are disabled meanwhile.</summary>
    Private Sub txtNumero_TextChanged(sender As Object, e As EventArgs) Handles txtNumero.TextChanged
        ' Text that is only spaces counts as empty, so the dates stay enabled.
        dtpDesde.Enabled = txtNumero.Text.Trim = ""
        dtpHasta.Enabled = txtNumero.Text.Trim = ""
    End Sub

#End Region

End Class
