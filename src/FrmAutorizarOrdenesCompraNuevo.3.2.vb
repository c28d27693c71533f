' Event handlers for the purchase-order authorization screen, acting on the order selected in the
' grid and held in Cls.Ordencompra, or on the set of selected rows. Selecting a row stores the
' order in Cls and fills the detail fields. Most actions first pass ControlVencida and a
' permission or FrmAutorizar check. They then either open a modal child form or change the order
' and save it inside a transaction started by Cls.IniciarTrn and ended by commit or rollback.
' After a successful save or dialog OK they re-run btnBuscar_Click or FiltrarOrdenes to reload the
' grid.
Imports modEntities
Imports modPermisos
Imports modTesoreria
Imports modFunciones
Imports Telerik.WinControls.UI
Imports modEstilos
Imports modReportes

Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    Private Sub CargarGastoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnCargarFactura.Click,
                                                                                             btnCargarFacturaPrueba.Click
        ' Invoice loading stops here when heredado is set, before the expiry check.
        If heredado Then Exit Sub

        If Not ControlVencida() Then
            Exit Sub
        End If

        '----------------------------------------------------------------------------
        Dim frm As Form
        ' The same handler serves both buttons; the real invoice button passes True to
        ' FrmFacturaCompraCantidad and the test button passes False.
        Dim menuFacturar = (sender Is btnCargarFactura)
        Dim lstOrdenesCompra As List(Of ordencompra) = Cls.OrdenesCompraSeleccionadas(dgvOrdenesCompra.SelectedRows)

        'SI NO HAY PROVEEDOR CARGADO VALIDO ES PORQUE LA ORDEN DE COMPRA NO ES A PROVEEDOR POR LO TANTO CARGO EL PROVEEDOR DE LA O/C SELECCIONADA
        Dim miProveedor = Cls.Proveedor
        ' A provider id of 0 means Cls has no valid provider, so the first selected order's
        ' provider is used. Cls.Proveedor itself is left untouched. With no rows selected the
        ' zero-id provider is passed on.
        If miProveedor.id = 0 AndAlso lstOrdenesCompra.Any Then miProveedor = lstOrdenesCompra.First.Proveedor

        frm = New FrmFacturaCompraCantidad(lstOrdenesCompra, menuFacturar, miProveedor, ClsVariablesSesion.Instancia)
        frm = ClsPermisos.loadForm(frm, False)
        ' loadForm may return the form as an MDI child, and WinForms refuses ShowDialog on an MDI
        ' child, so the parent is cleared before showing it modally.
        frm.MdiParent = Nothing
        If frm.ShowDialog() = DialogResult.OK Then
            btnBuscar_Click(Nothing, Nothing)
        End If

        '----------------------------------------------------------------------------
        frm = Nothing
    End Sub

    Private Sub btnCargarRemito_Click(sender As Object, e As EventArgs) Handles btnCargarRemito.Click
        ' An empty deposit list for the session branch blocks stock receipts entirely, because
        ' none of the receipt forms would have a deposit to post to.
        If ClsVariablesSesion.Instancia.Sucursal.StringIdsDepositosSucursal = "" Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        '----------------------------------------------------------------------------
        Dim resultado As DialogResult
        Dim frm As Form
        Dim es_ok As Boolean = False
        Dim lstOrdenesCompra As List(Of ordencompra) = Cls.OrdenesCompraSeleccionadas(dgvOrdenesCompra.SelectedRows)
        Dim miProveedor As New proveedor
        ' As in the invoice handler, this fallback goes into a local variable and leaves
        ' Cls.Proveedor unchanged.
        If Cls.Proveedor.id = 0 AndAlso lstOrdenesCompra.Any Then
            miProveedor = lstOrdenesCompra.First.Proveedor
        Else
            miProveedor = Cls.Proveedor
        End If

        '----------------------------------------------------------
        If cfg_Configuracion.Param_COMBINA_PRODUCTO_STOCK_Y_CANTIDAD = "1" Then
            frm = New modStock.FrmRemitoExistencia(True, miProveedor, lstOrdenesCompra)
            ' Only this branch passes its form through ClsPermisos.loadForm; the other two are
            ' shown directly.
            frm = ClsPermisos.loadForm(frm, True)
            resultado = frm.ShowDialog()
            es_ok = (resultado = Windows.Forms.DialogResult.OK)
        ElseIf cfg_Configuracion.Param_USA_PRODUCTO_CANTIDAD = "0" Then
            frm = New modStock.FrmRemitoIngresoProductoStk(miProveedor, lstOrdenesCompra)
            resultado = frm.ShowDialog()
            es_ok = (resultado = Windows.Forms.DialogResult.OK)
        ElseIf cfg_Configuracion.Param_USA_PRODUCTO_CANTIDAD = "1" Then
            frm = New modStock.FrmRemitoIngresoCantidad(ClsVariablesSesion.Instancia, miProveedor, lstOrdenesCompra)
            resultado = frm.ShowDialog()
            es_ok = (resultado = Windows.Forms.DialogResult.OK)
        End If

        If es_ok Then btnBuscar_Click(Nothing, Nothing)
        '----------------------------------------------------------------------------
    End Sub

    Private Sub btnHabilitarVencida_Click(sender As Object, e As EventArgs) Handles btnHabilitarVencida.Click
        Dim miOrdencompra As ordencompra = Cls.Ordencompra

        ' Only expired orders can be re-enabled. Marking the extra field "rehabilitada" as "1" is
        ' the only change saved here, and btnAutorizar later resets it to "0" on approval.
        If miOrdencompra.vVencida Then
            Dim dr As DialogResult = MessageBox.Show("La orden de compra se encuentra vencida. ¿Desea volver a habilitarla para poder operar con la misma?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If dr = Windows.Forms.DialogResult.Yes Then
                Dim f As New FrmAutorizar(ClsVariablesSesion.Instancia, "HABILITAR ORDEN COMPRA VENCIDA", "")
                ' OrElse short-circuits, so the FrmAutorizar supervisor dialog is shown only when
                ' the current user lacks the permission. The dialog object is still created either
                ' way.
                If usuario_autorizado.EstaAutorizado("HABILITAR ORDEN COMPRA VENCIDA", 0) OrElse f.ShowDialog() = DialogResult.OK Then
                    miOrdencompra.setAdicional("rehabilitada", "1")
                    Dim guardo_ok As Boolean = False
                    Cls.IniciarTrn()
                    Try
                        miOrdencompra.Update(Cls.getConn, Cls.gettrn)
                        Cls.gettrn.Commit()
                        guardo_ok = True
                    Catch ex As Exception
                        Cls.gettrn.Rollback()
                        MessageBox.Show(My.Resources.Resources.ERROR_GUARDAR & vbNewLine & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try

                    ' The success message and grid refresh are outside the Try. An exception
                    ' raised after Commit therefore cannot reach the Rollback call on a
                    ' transaction that is already committed.
                    If guardo_ok Then
                        MessageBox.Show(My.Resources.Resources.EXITO_GUARDAR, "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Cls.Ordencompra.Refresh()
                        ' Both grid handlers are called directly to re-evaluate row formatting and
                        ' reload the detail fields for the refreshed order.
                        dgvOrdenesCompra_DataBindingComplete(Nothing, Nothing)
                        dgvOrdenesCompra_SelectionChanged(Nothing, Nothing)
                    End If
                End If
            End If
        End If
        miOrdencompra = Nothing
    End Sub

    Private Sub btnAutorizar_Click(sender As Object, e As EventArgs) Handles btnAutorizar.Click
        If Not ControlVencida() Then
            Exit Sub
        End If
        ' The parameter is read, and created with its description if missing, with a default of 0.
        ' It is parsed with CDec, so a non-numeric stored value throws here.
        Dim importe_autorizO_como_param As String = parametro.GetValor("IMPORTE AUTORIZAR ORDEN COMPRA", 0, "Si el valor es cero: Pide autorizacion siempre. De lo contrario pide autorizacion solo cuando el importe sea igual o mayor que el valor establecido.")
        ' Zero means approval always requires the AUTORIZAR ORDEN COMPRA permission.
        If CDec(importe_autorizO_como_param) = 0 Then
            If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "AUTORIZAR ORDEN COMPRA", True, "", "Autorizar la orden de compra.") Then
                Dim Result As MsgBoxResult = MessageBox.Show("Esta seguro que desea autorizar la compra?", "Autorizar Compra", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Result = MsgBoxResult.Yes Then
                    With Cls.Ordencompra
                        .fechahora_auth = ClsMain.FechaHora
                        .usuario_auth_id = ClsVariablesSesion.Instancia.Usuario.id
                        .estado = "APROBADO" 'Indicamos que Esta autorizada

                        ' The loaded line list is dropped before persisting, so the save works
                        ' from the header fields just set: date, user and the APROBADO state.
                        .lst_OrdencompraLinea = Nothing
                        If .hasAdicional("rehabilitada", "1") Then .setAdicional("rehabilitada", "0")

                        Cls.IniciarTrn()

                        Try
                            Cls.PersistirOrdenCompra(False)
                            Cls.gettrn.Commit()
                            MessageBox.Show("Compra Autorizada" & vbNewLine & "La orden de compra ha sido aprobada.", "¡Autorizacion Exitosa!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Catch ex As Exception
                            Cls.gettrn.Rollback()
                            MessageBox.Show(ex.Message)
                        End Try
                        ' The grid is refiltered whether the save succeeded or was rolled back.
                        FiltrarOrdenes()
                    End With
                End If
            End If
        Else
            ' With a nonzero threshold, orders strictly below it skip the permission check. For
            ' example, with a threshold of 1000, a total of 800 goes straight to confirmation,
            ' while totals of 1000 or 1500 require EstaAutorizadoPara. From here on this branch
            ' repeats the zero-threshold approval steps.
            If Cls.Ordencompra.v_total < CDec(importe_autorizO_como_param) OrElse _
                    ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "AUTORIZAR ORDEN COMPRA", True, "", "Autorizar la orden de compra.") Then
                Dim Result As MsgBoxResult = MessageBox.Show("Esta seguro que desea autorizar la compra?", "Autorizar Compra", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Result = MsgBoxResult.Yes Then
                    With Cls.Ordencompra
                        .fechahora_auth = ClsMain.FechaHora
                        .usuario_auth_id = ClsVariablesSesion.Instancia.Usuario.id
                        .estado = "APROBADO" 'Indicamos que Esta autorizada

                        .lst_OrdencompraLinea = Nothing
                        If .hasAdicional("rehabilitada", "1") Then .setAdicional("rehabilitada", "0")

                        Cls.IniciarTrn()

                        Try
                            Cls.PersistirOrdenCompra(False)
                            Cls.gettrn.Commit()
                            MessageBox.Show("Compra Autorizada" & vbNewLine & "La orden de compra ha sido aprobada.", "¡Autorizacion Exitosa!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Catch ex As Exception
                            Cls.gettrn.Rollback()
                            MessageBox.Show(ex.Message)
                        End Try
                        FiltrarOrdenes()
                    End With
                End If
            End If
        End If
    End Sub

    Private Sub dgvOrdenesCompra_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOrdenesCompra.SelectionChanged
        ' Position is -1 when the binding source is empty. In that case the current order is
        ' cleared and the fields are blanked, so later handlers see Cls.Ordencompra as Nothing.
        If bgsOrdenesCompra.Position > -1 Then
            Cls.Ordencompra = bgsOrdenesCompra(bgsOrdenesCompra.Position)
            cargarCampos()
        Else
            Cls.Ordencompra = Nothing
            limpiarCampos()
        End If
    End Sub

    Private Sub CargaGastoPRUEBAToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If heredado Then Exit Sub

        If Not ControlVencida() Then
            Exit Sub
        End If

        ' This opens the expense form non-modally on the current order with False as its second
        ' argument, and nothing is refreshed when it closes.
        Dim frm As New FrmGastos(Cls.Ordencompra, False)
        frm.Show()
    End Sub

    Private Sub btnCargarGastoCaja_Click(sender As Object, e As EventArgs) Handles btnCargarGastoCaja.Click,
                                                                                       btnCargarGastoCajaPru.Click
        ' Both flags are True only when the sender is btnCargarGastoCaja, so the test button opens
        ' the registration form with both set to False.
        Dim _IniciarComoEntidad = (sender Is btnCargarGastoCaja)
        Dim _IniciarComoTarjetaCliente = (sender Is btnCargarGastoCaja)
        Dim f As New FrmRegistracionProv(Cls.Ordencompra, _IniciarComoEntidad, _IniciarComoTarjetaCliente, True)
        Dim frm As Form
        frm = ClsPermisos.loadForm(f, True)
        frm.MdiParent = Nothing
        Dim dr = frm.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            btnBuscar_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ImprimirToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnImprimirOC.Click
        ' Only orders already stored, with an id above 0, can be printed. The report viewer opens
        ' non-modally.
        If Cls.Ordencompra.id > 0 Then
            Dim frm As New FrmConsultaReports 'Instanciamos el Formulario 
            Dim rep As New rptOrdenCompra
            rep.CargarDatos(Cls.Ordencompra)
            frm.ReportViewer1.Report = rep
            frm.ReportViewer1.RefreshReport()
            frm.Show()
        End If
    End Sub

    Private Sub btnModificarOC_Click(sender As Object, e As EventArgs) Handles btnModificarOC.Click
        If Not ControlVencida() Then
            Exit Sub
        End If

        Dim f As New FrmAutorizar(ClsVariablesSesion.Instancia, "MODIFICAR ORDEN DE COMPRA", "")
        ' This is the same permission-or-supervisor pattern as in the other handlers. Marking the
        ' row "U" before opening FrmOrdenCompra tells the edit form and the later save that this
        ' is an update of an existing order.
        If usuario_autorizado.EstaAutorizado("MODIFICAR ORDEN DE COMPRA", "Permite modificar una Orden de Compra.", 0) OrElse f.ShowDialog() = DialogResult.OK Then
            Cls.Ordencompra.EstadoFila = "U"c
            Dim frm As New FrmOrdenCompra(Cls.Ordencompra, ClsVariablesSesion.Instancia)
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                btnBuscar_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub btnEliminarOrdenCompra_Click(sender As Object, e As EventArgs) Handles btnEliminarOrdenCompra.Click
        ' Deletion is allowed only for saved orders that have no linked invoice and no linked
        ' expense. The expiry check runs after these conditions.
        If Cls.Ordencompra.id > 0 And Cls.Ordencompra.factura_id = 0 And Cls.Ordencompra.gasto_id = 0 Then
            If Not ControlVencida() Then
                Exit Sub
            End If

            Dim f As New FrmAutorizar(ClsVariablesSesion.Instancia, "ELIMINAR ORDEN COMPRA", "")
            If usuario_autorizado.EstaAutorizado("ELIMINAR ORDEN COMPRA", 0) OrElse f.ShowDialog() = DialogResult.OK Then
                ' The default button is No (Button2), so pressing Enter cancels the deletion.
                If MessageBox.Show("¿Está seguro de que desea eliminar la orden de compra?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' The "D" row state makes PersistirOrdenCompra perform a delete instead of an
                    ' update.
                    Cls.Ordencompra.EstadoFila = "D"c
                    Dim EliminO_ok As Boolean = False
                    Cls.IniciarTrn()
                    Try
                        Cls.PersistirOrdenCompra(False)
                        Cls.gettrn.Commit()
                        EliminO_ok = True
                    Catch ex As Exception
                        Cls.gettrn.Rollback()
                        MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
                    End Try

                    If EliminO_ok Then
                        MessageBox.Show("Se ha eliminado correctamente la orden de compra.", "Éxito")
                        btnBuscar_Click(Nothing, Nothing)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub lklVerComprobante_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklVerComprobante.LinkClicked
        ' The detail panel and the link caption toggle together; the caption is chosen by whether
        ' the current text contains "Ver".
        spcDerecha.Panel2Collapsed = Not spcDerecha.Panel2Collapsed
        If lklVerComprobante.Text.Contains("Ver") Then
            lklVerComprobante.Text = "Ocultar Comprobante"
        Else
            lklVerComprobante.Text = "Ver Comprobante"
        End If
    End Sub

    Private Sub btnUsuarioCompra_Click(sender As Object, e As EventArgs) Handles btnUsuarioCompra.Click
        If Not ControlVencida() Then
            Exit Sub
        End If

        'Perimito ingresar un usuario por cada compra 
        Dim FrmUsuario As Form = ClsPermisos.loadForm(New FrmIngresar("Indique el usuario que realiza la compra:", "Usuario", ClsEnumerados.Instancia.lst_UsuariosSucursalActivos.OrderBy(Function(x) x.AyN).ToList(), "id", "AyN", ""), True)
        If FrmUsuario.ShowDialog = DialogResult.OK Then
            ' Both the navigation property and the foreign-key id are set, so the saved row and
            ' the in-memory object agree.
            Cls.Ordencompra.UsuarioCompra = FrmUsuario.Tag
            Cls.Ordencompra.usuario_compra_id = Cls.Ordencompra.UsuarioCompra.id
            Cls.Ordencompra.EstadoFila = "U"c
            Dim guardo_ok As Boolean = False
            Cls.IniciarTrn()
            Try
                Cls.PersistirOrdenCompra(False)
                Cls.gettrn.Commit()
                guardo_ok = True
            Catch ex As Exception
                Cls.gettrn.Rollback()
                MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
            End Try

            If guardo_ok Then
                MessageBox.Show("Los datos se han guardado correctamente.", "Éxito")
                btnBuscar_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub btnUsuarioRecibe_Click(sender As Object, e As EventArgs) Handles btnUsuarioRecibe.Click
        If Not ControlVencida() Then
            Exit Sub
        End If

        'Genero el Recibido
        If Cls.Ordencompra.usuario_recibe_id = 0 Then
            'Perimito ingresar un usuario por cada compra 
            Dim FrmUsuario As Form = ClsPermisos.loadForm(New FrmIngresar("Indique el usuario que recibe la compra", "Usuario", ClsEnumerados.Instancia.lst_UsuariosSucursalActivos.OrderBy(Function(x) x.AyN).ToList(), "id", "AyN", ""), True)
            If FrmUsuario.ShowDialog = DialogResult.OK Then
                Cls.Ordencompra.UsuarioRecibe = FrmUsuario.Tag
                Cls.Ordencompra.usuario_recibe_id = Cls.Ordencompra.UsuarioRecibe.id
                Cls.Ordencompra.fechahora_recepcion = ClsMain.FechaHora
                Cls.Ordencompra.EstadoFila = "U"c
            Else
                Exit Sub
            End If
        End If
        '---------------------------------------------------------------------------------------------------
        Dim paso_por_recepcion_producto As Boolean = False
        ' The two Exists checks are independent. The offer appears when some line has no linked
        ' voucher lines and some line, not necessarily the same one, has a product.
        If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) Not x.lst_ordencompra_linea_comprobante_linea.Any) Then
            If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.producto_id <> 0) Then
                Dim dr As MsgBoxResult = MessageBox.Show("¿Desea indicar los Productos Recibidos?", "Recibir Compra", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If dr = MsgBoxResult.Yes Then
                    Dim frm As New DlgRecibirOrdenCompra(Cls.Ordencompra)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        paso_por_recepcion_producto = True
                    End If
                End If
            End If
        End If
        '---------------------------------------------------------------------------------------------------
        Dim guardo_ok As Boolean = False
        Cls.IniciarTrn()
        Try
            ' The flag tells PersistirOrdenCompra whether DlgRecibirOrdenCompra was accepted. The
            ' order is saved even when neither the receiver nor the products changed in this call.
            Cls.PersistirOrdenCompra(paso_por_recepcion_producto)
            Cls.gettrn.Commit()
            guardo_ok = True
        Catch ex As Exception
            Cls.gettrn.Rollback()
            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
        End Try

        If guardo_ok Then
            MessageBox.Show("Los datos se han guardado correctamente.", "Éxito")
            btnBuscar_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

    Private Sub dgvOrdenCompraLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvOrdenCompraLinea.DataBindingComplete
        ' Column visibility is recalculated after each binding from the current order's lines, so
        ' columns with no data for this order stay hidden.
        colEntidad.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.entidad_id > 0)

        If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) (x.gasto_tipo_id > 0)) Then
            colVencimiento.Visible = True
            colGasto.Visible = True
            colSucursal.Visible = True
        Else
            colVencimiento.Visible = False
            ' In this branch no line has gasto_tipo_id above 0, so the expense column shows only
            ' when some line has a service.
            colGasto.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) (x.gasto_tipo_id > 0 Or x.servicio_id > 0))
            colSucursal.Visible = False
        End If

        '--------------------------------------------------
        colCantPendienteFact.Visible = If(Cls.Ordencompra.factura_id = 0,
                                          Cls.Ordencompra.lst_OrdencompraLinea.Exists(
                                              Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(
                                                  Function(oclcl) (oclcl.remito_linea_id > 0 AndAlso
                                                                      Not oclcl.Remito_linea.Remito.anulado))) = False,
                                          False)

        ' The pending-receipt column shows only when the order has no invoice and no line is
        ' linked to an invoice line. Once any invoice line is linked, or factura_id is set, it is
        ' hidden.
        colCantPendienteRemito.Visible = If(Cls.Ordencompra.factura_id = 0,
                                            Cls.Ordencompra.lst_OrdencompraLinea.Exists(
                                                Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(
                                                    Function(oclcl) (oclcl.factura_linea_id > 0))) = False, False)

        ' The invoice and remito number columns appear only if at least one line has a non-blank
        ' number string.
        colNroFacturas.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) Not String.IsNullOrWhiteSpace(x.vNroFacturas))
        colNroRemitos.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) Not String.IsNullOrWhiteSpace(x.vNroRemitos))
    End Sub
End Class
