' Drives the right-click menu of the purchase-order grid and the actions behind its items:
' invoicing, receiving goods on a remito, cash expenses, authorization, editing, contract data,
' printing and re-enabling expired orders. The grid's selection handler copies the current row
' into Cls.Ordencompra, which the opening handler and most click handlers then read as shared
' state. The opening handler enables each item from that order's state, its invoice and expense
' ids, and the comprobante links on its lines. Saves run between Cls.IniciarTrn and a Commit or
' Rollback on Cls.gettrn. Most handlers reload the grid after a successful dialog or save, through
' btnBuscar_Click, FiltrarOrdenes or a direct re-run of the grid handlers.
Imports System.ComponentModel
Imports modEntities
Imports modPermisos

Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every item starts disabled, and the branches below only switch items back on. If there is
    ''' neither one valid selection nor more than one selected row, the whole menu stays disabled.
    ''' </summary>
    Private Sub cmsLineasAuth_Opening(sender As Object, e As CancelEventArgs) Handles cmsLineasAuth.Opening
        'Deshabilito todo el menu
        For Each item As ToolStripItem In cmsLineasAuth.Items
            item.Enabled = False
        Next
        Dim reemplazaGasto = cfg_Configuracion.Param_USA_ORDEN_COMPRA_GASTO

        ' Each rule in this block reads Cls.Ordencompra, the order that the selection handler set
        ' from the current row.
        If UnRegistroSeleccionadoCorrectamente() Then
            With Cls.Ordencompra
                ' An expired order disables every item again and shows only the re-enable item.
                ' The other branches hide that item, so it never stays visible after moving to an
                ' order that has not expired.
                If (.vVencida) Then
                    For Each item In cmsLineasAuth.Items
                        item.Enabled = False
                    Next
                    btnHabilitarVencida.Enabled = True
                    btnHabilitarVencida.Visible = True
                Else
                    btnHabilitarVencida.Visible = False
                    btnAutorizar.Enabled = (.estado = "INICIADO")
                    ' Invoicing needs an APROBADO or RECIBIDO order with no invoice linked and at
                    ' least one line still pending invoicing. For example, an APROBADO order with
                    ' factura_id 0 and lines pending 2 and 0 qualifies. The test variant also
                    ' needs that pending line to have impuesto_id 0.
                    btnCargarFactura.Enabled = (.estado = "APROBADO" OrElse .estado = "RECIBIDO") AndAlso
                                                   .factura_id = 0 AndAlso
                                                   .lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0)
                    btnCargarFacturaPrueba.Enabled = (.estado = "APROBADO" OrElse .estado = "RECIBIDO") AndAlso
                                                             .factura_id = 0 AndAlso
                                                             .lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0 AndAlso x.impuesto_id = 0)
                    ' Unlike invoicing, receiving does not check factura_id, so goods can still be
                    ' received on an order that is already invoiced.
                    btnCargarRemito.Enabled = (.estado = "APROBADO" OrElse .estado = "RECIBIDO") AndAlso
                                                    .lst_OrdencompraLinea.Exists(AddressOf PuedeRemitir)
                    ' The test cash expense needs an APROBADO order, no invoice, and no line with
                    ' any comprobante link. It also needs every line to have neither a tax nor a
                    ' product. The normal variant below drops the tax condition and still rejects
                    ' product lines.
                    btnCargarGastoCajaPru.Enabled = (.estado = "APROBADO") AndAlso
                                                             .factura_id = 0 AndAlso
                                                             .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any).Count = 0 AndAlso
                                                             (.lst_OrdencompraLinea.Exists(Function(x) x.impuesto_id > 0) = False AndAlso
                                                             .lst_OrdencompraLinea.Exists(Function(x) x.producto_id > 0) = False)
                    btnCargarGastoCaja.Enabled = (.estado = "APROBADO") AndAlso
                                                             .factura_id = 0 AndAlso
                                                             .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any).Count = 0 AndAlso
                                                             .lst_OrdencompraLinea.Exists(Function(x) x.producto_id > 0) = False
                    ' Deletion is blocked by an invoice, an expense, or any line link that points
                    ' to an invoice line or a remito line. Links that have both ids at zero do not
                    ' block it.
                    btnEliminarOrdenCompra.Enabled = .factura_id = 0 AndAlso
                                                     .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.FindAll(Function(oclcl) oclcl.factura_linea_id > 0 OrElse oclcl.remito_linea_id > 0).Any).Count = 0 AndAlso
                                                     .gasto_id = 0
                    ' Editing is stricter than deletion: the order must still be INICIADO, and any
                    ' link at all on any line blocks it.
                    btnModificarOC.Enabled = (.estado = "INICIADO") AndAlso
                                             .factura_id = 0 AndAlso
                                             .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any).Count = 0 AndAlso
                                             .gasto_id = 0
                    ' A buyer can be assigned only after authorization, and only once.
                    btnUsuarioCompra.Enabled = .usuario_auth_id > 0 AndAlso
                                               .usuario_compra_id = 0
                    ' After authorization, the receiver can be set when it is empty. It can also
                    ' be changed later, as long as no line has been linked to a comprobante yet.
                    btnUsuarioRecibe.Enabled = .usuario_auth_id > 0 AndAlso
                                               (.usuario_recibe_id = 0 OrElse
                                               Not .lst_OrdencompraLinea.Exists(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any))

                    btnModificarFechaRecepcion.Enabled = (.usuario_recibe_id > 0)
                End If
            End With
            btnImprimirOC.Enabled = True
            If Not btnDatosContratacion Is Nothing Then btnDatosContratacion.Enabled = True
        Else
            ' When several rows are selected, only invoice, test invoice and remito can be
            ' enabled, and Cls decides for the whole set. All other items keep the disabled state
            ' set at the start.
            If (dgvOrdenesCompra.SelectedRows.Count > 1) Then
                btnHabilitarVencida.Visible = False
                btnCargarFactura.Enabled = Cls.PodemosGenerarFacturaDeVariasOrdenesCompra(dgvOrdenesCompra.SelectedRows)
                btnCargarFacturaPrueba.Enabled = Cls.PodemosGenerarFacturaPruebaDeVariasOrdenesCompra(dgvOrdenesCompra.SelectedRows)
                btnCargarRemito.Enabled = Cls.PodemosGenerarRemitoDeVariasOrdenesCompra(dgvOrdenesCompra.SelectedRows)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both invoice items share this handler. The sender sets CompraTotal: True for
    ''' btnCargarFactura, False for the test item. The handler does nothing for an inherited form or
    ''' when ControlVencida returns False.
    ''' </summary>
    Private Sub CargarGastoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnCargarFactura.Click, btnCargarFacturaPrueba.Click
        If heredado Then Exit Sub
        If Not ControlVencida() Then Exit Sub
        Dim CompraTotal As Boolean = sender Is btnCargarFactura
        Dim osSeleccionadas = Cls.OrdenesCompraSeleccionadas(dgvOrdenesCompra.SelectedRows)
        ' With no supplier filter (id 0), the first selected order's supplier is used. It is kept
        ' in a local variable, so Cls.Proveedor stays unchanged.
        Dim prov = Cls.Proveedor
        If prov.id = 0 AndAlso osSeleccionadas.Any Then
            prov = osSeleccionadas.First.Proveedor
        End If
        ' Clearing MdiParent lets the form be shown as a modal dialog, which WinForms does not
        ' allow for an MDI child.
        Dim frm As Form = ClsPermisos.loadForm(New modCompras.FrmFacturaCompraCantidad(osSeleccionadas, CompraTotal, prov, ClsVariablesSesion.Instancia), False)
        frm.MdiParent = Nothing
        If (frm.ShowDialog() = DialogResult.OK) Then
            btnBuscar_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnCargarRemito_Click(sender As Object, e As EventArgs) Handles btnCargarRemito.Click
        ' An empty deposit id string for the session's branch means there is nowhere to receive
        ' stock. The handler stops here, before any form opens.
        If ClsVariablesSesion.Instancia.Sucursal.StringIdsDepositosSucursal = "" Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim RemitoExitoso As Boolean = False
        Dim osSeleccionadas = Cls.OrdenesCompraSeleccionadas(dgvOrdenesCompra.SelectedRows)
        Dim prov As New proveedor
        ' As in invoicing, this keeps the supplier in a local variable and leaves Cls.Proveedor
        ' unchanged.
        If Cls.Proveedor.id = 0 AndAlso osSeleccionadas.Any Then
            prov = osSeleccionadas.First.Proveedor
        Else
            prov = Cls.Proveedor
        End If

        ' The combined-stock setting wins when it is "1". Otherwise USA_PRODUCTO_CANTIDAD chooses
        ' between the stock form ("0") and the quantity form ("1"). Any other value opens no form,
        ' so RemitoExitoso stays False and the grid is not reloaded.
        If cfg_Configuracion.Param_COMBINA_PRODUCTO_STOCK_Y_CANTIDAD = "1" Then
            Dim frm As Form = ClsPermisos.loadForm(New modStock.FrmRemitoExistencia(True, prov, osSeleccionadas), True)
            RemitoExitoso = frm.ShowDialog() = DialogResult.OK
        ElseIf cfg_Configuracion.Param_USA_PRODUCTO_CANTIDAD = "0" Then
            Dim frm As New modStock.FrmRemitoIngresoProductoStk(prov, osSeleccionadas)
            RemitoExitoso = frm.ShowDialog() = DialogResult.OK
        ElseIf cfg_Configuracion.Param_USA_PRODUCTO_CANTIDAD = "1" Then
            Dim frm As New modStock.FrmRemitoIngresoCantidad(ClsVariablesSesion.Instancia, prov, osSeleccionadas)
            RemitoExitoso = frm.ShowDialog() = DialogResult.OK
        End If

        If RemitoExitoso Then btnBuscar_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Re-enabling asks for confirmation first. A user without the "HABILITAR ORDEN COMPRA VENCIDA"
    ''' permission must also pass the FrmAutorizar dialog. The order then gets the "rehabilitada"
    ''' flag set to "1" and is updated in its own transaction.
    ''' </summary>
    Private Sub btnHabilitarVencida_Click(sender As Object, e As EventArgs) Handles btnHabilitarVencida.Click
        With Cls.Ordencompra
            If .vVencida Then
                If MessageBox.Show("La orden de compra se encuentra vencida. ¿Desea volver a habilitarla para poder operar con la misma?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Dim frm As New FrmAutorizar(ClsVariablesSesion.Instancia, "HABILITAR ORDEN COMPRA VENCIDA", "")
                    If Not usuario_autorizado.EstaAutorizado("HABILITAR ORDEN COMPRA VENCIDA", 0) Then
                        If Not (frm.ShowDialog = DialogResult.OK) Then Exit Sub
                    End If
                    .setAdicional("rehabilitada", "1")
                    Dim grabado As Boolean = False
                    Cls.IniciarTrn()
                    Try
                        .Update(Cls.getConn, Cls.gettrn)
                        Cls.gettrn.Commit()
                        grabado = True
                    Catch ex As Exception
                        Cls.gettrn.Rollback()
                        MessageBox.Show(My.Resources.ERROR_GUARDAR & vbCrLf & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                    ' After a successful save, the order is re-read and the grid's
                    ' binding-complete and selection handlers are re-run directly. This refreshes
                    ' the grid display and the detail fields without a new search.
                    If grabado Then
                        MessageBox.Show(My.Resources.EXITO_GUARDAR, "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Cls.Ordencompra.Refresh()
                        dgvOrdenesCompra_DataBindingComplete(Nothing, Nothing)
                        dgvOrdenesCompra_SelectionChanged(Nothing, Nothing)
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub btnAutorizar_Click(sender As Object, e As EventArgs) Handles btnAutorizar.Click
        If ControlVencida() Then

            ' The threshold parameter is read with a default of 0. When it is 0, every
            ' authorization needs the permission. Otherwise only orders whose total reaches the
            ' threshold need it.
            Dim ImporteAutorizar = parametro.GetValor("IMPORTE AUTORIZAR ORDEN COMPRA",
                                0,
                                "Si el valor es cero: Pide autorizacion siempre. De lo contrario pide autorizacion solo cuando el importe sea igual o mayor que el valor establecido.")
            If CDec(ImporteAutorizar) = 0 Then
                If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "AUTORIZAR ORDEN COMPRA", True, "", "Autorizar la orden de compra.") Then
                    If MessageBox.Show("Esta seguro que desea autorizar la compra?", "Autorizar Compra", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        With Cls.Ordencompra
                            ' Approval records the authorizing user and time and moves the order
                            ' to APROBADO. It also turns "rehabilitada" back to "0", so a
                            ' re-enabled order no longer carries that flag once approved.
                            .fechahora_auth = ClsMain.FechaHora
                            .usuario_auth_id = ClsVariablesSesion.Instancia.Usuario.id
                            .estado = "APROBADO"
                            .lst_OrdencompraLinea = Nothing
                            If .hasAdicional("rehabilitada", "1") Then
                                .setAdicional("rehabilitada", "0")
                            End If
                            Cls.IniciarTrn()
                            Try
                                Cls.PersistirOrdenCompra(False)
                                Cls.gettrn.Commit()
                                MessageBox.Show("Compra Autorizada" & vbCrLf & "La orden de compra ha sido aprobada.", "¡Autorizacion Exitosa!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Catch ex As Exception
                                Cls.gettrn.Rollback()
                                MessageBox.Show(ex.Message)
                            End Try
                            ' The grid is re-filtered whether the commit succeeded or was rolled
                            ' back.
                            FiltrarOrdenes()
                        End With

                    End If
                End If
            Else
                ' OrElse short-circuits, so an order below the threshold skips the permission
                ' check entirely. With a threshold of 10000, a total of 9500 goes straight to the
                ' confirmation prompt, while 10000 needs the permission. The steps after that
                ' match the zero-threshold branch.
                If Cls.Ordencompra.v_total < CDec(ImporteAutorizar) OrElse
                    ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "AUTORIZAR ORDEN COMPRA", True, "", "Autorizar la orden de compra.") Then
                    If MessageBox.Show("Esta seguro que desea autorizar la compra?", "Autorizar Compra", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        With Cls.Ordencompra
                            .fechahora_auth = ClsMain.FechaHora
                            .usuario_auth_id = ClsVariablesSesion.Instancia.Usuario.id
                            .estado = "APROBADO"
                            .lst_OrdencompraLinea = Nothing
                            If .hasAdicional("rehabilitada", "1") Then
                                .setAdicional("rehabilitada", "0")
                            End If
                            Cls.IniciarTrn()
                            Try
                                Cls.PersistirOrdenCompra(False)
                                Cls.gettrn.Commit()
                                MessageBox.Show("Compra Autorizada" & vbCrLf & "La orden de compra ha sido aprobada.", "¡Autorizacion Exitosa!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Catch ex As Exception
                                Cls.gettrn.Rollback()
                                MessageBox.Show(ex.Message)
                            End Try
                            FiltrarOrdenes()
                        End With
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub dgvOrdenesCompra_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOrdenesCompra.SelectionChanged
        ' Position is -1 when the source is empty. Cls.Ordencompra then becomes Nothing, and
        ' handlers that use it depend on a row being selected. Mono raises this event while a new
        ' list replaces the old one, with Position still on the old list: past the end is skipped.
        If bgsOrdenesCompra.Position > -1 AndAlso bgsOrdenesCompra.Position < bgsOrdenesCompra.Count Then
            Cls.Ordencompra = bgsOrdenesCompra(bgsOrdenesCompra.Position)
            cargarCampos()
        Else
            Cls.Ordencompra = Nothing
            limpiarCampos()
        End If
    End Sub

    ''' <summary>
    ''' Opens the expense form without waiting for it and without reloading the grid afterwards.
    ''' </summary>
    Private Sub CargaGastoPRUEBAToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If heredado Then Exit Sub
        If Not ControlVencida() Then Exit Sub
        Dim pGasto As New modTesoreria.FrmGastos(Cls.Ordencompra, False)
        pGasto.Show()
    End Sub

    Private Sub btnCargarGastoCaja_Click(sender As Object, e As EventArgs) Handles btnCargarGastoCaja.Click, btnCargarGastoCajaPru.Click
        ' The same sender test is passed twice: both values are True for the normal item and False
        ' for the test item.
        Dim frm As Form = ClsPermisos.loadForm(New FrmRegistracionProv(Cls.Ordencompra, sender Is btnCargarGastoCaja, sender Is btnCargarGastoCaja, True), True)
        frm.MdiParent = Nothing
        If (frm.ShowDialog() = DialogResult.OK) Then
            btnBuscar_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub ImprimirToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnImprimirOC.Click
        ' Printing needs a saved order, with an id above 0. A configuration flag chooses the
        ' alternative report layout. The viewer opens without blocking this form.
        If Cls.Ordencompra.id > 0 Then
            Dim prptview As New modReportes.FrmConsultaReports
            If cfg_Configuracion.Param_USA_FORMATO_IMPRESION_OC_MINISTERIO Then
                Dim reporteador As New modReportes.rptOrdenCompraMinisterio
                reporteador.CargarDatos(Cls.Ordencompra)
                prptview.ReportViewer1.Report = reporteador
            Else
                Dim reporteador As New modReportes.rptOrdenCompra
                reporteador.CargarDatos(Cls.Ordencompra)
                prptview.ReportViewer1.Report = reporteador
            End If
            prptview.ReportViewer1.RefreshReport()
            prptview.Show()
        End If
    End Sub


    Private Sub btnDatosContratacion_Click(sender As Object, e As EventArgs) Handles btnDatosContratacion.Click
        ' Nothing happens when there is no current order or the order has not been saved yet.
        If Cls.Ordencompra Is Nothing OrElse Cls.Ordencompra.id = 0 Then Return
        ' The previous adicionales text is kept for two uses: the before/after log entry, and
        ' restoring the in-memory order if the save fails.
        Dim datosAnterior As String = Cls.Ordencompra.adicionales

        ' The dialog receives the order itself. The code after it treats the order's adicionales
        ' as the value the dialog changed.
        Using frm As New DlgDatosContratacionOC(Cls.Ordencompra, False)
            If DialogResult.OK <> frm.ShowDialog(Me) Then Exit Sub
        End Using

        Dim exito As Boolean = False
        Cls.IniciarTrn()
        Try
            ' The log entry and the order update share one transaction, so either both are
            ' committed or neither is.
            Dim logCambio As New modEntities.log("MODIFICAR DATOS CONTRATACION ORDEN COMPRA", "ordencompra", "Modificación Datos de la Contratación Orden de Compra: " & Cls.Ordencompra.Proveedor.razon_social & " - Nro. " & Cls.Ordencompra.vPrefNro & " - Antes: " & datosAnterior & " - Ahora: " & Cls.Ordencompra.adicionales)
            logCambio.setAdicional("id", CStr(Cls.Ordencompra.id))
            logCambio.Insert(Cls.getConn, Cls.gettrn)

            ' Marks the row for update before InsertUpdate writes the order.
            Cls.Ordencompra.EstadoFila = "U"c
            Cls.Ordencompra.InsertUpdate(Cls.getConn, Cls.gettrn)

            Cls.gettrn.Commit()
            exito = True
        Catch ex As Exception
            Cls.gettrn.Rollback()
            ' Restores the in-memory adicionales on failure, so the form does not show contract
            ' data that was rolled back.
            Cls.Ordencompra.adicionales = datosAnterior
            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
        End Try
        If exito Then
            MessageBox.Show("Los datos se han guardado correctamente.", "Éxito")
            btnBuscar_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnModificarOC_Click(sender As Object, e As EventArgs) Handles btnModificarOC.Click
        If ControlVencida() Then
            Dim frm As New FrmAutorizar(ClsVariablesSesion.Instancia, "MODIFICAR ORDEN DE COMPRA", "")
            ' OrElse skips the authorization dialog when the user already holds the permission.
            ' Otherwise FrmAutorizar must return OK.
            If usuario_autorizado.EstaAutorizado("MODIFICAR ORDEN DE COMPRA", "Permite modificar una Orden de Compra.", 0) OrElse frm.ShowDialog() = DialogResult.OK Then
                ' The order is marked for update before it is handed to the edit form. The grid
                ' reloads only when that form returns OK.
                Cls.Ordencompra.EstadoFila = "U"c
                Dim frmM As New FrmOrdenCompra(Cls.Ordencompra, ClsVariablesSesion.Instancia)
                If frmM.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    btnBuscar_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A line can still be received on a remito when it is a product with quantity pending.
    ''' </summary>
    Private Function PuedeRemitir(linea As ordencompra_linea) As Boolean
        ' Passed to Exists when enabling the remito item. Lines without a product never qualify,
        ' whatever their pending quantity.
        Return linea.producto_id > 0 AndAlso linea.v_CantidadPendienteRemitoLinea > 0
    End Function

End Class
