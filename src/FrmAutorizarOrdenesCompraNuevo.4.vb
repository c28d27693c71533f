' Lets the user authorise and follow up purchase orders for the selected order held in
' Cls.Ordencompra. The user can delete it, assign who bought or received it, change the reception
' date, show or hide the voucher panel, and start a new purchase. Every change follows the same
' sequence: set EstadoFila, open a transaction with Cls.IniciarTrn, call Cls.PersistirOrdenCompra,
' then Commit, or Rollback on any exception. A successful save reloads the data through
' btnBuscar_Click. FiltrarOrdenes and cargarCampos rebind the grids and call the
' DataBindingComplete handlers themselves, which keeps column visibility and row marks in step
' with the data.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Imports modEntidad
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modPermisos
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Localization

Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

#Region "Controles"

    Private Sub btnEliminarOrdenCompra_Click(sender As Object, e As EventArgs) Handles btnEliminarOrdenCompra.Click

        ' Deletion is offered only for a saved order (id above zero) that is not yet linked to an
        ' invoice or an expense; otherwise the click does nothing.
        If Cls.Ordencompra.id > 0 And Cls.Ordencompra.factura_id = 0 And Cls.Ordencompra.gasto_id = 0 Then
            ' ControlVencida must return True before any change is allowed; the same gate guards
            ' the other editing buttons.
            If ControlVencida() = True Then
                '' Valido Permiso Delete por pantalla
                Dim pantalla As String = "ELIMINAR ORDEN COMPRA"
                Dim FrmAut As New FrmAutorizar(ClsVariablesSesion.Instancia, pantalla, "")
                ' OrElse means the FrmAutorizar dialog is shown only when the session user lacks
                ' the "ELIMINAR ORDEN COMPRA" permission, so an authorised user skips the extra
                ' prompt.
                If usuario_autorizado.EstaAutorizado(pantalla, 0) OrElse FrmAut.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Button2 makes "No" the default answer, so pressing Enter does not delete.
                    If MessageBox.Show("¿Está seguro de que desea eliminar la orden de compra?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' The "D" row state makes PersistirOrdenCompra delete the order; False
                        ' means no product reception is recorded.
                        Cls.Ordencompra.EstadoFila = "D"c
                        ' exito is set only after Commit, so the success message and the reload
                        ' happen only when the whole transaction went through.
                        Dim exito As Boolean = False
                        Cls.IniciarTrn()
                        Try
                            Cls.PersistirOrdenCompra(False)
                            Cls.gettrn.Commit()
                            exito = True
                        Catch ex As Exception
                            Cls.gettrn.Rollback()
                            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
                        End Try
                        If exito Then
                            MessageBox.Show("Se ha eliminado correctamente la orden de compra.", "Éxito")
                            ' Reloads the list so the deleted order disappears and the detail
                            ' panels are refreshed.
                            btnBuscar_Click(Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub lklVerComprobante_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklVerComprobante.LinkClicked
        ' Each click flips the panel, and the link text is flipped to match by checking whether it
        ' currently contains "Ver".
        spcDerecha.Panel2Collapsed = Not spcDerecha.Panel2Collapsed
        If lklVerComprobante.Text.Contains("Ver") Then
            lklVerComprobante.Text = "Ocultar Comprobante"
        Else
            lklVerComprobante.Text = "Ver Comprobante"
        End If
    End Sub
    Private Sub btnUsuarioCompra_Click(sender As Object, e As EventArgs) Handles btnUsuarioCompra.Click

        If ControlVencida() = True Then

            ' Candidates are the active users of the branch, sorted by full name for the picker.
            Dim usSort As List(Of usuario) = ClsEnumerados.Instancia.lst_UsuariosSucursalActivos.OrderBy(Function(x) x.AyN).ToList

            ' FrmIngresar uses "id" as the value member and "AyN" as the display member; on OK the
            ' chosen usuario is returned in Tag.
            Dim FrmUsuario As Form = ClsPermisos.loadForm(New FrmIngresar("Indique el usuario que realiza la compra:", "Usuario", usSort, "id", "AyN", ""), True)
            If FrmUsuario.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Both the navigation object and its id are set, so the persisted row and the
                ' in-memory display agree.
                Cls.Ordencompra.UsuarioCompra = FrmUsuario.Tag
                Cls.Ordencompra.usuario_compra_id = Cls.Ordencompra.UsuarioCompra.id
                ' The "U" state makes PersistirOrdenCompra update the existing order.
                Cls.Ordencompra.EstadoFila = "U"c

                Dim exito As Boolean = False
                Cls.IniciarTrn()
                Try
                    Cls.PersistirOrdenCompra(False)
                    Cls.gettrn.Commit()
                    exito = True
                Catch ex As Exception
                    Cls.gettrn.Rollback()
                    MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
                End Try
                If exito Then
                    MessageBox.Show("Los datos se han guardado correctamente.", "Éxito")
                    btnBuscar_Click(Nothing, Nothing)
                End If
            End If
        End If

    End Sub
    Private Sub btnUsuarioRecibe_Click(sender As Object, e As EventArgs) Handles btnUsuarioRecibe.Click

        If ControlVencida() = True Then

            ' A receiver is asked for only once; when one is already set, this step is skipped and
            ' the flow goes straight to product reception.
            If Cls.Ordencompra.usuario_recibe_id = 0 Then
                Dim usSort As List(Of usuario) = ClsEnumerados.Instancia.lst_UsuariosSucursalActivos.OrderBy(Function(x) x.AyN).ToList

                Dim FrmUsuario As Form = ClsPermisos.loadForm(New FrmIngresar("Indique el usuario que recibe la compra", "Usuario", usSort, "id", "AyN", ""), True)
                If FrmUsuario.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Cls.Ordencompra.UsuarioRecibe = FrmUsuario.Tag
                    Cls.Ordencompra.usuario_recibe_id = Cls.Ordencompra.UsuarioRecibe.id
                    ' The reception timestamp is taken from FechaHora at the moment the receiver
                    ' is assigned; btnModificarFechaRecibido_Click can change it later.
                    Cls.Ordencompra.fechahora_recepcion = FechaHora
                    Cls.Ordencompra.EstadoFila = "U"c
                Else
                    ' Cancelling the picker aborts the whole action, so nothing is saved.
                    Return
                End If
            End If

            Dim recibir_productos As Boolean = False
            ' Product reception is offered only if at least one line is not yet linked to any
            ' voucher line.
            If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) Not x.lst_ordencompra_linea_comprobante_linea.Any) Then
                ' It also needs at least one line with a product; lines without a product_id
                ' (expenses or services) cannot be received as stock.
                If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.producto_id <> 0) Then
                    If MessageBox.Show("¿Desea indicar los Productos Recibidos?", "Recibir Compra", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' DlgRecibirOrdenCompra edits Cls.Ordencompra; only OK turns
                        ' recibir_productos on, and declining or cancelling still saves the
                        ' receiver.
                        If New DlgRecibirOrdenCompra(Cls.Ordencompra).ShowDialog = Windows.Forms.DialogResult.OK Then
                            recibir_productos = True
                        End If
                    End If
                End If
            End If

            Dim exito As Boolean = False
            Cls.IniciarTrn()
            Try
                ' recibir_productos tells PersistirOrdenCompra whether to also record the received
                ' products in the same transaction.
                Cls.PersistirOrdenCompra(recibir_productos)
                Cls.gettrn.Commit()
                exito = True
            Catch ex As Exception
                Cls.gettrn.Rollback()
                MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
            End Try
            If exito Then
                MessageBox.Show("Los datos se han guardado correctamente.", "Éxito")
                btnBuscar_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub btnModificarFechaRecibido_Click(sender As Object, e As EventArgs) Handles btnModificarFechaRecepcion.Click

        ' Permission check by name; the extra arguments are passed to
        ' ClsPermisos.EstaAutorizadoPara for the permission named here.
        If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "MODIFICAR FECHA RECEPCION ORDEN COMPRA", True, "", "Creado dinamicamente, agregar descripcion") Then
            ' The date can be changed only after a receiver has been recorded, because that is
            ' when fechahora_recepcion is first set.
            If ControlVencida() = True AndAlso Cls.Ordencompra.usuario_recibe_id <> 0 Then
                ' The dialog is seeded with the current reception date as text; "F" selects date
                ' input in FrmIngresar.
                Dim FrmFechaRecepcion As Form = New FrmIngresar("Indique la Fecha de Recepción:", "Fecha Recepción", CStr(Cls.Ordencompra.fechahora_recepcion), "F"c, 0D, True, True)
                ClsEstilo.AplicarEstilo(FrmFechaRecepcion, ClsVariablesSesion.Instancia)
                If FrmFechaRecepcion.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The old date is kept before it is overwritten so the log can show both
                    ' values.
                    Dim fecha_recep_ant As Date = Cls.Ordencompra.fechahora_recepcion
                    Cls.Ordencompra.fechahora_recepcion = FrmFechaRecepcion.Tag
                    Cls.Ordencompra.EstadoFila = "U"c

                    Dim exito As Boolean = False
                    Cls.IniciarTrn()
                    Try
                        ' The log text combines the supplier's business name, the order number,
                        ' and the previous and new dates.
                        Dim desc_log As String = "Modificación Fecha Recepción Orden de Compra: " & Cls.Ordencompra.Proveedor.razon_social & " - Nro. " & Cls.Ordencompra.vPrefNro & " - Fecha Recep. Ant.: " & fecha_recep_ant & " - Fecha Recep. Act.: " & Cls.Ordencompra.fechahora_recepcion
                        Dim objLog As New log("MODIFICAR FECHA RECEPCION ORDEN COMPRA", "ordencompra", desc_log)
                        objLog.setAdicional("id", Cls.Ordencompra.id)
                        ' The log row is inserted on the same connection and transaction as the
                        ' order update, so a rollback discards both together.
                        objLog.Insert(Cls.getConn, Cls.gettrn)

                        Cls.PersistirOrdenCompra(False)
                        Cls.gettrn.Commit()
                        exito = True
                    Catch ex As Exception
                        Cls.gettrn.Rollback()
                        MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
                    End Try
                    If exito Then
                        MessageBox.Show("Los datos se han guardado correctamente.", "Éxito")
                        btnBuscar_Click(Nothing, Nothing)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

    Private Sub dgvOrdenCompraLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvOrdenCompraLinea.DataBindingComplete

        ' Each optional column is shown only when some line actually uses it; for example, Entidad
        ' appears only if any line has entidad_id above zero.
        colEntidad.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.entidad_id > 0)

        ' Expense lines bring due date, expense and branch columns.
        If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.gasto_tipo_id > 0) Then
            colVencimiento.Visible = True
            colGasto.Visible = True
            colSucursal.Visible = True
        Else
            colVencimiento.Visible = False
            ' Here no line has an expense type, so the expense column ends up visible only when
            ' some line has a servicio_id.
            colGasto.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.gasto_tipo_id > 0 Or x.servicio_id > 0)

            colSucursal.Visible = False
        End If

        ' Pending-to-invoice quantity is shown only for an order with no invoice whose lines have
        ' no link to a delivery-note line on a non-cancelled note.
        colCantPendienteFact.Visible = (Cls.Ordencompra.factura_id = 0 AndAlso Not Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.remito_linea_id > 0 AndAlso Not oclcl.Remito_linea.Remito.anulado)))
        ' Pending-to-deliver quantity is shown only for an order with no invoice whose lines are
        ' not yet linked to any invoice line.
        colCantPendienteRemito.Visible = (Cls.Ordencompra.factura_id = 0 AndAlso Not Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id > 0)))

        ' The invoice and delivery-note number columns appear only when at least one line has such
        ' numbers.
        colNroFacturas.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) Not String.IsNullOrWhiteSpace(x.vNroFacturas))
        colNroRemitos.Visible = Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) Not String.IsNullOrWhiteSpace(x.vNroRemitos))

    End Sub

