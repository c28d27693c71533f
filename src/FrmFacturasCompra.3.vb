' Handles actions on the purchase invoice currently selected in the form's grids: excluding it
' from or including it in pending delivery-note control, generating a VNL delivery note for one of
' the provider's client branches, changing an invoice line's period, printing, and reacting to tab
' changes. Most handlers check only that the grid's current row has a bound item, then act on the
' invoice and provider held in Cls. After a change they reload the list through
' btnBuscarFacturas_Click or dgvFacturas_SelectionChanged. The period change runs inside an
' explicit transaction on its own ClsFacturas instance.
Imports modEntities
Imports modWebServices
Imports modFunciones
Imports modComunicacion
Imports modEstilos
Imports modPermisos
Imports modEntidad
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting
Imports modReportes


Partial Public Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

    Public Delegate Sub RefreshNeededEventHandler(motivo As ClsEnumerados.MotivoRefresh)


#Region "Comprobante Contable"


    Private Sub btnExcluirControlRemitos_Click(sender As Object, e As EventArgs) Handles btnExcluirControlRemitos.Click

        If dgvFacturas.CurrentRow.DataBoundItem IsNot Nothing Then

            If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "EXCLUIR CONTROL REMITO PENDIENTE", True, "", "Creado dinamicamente, agregar descripcion") Then

                Dim MsgConfirmacionWarn As String = ""
                Dim ExcluirControlFactPendientes As Boolean = False
                ' The same button works both ways. If its caption contains "EXCLUIR" (compared in
                ' upper case), the invoice is excluded, and any other caption includes it. The
                ' caption must therefore match the invoice's current state.
                If btnExcluirControlRemitos.Text.ToUpper.Contains("EXCLUIR") Then
                    MsgConfirmacionWarn = "¿Está seguro que desea excluir la Factura del control de Remitos Pendientes? La misma no va a aparecer en los reportes correspondientes."
                    ExcluirControlFactPendientes = True
                Else
                    MsgConfirmacionWarn = "¿Está seguro que desea incluir la Factura en el control de Remitos Pendientes? La misma va a aparecer en los reportes correspondientes."
                    ExcluirControlFactPendientes = False
                End If

                ' Button2 (No) is the default, so pressing Enter cancels rather than confirms.
                If MessageBox.Show(MsgConfirmacionWarn, "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    If Cls.ExcluirControlFactPendientes(Cls.Factura, ExcluirControlFactPendientes) Then
                        MessageBox.Show("La operación se realizó con éxito.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' The list is reloaded only on success. On failure the grid is left as it
                        ' was.
                        Me.btnBuscarFacturas_Click(Nothing, Nothing)
                    Else
                        MessageBox.Show("La operación no se pudo realizar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            End If

        End If

    End Sub

    Private Sub GenerarRemitoVNLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles btnGenerarRemitoVNL.Click

        If dgvFacturas.CurrentRow.DataBoundItem IsNot Nothing Then

            If MessageBox.Show($"¿Está seguro que desea generar el Remito VNL de la Factura Nro. {Cls.Factura.vNroComprobanteContable}?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then


                Dim lcliente_sucursal As New cliente_sucursal
                ' Branch choice: with no branches, an error is shown and nothing is generated.
                ' With exactly one, it is used without asking. With more, for example three,
                ' FrmIngresar lists them by id and nombre, and the chosen item comes back in Tag.
                ' Cancelling that dialog aborts the whole operation.
                If Cls.Proveedor.lst_Cliente_Sucursal.Any Then

                    If Cls.Proveedor.lst_Cliente_Sucursal.Count > 1 Then
                        Dim frmSeleccionCliSuc As New FrmIngresar("Seleccione un Cliente Sucursal", "Cliente Sucursal", Cls.Proveedor.lst_Cliente_Sucursal, "id", "nombre", "")
                        ClsEstilo.AplicarEstilo(frmSeleccionCliSuc, ClsVariablesSesion.Instancia)
                        If frmSeleccionCliSuc.ShowDialog = DialogResult.OK Then
                            lcliente_sucursal = frmSeleccionCliSuc.Tag
                        Else
                            Exit Sub
                        End If
                    Else
                        lcliente_sucursal = Cls.Proveedor.lst_Cliente_Sucursal.First
                    End If

                Else

                    MessageBox.Show($"El Proveedor {Cls.Factura.vEntidadApeYNom} no tiene configurado un Cliente Sucursal. Para poder continuar debe configurar uno.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub

                End If

                If Cls.Factura IsNot Nothing Then

                    If Cls.GenerarRemitoVNL(Cls.Factura, lcliente_sucursal) Then
                        MessageBox.Show($"El Remito VNL se generó correctamente.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                    ' The invoice list is reloaded whether or not generation succeeded. A failed
                    ' generation shows no message here.
                    btnBuscarFacturas_Click(Nothing, Nothing)
                End If


            End If

        End If

    End Sub

    Private Sub ModificarPeriodoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModificarPeriodoToolStripMenuItem.Click

        If dgvFacturaLinea.CurrentRow.DataBoundItem IsNot Nothing Then

            Dim factlinea As New factura_linea

            ' The bound row object is accessed late-bound through its factura_linea member. This
            ' replaces the empty instance created just above.
            factlinea = dgvFacturaLinea.CurrentRow.DataBoundItem.factura_linea

            ' The date dialog opens on the line's current vencimiento, and the chosen date is read
            ' back from dlg.Tag.
            Dim dlg As New DlgSeleccionarFecha(factlinea.vencimiento)

            If dlg.ShowDialog = DialogResult.OK Then


                Dim clsAuxFact As New ClsFacturas
                ' The transaction is opened before the Try, so the update is committed only if
                ' ActualizarPeriodoFacLin does not throw. Any exception rolls back and shows its
                ' message.
                clsAuxFact.IniciarTrn()

                Try

                    clsAuxFact.ActualizarPeriodoFacLin(factlinea, dlg.Tag)

                    clsAuxFact.gettrn.Commit()

                    ' Re-running the selection handler reloads the selected invoice's details, so
                    ' the new period appears in dgvFacturaLinea.
                    dgvFacturas_SelectionChanged(sender, e)

                Catch ex As Exception
                    clsAuxFact.gettrn.Rollback()

                    MessageBox.Show(ex.Message)
                End Try

            End If


        End If


    End Sub

    Private Sub btnImprimirComprobante_Click(sender As Object, e As EventArgs) Handles btnImprimirComprobante.Click

        ' The printer object is given the invoice held in Cls before printing. Without this it
        ' would print whatever invoice it held before.
        ClsFactCompraCantidad.Factura = Cls.Factura

        ClsFactCompraCantidad.ImprimirFacturaCompra()


    End Sub

    Public Sub tbcPestanias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcFacturas.SelectedIndexChanged

        ' Logging, reload and hotkeys apply only while this tab is selected. Leaving it (or the page
        ' being moved out of its tab control, as FrmGestionBanco does) removes the hotkeys.
        If TypeOf tbpFacturasCompra.Parent Is TabControl AndAlso CType(tbpFacturasCompra.Parent, TabControl).SelectedTab Is tbpFacturasCompra Then

            Dim logAcceso As New log_acceso
            logAcceso.LoguearFormularioAutorizacionParametro("FORMULARIO", Me, "")
            Me.btnBuscarFacturas_Click(Nothing, Nothing)
            ColocarHotKeys(True)
        Else
            QuitarHotKeys()
        End If


    End Sub


#End Region



End Class
