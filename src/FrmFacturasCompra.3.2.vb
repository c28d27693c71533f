' Handles actions on the purchase-invoice form: excluding an invoice from or restoring it to the
' pending delivery-note control, generating a VNL delivery note, changing an invoice line's
' period, printing, and reacting to tab changes. Most handlers act on the invoice held in
' Cls.Factura, and after a change they call btnBuscarFacturas_Click so the grid reloads. The
' period change runs on a new ClsFacturas inside a transaction that is committed on success or
' rolled back on error. Selecting the purchase tab logs the access, reloads the invoices and
' installs hotkeys, and leaving it removes them.
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modPermisos

Partial Public Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

    Public Delegate Sub RefreshNeededEventHandler(motivo As ClsEnumerados.MotivoRefresh)

    Private Sub btnExcluirControlRemitos_Click(sender As Object, e As EventArgs) Handles btnExcluirControlRemitos.Click

        ' Exits when the current invoice row has no bound item.
        If dgvFacturas.CurrentRow.DataBoundItem Is Nothing Then Exit Sub

        ' The toggle goes ahead only if the session user holds this named permission.
        If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario,
                                          "EXCLUIR CONTROL REMITO PENDIENTE", True,
                                          "", "Creado dinamicamente, agregar descripcion") Then

            Dim txt As String = ""
            Dim bool As Boolean = False

            ' The button caption decides the direction: a caption containing "EXCLUIR" in any case
            ' sets bool to True, meaning exclude, and any other caption sets it to False, meaning
            ' include.
            If btnExcluirControlRemitos.Text.ToUpper.Contains("EXCLUIR") Then
                txt = "¿Está seguro que desea excluir la Factura del control de Remitos Pendientes? La misma no va a aparecer en los reportes correspondientes."
                bool = True
            Else
                txt = "¿Está seguro que desea incluir la Factura en el control de Remitos Pendientes? La misma va a aparecer en los reportes correspondientes."
                bool = False
            End If

            ' Button2 (No) is the default button, so pressing Enter does not confirm the change.
            If MessageBox.Show(txt, "Atención", MessageBoxButtons.YesNo,
                                   MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                If Cls.ExcluirControlFactPendientes(Cls.Factura, bool) Then
                    MessageBox.Show("La operación se realizó con éxito.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Reloads the invoices so the grid shows the new control state.
                    Me.btnBuscarFacturas_Click(Nothing, Nothing)
                Else
                    MessageBox.Show("La operación no se pudo realizar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        End If

    End Sub


    Private Sub GenerarRemitoVNLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnGenerarRemitoVNL.Click
        If dgvFacturas.CurrentRow.DataBoundItem Is Nothing Then Exit Sub


        If MessageBox.Show(String.Format("¿Está seguro que desea generar el Remito VNL de la Factura Nro. {0}?",
                                         Cls.Factura.vNroComprobanteContable), "Atención", MessageBoxButtons.YesNo,
                                         MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then


            Dim clientesuc As New cliente_sucursal

            ' With no client branches the user sees an error and the handler stops. With exactly
            ' one, that branch is used directly. With several, FrmIngresar lists them by id and
            ' nombre and returns the choice in its Tag, and cancelling stops without generating
            ' anything.
            If Cls.Proveedor.lst_Cliente_Sucursal.Any Then
                If Cls.Proveedor.lst_Cliente_Sucursal.Count > 1 Then

                    Dim frm As New FrmIngresar("Seleccione un Cliente Sucursal", "Cliente Sucursal",
                                               Cls.Proveedor.lst_Cliente_Sucursal, "id", "nombre", "")
                    ClsEstilo.AplicarEstilo(frm, ClsVariablesSesion.Instancia)

                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        clientesuc = frm.Tag
                    Else
                        Exit Sub
                    End If

                Else
                    clientesuc = Cls.Proveedor.lst_Cliente_Sucursal.First
                End If
            Else
                MessageBox.Show(String.Format("El Proveedor {0} no tiene configurado un Cliente Sucursal. Para poder continuar debe configurar uno.",
                                              Cls.Factura.vEntidadApeYNom), "Atención", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If Cls.Factura IsNot Nothing Then
                If Cls.GenerarRemitoVNL(Cls.Factura, clientesuc) Then
                    MessageBox.Show("El Remito VNL se generó correctamente.", "Éxito", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                End If


                ' Runs whether generation returned True or False, so the grid is refreshed either
                ' way.
                btnBuscarFacturas_Click(Nothing, Nothing)
            End If

        End If

    End Sub


    Private Sub ModificarPeriodoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModificarPeriodoToolStripMenuItem.Click

        If dgvFacturaLinea.CurrentRow Is Nothing OrElse dgvFacturaLinea.CurrentRow.DataBoundItem Is Nothing Then Exit Sub

        Dim fac_lin As New factura_linea
        ' Replaces the freshly created instance with the line bound to the selected row.
        fac_lin = dgvFacturaLinea.CurrentRow.DataBoundItem.factura_linea

        ' The dialog starts at the line's current vencimiento, and the chosen date comes back
        ' through frm.Tag.
        Dim frm As New DlgSeleccionarFecha(fac_lin.vencimiento)

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim cls_f As New ClsFacturas

            ' The transaction must be open before ActualizarPeriodoFacLin runs, because the Commit
            ' and Rollback below go through the same gettrn.
            cls_f.IniciarTrn()

            Try
                cls_f.ActualizarPeriodoFacLin(fac_lin, frm.Tag)
                cls_f.gettrn.Commit()
                ' Re-runs the invoice selection handler so the line grid shows the new period.
                dgvFacturas_SelectionChanged(sender, e)

            Catch ex As Exception
                ' An exception rolls the update back and shows its message, so the line keeps its
                ' old period.
                cls_f.gettrn.Rollback()
                MessageBox.Show(ex.Message)
            End Try


        End If
    End Sub


    Private Sub btnImprimirComprobante_Click(sender As Object, e As EventArgs) Handles btnImprimirComprobante.Click
        ' The invoice has to be assigned before printing, because ImprimirFacturaCompra takes no
        ' argument and reads ClsFactCompraCantidad.Factura.
        ClsFactCompraCantidad.Factura = Cls.Factura
        ClsFactCompraCantidad.ImprimirFacturaCompra()
    End Sub

    Public Sub tbcPestanias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcFacturas.SelectedIndexChanged


        ' Only the purchase-invoice tab triggers logging, reload and hotkeys, and every other tab
        ' only removes the hotkeys.
        If CType(tbpFacturasCompra.Parent, TabControl).SelectedTab Is tbpFacturasCompra Then
            Dim cls_l As New log_acceso
            cls_l.LoguearFormularioAutorizacionParametro("FORMULARIO", Me, "")
            btnBuscarFacturas_Click(Nothing, Nothing)
            ColocarHotKeys(True)
        Else
            QuitarHotKeys()
        End If
    End Sub

End Class
