Imports modEntities

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    ''' <summary>
    ''' For each credit entry (haber above zero) of the provider's pending debt ledger, looks
    ''' through the provider's payment orders for a line with the same comprobante. In the matching
    ''' payment's process it finds the ledger entry with that comprobante and copies the
    ''' vencimiento, cuota and cuotas onto it. Updates run on the session connection and
    ''' transaction.
    ''' </summary>
    Public Shared Sub ArreglarPagos(Prov As proveedor)
        Dim EntId As Integer = Prov.entidad_id
        Dim lstEntId As New List(Of Integer)
        lstEntId.Add(EntId)
        Dim lstOrdenPago As New List(Of orden_pago)
        Dim vec As New List(Of libro_diario)

        vec = libro_diario.FillListDeudaPendienteProv(EntId)

        lstOrdenPago = orden_pago.FillListByEntidadIds(ClsVariablesSesion.Instancia.getConn, lstEntId)

        ' ToList fixes the filtered set before the loops start, so only entries with haber above
        ' zero are handled.
        For Each ldp As libro_diario In vec.Where(Function(ld) ld.haber > 0).ToList
            For Each op As orden_pago In lstOrdenPago
                Dim OpLin As orden_pago_linea = op.lst_OrdenPagoLinea.Find(Function(o) o.Proceso_comprobante = ldp.comprobante)
                If OpLin IsNot Nothing Then
                    'el comprobante existe en el pago, actualizamos.
                    Dim lstPp As New List(Of pago_prov)
                    lstPp = pago_prov.FillListByOrden_pago(OpLin.orden_pago_id, ClsVariablesSesion.Instancia.getConn)
                    If lstPp.Count > 0 Then
                        ' Only the first pago_prov of the order is checked; other payments of the
                        ' same order are ignored.
                        Dim ldPago As libro_diario = lstPp.First.Proceso.lst_libro_diario.Find(Function(l) l.comprobante = ldp.comprobante)
                        If ldPago IsNot Nothing Then
                            ldPago.comprobante = ldp.comprobante
                            ldPago.vencimiento = ldp.vencimiento
                            ldPago.cuota = ldp.cuota
                            ldPago.cuotas = ldp.cuotas
                            ldPago.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                            ' Leaves the loop over payment orders once a payment entry is updated,
                            ' so each ledger entry updates at most one payment.
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Redoes the confirmation of each order from FillListTEMPSinContab, each in its own
    ''' transaction. An order that throws is rolled back and logged, and the loop goes on. The log
    ''' can then be saved, and a count of successes is shown.
    ''' </summary>
    Public Shared Sub AcreditarPagosSinContabilidadTEMP()
        Dim lista As List(Of orden_pago) = orden_pago.FillListTEMPSinContab(ClsVariablesSesion.Instancia.getConn)
        Dim sb As String
        Dim i As Integer = 0

        Dim pb As ProgressBar = New ProgressBar
        Dim lbl As Label = New Label
        Dim frm As Form = modFunciones.FuncUtiles.FormularioProgreso(pb, lbl)
        ' Maximum equals the order count, so the bar is full after the last order.
        pb.Maximum = lista.Count
        frm.Show()


        Dim creatorOP As ClsLiquidacionProv = New ClsLiquidacionProv
        For Each op As orden_pago In lista
            creatorOP.OrdenPago = op
            creatorOP.Proveedor = op.Proveedor
            creatorOP.IniciarTrn()
            Dim dateAnterior As Date
            Try
                ' The confirmed date is read before the undo, so the new confirmation reuses the
                ' original date.
                dateAnterior = op.confirmado
                creatorOP.DeshacerConfirmacionPago(Nothing, Nothing, True)
                creatorOP.ConfirmarLiquidacion(Nothing, Nothing, dateAnterior, True)
                sb &= op.nro_orden & " (" & op.id & ") OK " & vbCrLf
                creatorOP.gettrn.Commit()
                ' Counts only committed orders. For example, 10 orders with 2 failures gives "8
                ' ... de 10".
                i += 1
            Catch ex As Exception
                creatorOP.gettrn.Rollback()
                sb &= op.nro_orden & " (" & op.id & ") ERROR: " & ex.Message.Trim & vbCrLf
            End Try
            pb.Value += 1
        Next
        frm.Close()

        Dim fd As System.Windows.Forms.SaveFileDialog
        fd = New System.Windows.Forms.SaveFileDialog()

        fd.DefaultExt = "txt"
        fd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        ' The index is 1-based, so "All files" is selected at first.
        fd.FilterIndex = 2

        fd.Title = "Guardar Log"
        If fd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            System.IO.File.WriteAllText(fd.FileName, sb)
        End If

        MessageBox.Show("Se actualizaron correctamente " & i.ToString & " órdenes de pago, de " & lista.Count & ".")
    End Sub

    ''' <summary>
    ''' Saves each billete of the payment and records an EGRESO movement for it. The movement is
    ''' linked to the order's proceso and the session branch, on the instance's current connection
    ''' and transaction.
    ''' </summary>
    Public Sub PreservarBilletes(pp As pago_prov)
        For Each bll As billete In pp.v_lst_Billete
            bll.InsertUpdate(getConn, gettrn)
            Dim bllmvto As billete_movimiento = New billete_movimiento
            bllmvto.tipo = "EGRESO"
            bllmvto.proceso_id = pp.Orden_pago.proceso_id
            bllmvto.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            ' The id is read after InsertUpdate, so the movement points at the stored billete.
            bllmvto.billete_id = bll.id
            bllmvto.InsertUpdate(getConn, gettrn)
        Next
    End Sub

End Class