#End Region

#Region "Funciones"

    Private Sub FiltrarOrdenes()
        ' The detail panels are cleared and the grid is moved to the first row before the source
        ' is replaced.
        limpiarCampos()
        bgsOrdenesCompra.Position = 0

        ' Only orders from suppliers returned by proveedor.FillListConRestricciones are listed;
        ' their ids act as the filter.
        Dim list_proveedores_ids As IEnumerable(Of Integer) = proveedor.FillListConRestricciones(ClsVariablesSesion.Instancia.getConn, "", "", False, False, 0, Nothing).ToList.Select(Function(o) o.id)
        Dim lst_ordenes As List(Of ordencompra) = Cls.lst_ordenCompra.Where(Function(oc) list_proveedores_ids.Contains(oc.proveedor_id)).ToList

        Dim lst_ordenCompraFiltert As List(Of ordencompra) = lst_ordenes.OrderBy(Function(x) x.fecha).ToList

        ' Las subo al BindingSource
        bgsOrdenesCompra.DataSource = New SortList(Of ordencompra)(lst_ordenCompraFiltert)

        ' When a supplier is selected, the list is rebuilt from that supplier's orders alone.
        ' Unauthorised orders appear while the "Nuevas" link is visited and authorised ones while
        ' "Autorizadas" is visited; for example, with both links visited, every order of that
        ' supplier is listed.
        If Cls.Proveedor.id > 0 Then
            lst_ordenCompraFiltert = Cls.lst_ordenCompra.Where(Function(oc) oc.proveedor_id = Cls.Proveedor.id _
                                                               AndAlso ((oc.usuario_auth_id = 0 AndAlso lklNuevas.LinkVisited) OrElse (oc.usuario_auth_id > 0 AndAlso lklAutorizadas.LinkVisited))).ToList

            ' Both branches sort by order date before wrapping in SortList for the BindingSource.
            lst_ordenCompraFiltert = lst_ordenCompraFiltert.OrderBy(Function(x) x.fecha).ToList
            bgsOrdenesCompra.DataSource = New SortList(Of ordencompra)(lst_ordenCompraFiltert)
        End If

        bgsOrdenesCompra.ResetBindings(False)
        ' Mono raises no DataBindingComplete on a reset: the expired marks are set here.
        dgvOrdenesCompra_DataBindingComplete(dgvOrdenesCompra, Nothing)
    End Sub

    ''' <summary>
    ''' Restores every header label to its empty state and clears the lines grid and the expense or
    ''' invoice panel.
    ''' </summary>
    Public Sub limpiarCampos()
        lblOrdenCompra.Text = "Orden de Compra"
        lblProveedor.Text = ""
        lblEntregada.Text = ""
        lblSucursal.Text = ""
        lblFecha.Text = ""
        lblUsuSolicito.Text = ""
        lblUsuAuth.Text = ""
        lblUsuCompro.Text = ""
        lblUsuRecibio.Text = ""

        bgsOrdenesCompraLinea.DataSource = Nothing
        bgsOrdenesCompraLinea.ResetBindings(False)

        LimpiarCamposGasto()
    End Sub
    ''' <summary>
    ''' Clears the expense, tax and delivery-note grids and labels; cargarCampos also uses it when
    ''' the order has no linked voucher.
    ''' </summary>
    Private Sub LimpiarCamposGasto()
        bgsGastoLinea.DataSource = Nothing
        bgsGastoLinea.ResetBindings(False)

        bgsImpuestos.DataSource = Nothing
        bgsImpuestos.ResetBindings(False)

        dgvRemitoLinea.DataSource = Nothing
        ' The placeholder text marks the delivery-note tab as empty until a voucher is loaded.
        tabRemitoLinea.Text = "---------"

        lblGasto.Text = "Gasto"
        lblPagado.Visible = False
        lblGFecha.Text = ""
        lblGVencimiento.Text = ""
        lblGTotal.Text = ""
        lblGDiferencia.Text = "Diferencia:"
        lblGDescripcion.Text = ""
    End Sub
    Private Sub tbcPestanias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcPestanias.SelectedIndexChanged
        ' Orders are reloaded only when the purchase-management tab becomes the selected tab.
        If DirectCast(tbpGestionDeCompras.Parent, TabControl).SelectedTab Is tbpGestionDeCompras Then
            RefrescarOrdenesCompra()
        End If
    End Sub
    Private Sub btnNuevaFactura_Click(sender As Object, e As EventArgs) Handles btnNuevaFactura.Click

        Dim tipo As String = "COMPRA"

        ' Control de proveedor
        If Cls.Proveedor.id = 0 Then
            Dim frm_p As Form = ClsPermisos.loadMForm(New DlgProveedor)
            frm_p.MdiParent = Nothing
            If frm_p.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If frm_p.Tag IsNot Nothing Then
                    Cls.Proveedor = frm_p.Tag
                Else
                    MessageBox.Show("Debe elegir un proveedor para poder continuar.", "Atención")
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        ' FrmOrdenCompra opens in "COMPRA" mode for the chosen supplier as a modal dialog, so
        ' MdiParent is cleared.
        Dim f As Form = ClsPermisos.loadForm(New FrmOrdenCompra(Cls.Proveedor, ClsVariablesSesion.Instancia, False, tipo, Nothing), False)
        f.MdiParent = Nothing

        ' Si presiono Guardar
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' When ResetProv is False, a supplier chosen here is dropped before the reload, so the
            ' list is not narrowed to it.
            If ResetProv = False Then
                Cls.Proveedor = Nothing
            End If
            btnBuscar_Click(Nothing, Nothing)
        End If

        ' The same reset runs after a cancelled dialog, so a supplier picked only for this
        ' purchase does not stay selected.
        If ResetProv = False Then
            Cls.Proveedor = Nothing
        End If
    End Sub

    Public Sub cargarCampos()
        bgsOrdenesCompraLinea.DataSource = Cls.Ordencompra.lst_OrdencompraLinea
        bgsOrdenesCompraLinea.ResetBindings(False)
        ' Column visibility is recalculated straight after rebinding instead of waiting for the
        ' grid event.
        dgvOrdenCompraLinea_DataBindingComplete(dgvOrdenCompraLinea, Nothing)

        With Cls.Ordencompra
            lblOrdenCompra.Text = "Orden de Compra " & .vPrefNro
            lblProveedor.Text = .Proveedor.v_ProveedorAyN
            lblEntregada.Text = .fecha_entrega.ToShortDateString
            lblSucursal.Text = "Sucursal: " & .Sucursal.nombre
            lblFecha.Text = .fecha.ToString("g")
            lblUsuSolicito.Text = .vSolicitaAyN
            ' The authorisation label stays empty while usuario_auth_id is zero and otherwise
            ' shows the authorisation time and the authorising user.
            If .usuario_auth_id = 0 Then
                lblUsuAuth.Text = ""
            Else
                lblUsuAuth.Text = .fechahora_auth.ToString("g") & " " & .UsuarioAuth.AyN
            End If
            lblUsuCompro.Text = .vCompraAyN
            lblUsuRecibio.Text = .vRecibeFechaAyN

            ' Only one voucher panel is loaded, in order of priority: an expense first, then an
            ' invoice, then delivery notes. For example, an order with no expense whose lines link
            ' to both invoice and delivery-note lines shows the invoice.
            If .gasto_id > 0 Then
                CargarGasto()
            ' An invoice counts whether it is linked to the whole order (factura_id) or only
            ' through a line's voucher links.
            ElseIf .factura_id > 0 OrElse .lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id > 0)) Then
                CargarFactura()
            ElseIf .lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.remito_linea_id > 0)) Then
                CargarRemitos()
            Else
                LimpiarCamposGasto()
            End If
        End With
    End Sub

#End Region

End Class
