' Deletes, un-confirms and posts accounting entries for a supplier payment order (OrdenPago)
' inside ClsLiquidacionProv, with every write going through the shared getConn/gettrn connection
' and transaction. EliminarLiquidacion removes the order's cheque movements, ledger entries,
' payments, withholdings and banknote movements, logging each removal. DeshacerConfirmacionPago
' gathers the distinct processes behind the payments and withholdings, deletes their ledger
' entries and detaches the reloaded payments and withholdings from them. It then calls
' ContableLiquidacion once per currency to post a pending entry for the payments that were kept.
' ContableLiquidacion builds one list of entries through the Asentar helpers and posts it as a
' single accounting entry.
Imports System.Linq
Imports MySql.Data.MySqlClient
Imports modEntities
Imports modEntities.ClsEnumerados
Imports modEntities.ClsVariablesSesion

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    ''' <summary>
    ''' Runs on the lists already loaded into OrdenPago and must run inside the caller's
    ''' transaction, since every Delete and log Insert uses gettrn. Cheque movements are handled in
    ''' a first pass of their own, before any ledger or payment row is removed. At the end nro_orden
    ''' and pto_vta_id are only cleared in memory; no Update is called here, so saving the order is
    ''' up to the caller.
    ''' </summary>
    Public Sub EliminarLiquidacion()
        For Each pp In OrdenPago.lst_PagoProv
            'Eliminación de cheque movimiento
            pp.ChequeMovimiento.Delete(getConn, gettrn)
            pp.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pp.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pp.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If
        Next

        ' For each payment the order is ledger entries, payment account, process links, the
        ' payment row itself, then the log entry.
        For Each pp In OrdenPago.lst_PagoProv
            'Eliminamos el contable por lo cual tiene que ser lo primero
            For Each ld In pp.Proceso.lst_libro_diario
                ld.Delete(getConn, gettrn)
            Next

            'Eliminación de pago proveedor cuenta
            pp.Pago_prov_cuenta.Delete(getConn, gettrn)

            'Eliminación de pago proveedor proceso
            For Each ppp In pp.lst_PagoProvProceso
                ppp.Delete(getConn, gettrn)
            Next

            'Eliminación de pago proveedor
            pp.Delete(getConn, gettrn)

            'LOG
            Dim txtlog As String = "Eliminacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pp.ImportePeso
            ' The log is written after the delete, using the payment id still held in memory.
            Dim objlog As New log("ELIMINA PAGO PROVEEDOR", "pago_prov", pp.id, txtlog)
            objlog.Insert(getConn, gettrn)
        Next

        ' For withholdings, the process links are deleted before the withholding row. The log is
        ' keyed by orden_pago_id rather than by the withholding's own id.
        For Each pp In OrdenPago.lst_OrdenPagoRetencion
            'Eliminación de orden pago retencion proceso
            For Each ppp In pp.lst_PagoProvProceso
                ppp.Delete(getConn, gettrn)
            Next

            'Eliminación de retención
            pp.Delete(getConn, gettrn)

            'LOG
            Dim txtlog As String = "Eliminacion de retención " & pp.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pp.importe_retenido
            Dim objlog As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", pp.orden_pago_id, txtlog)
            objlog.Insert(getConn, gettrn)
        Next

        OrdenPago.lst_OrdenPagoRetencion = Nothing


        ' Banknote movements are taken from the order's own Proceso, not from each payment's
        ' process.
        For Each bm In OrdenPago.Proceso.lstBilleteMovimiento
            bm.Delete(getConn, gettrn)

            'LOG
            Dim txtlog As String = "Eliminacion de movimiento de billete: " & bm.Billete.nro_serie & " " & bm.Billete.v_monedaBaseSimbolo & bm.Billete.denominacion & " por eliminación del pago."
            Dim objlog As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", bm.id, txtlog)
            objlog.Insert(getConn, gettrn)
        Next

        OrdenPago.nro_orden = Nothing
        OrdenPago.pto_vta_id = Nothing
    End Sub

    ''' <summary>
    ''' If either list is passed, both order lists are replaced, and a missing one becomes empty, so
    ''' only the passed items are undone. If neither is passed, the lists already on the order are
    ''' used. With BORRARsaltarPregunta True, bank reconciliations are deleted without asking.
    ''' </summary>
    Public Sub DeshacerConfirmacionPago(Optional lstPagoProv As List(Of pago_prov) = Nothing, Optional lstOrdenPagoRetencion As List(Of orden_pago_retencion) = Nothing, Optional BORRARsaltarPregunta As Boolean = False)
        If lstPagoProv IsNot Nothing Or lstOrdenPagoRetencion IsNot Nothing Then
            If lstPagoProv IsNot Nothing Then
                OrdenPago.lst_PagoProv = lstPagoProv
            Else
                OrdenPago.lst_PagoProv = New List(Of pago_prov)
            End If

            If lstOrdenPagoRetencion IsNot Nothing Then
                OrdenPago.lst_OrdenPagoRetencion = lstOrdenPagoRetencion
            Else
                OrdenPago.lst_OrdenPagoRetencion = New List(Of orden_pago_retencion)
            End If
        End If

        Dim lstProceso As New List(Of proceso)
        lstProceso.AddRange(OrdenPago.lst_PagoProv.Select(Function(x) x.Proceso))
        lstProceso.AddRange(OrdenPago.lst_OrdenPagoRetencion.Select(Function(x) x.Proceso))
        ' Keeps the first process of each id. For example, two payments and one withholding on
        ' process 7 plus a payment on process 9 give the list [7, 9].
        lstProceso = lstProceso.GroupBy(Function(p) p.id, Function(id, b) New With {id, .Group = b}).Select(Function(b) b.Group.First).ToList

        Dim lstPagoProv_ As New List(Of pago_prov)
        Dim lstPagoProv_PrevioConfirmar As New List(Of pago_prov)
        Dim lstOrdenPagoRetencion_ As New List(Of orden_pago_retencion)
        Dim lstOrdenPagoRetencion_PrevioConfirmar As New List(Of orden_pago_retencion)

        ' The payments and withholdings are reloaded from the database by order id, with their
        ' saved process. These reloaded rows are the ones that get detached and possibly
        ' re-posted, not the lists set above.
        lstPagoProv_PrevioConfirmar = pago_prov.FillListByOrden_pago(OrdenPago.id, getConn)
        lstOrdenPagoRetencion_PrevioConfirmar = orden_pago_retencion.FillListByOrden_pago(OrdenPago.id, getConn)

        For Each p In lstProceso
            With p
                'Se borran los libros diarios del pago anterior (incluyendo las ratificaciones)
                If .lst_libro_diario.Exists(Function(x) x.Banco_Conciliacion.libro_diario_id > 0) Then
                    ' If the user declines, the exception aborts the whole undo before any ledger
                    ' entry of this process is touched.
                    If BORRARsaltarPregunta OrElse MessageBox.Show("Existen operaciones conciliadas en el banco. ¿Desea eliminarlas y luego volver a conciliarlas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        For Each bc In (From ld In .lst_libro_diario
                                       Where ld.Banco_Conciliacion.libro_diario_id > 0
                                       Select ld.Banco_Conciliacion).ToList
                            bc.Delete(getConn, gettrn)
                        Next


                    Else
                        Throw New Exception("No se puede deshacer la confirmación del pago porque hay operaciones conciliadas en el banco.")
                    End If
                End If

                'Sólo se protege la cuenta madre movimiento y se guardan los pagos y retenciones del pago
                'original, para volver a generarlos en la liquidación luego del asiento contable "deshacer"
                If Not .lst_libro_diario.Exists(Function(x) x.Cuenta.madre_id = CuentaMadreMovimientoProv.id) Then
                    'Los pagos referidos a este proceso
                    lstPagoProv_.AddRange(lstPagoProv_PrevioConfirmar.FindAll(
                 Function(pp)
                     Return pp.Proceso.id = .id
                 End Function))

                    lstOrdenPagoRetencion_.AddRange(lstOrdenPagoRetencion_PrevioConfirmar.FindAll(
         Function(pp)
             Return pp.Proceso.id = .id
         End Function))
                End If

                'Borramos los libros de pagos y retenciones.
                For Each ld In .lst_libro_diario
                    ' The cheque movement that points to this entry is unlinked and saved before
                    ' the entry is deleted, so it keeps no reference to the removed row.
                    If ld.ChequeMovimiento.id > 0 Then
                        ld.ChequeMovimiento.libro_diario_id = Nothing
                        ld.ChequeMovimiento.LibroDiario = Nothing
                        ld.ChequeMovimiento.InsertUpdate(getConn, gettrn)
                    End If

                    ld.Delete(getConn, gettrn)
                Next

                'Desafectamos los pagos del proceso
                For Each pp In lstPagoProv_PrevioConfirmar.FindAll(
                 Function(x)
                     Return x.Proceso.id = .id
                 End Function)
                    pp.proceso_id = Nothing
                    pp.Update(getConn, gettrn)
                Next

                'Desafectamos las retenciones del proceso
                For Each pp In lstOrdenPagoRetencion_PrevioConfirmar.FindAll(
                 Function(x)
                     Return x.Proceso.id = .id
                 End Function)
                    pp.proceso_id = Nothing
                    pp.Update(getConn, gettrn)
                Next
            End With
        Next

        ' Runs only when at least one process lacked a movement-account entry. The kept rows
        ' become the order's lists, and a pending entry is posted for each currency.
        If lstPagoProv_.Count > 0 Or lstOrdenPagoRetencion_.Count > 0 Then
            OrdenPago.lst_PagoProv = lstPagoProv_
            OrdenPago.lst_OrdenPagoRetencion = lstOrdenPagoRetencion_

            'Antes de la liquidación queda como pendiente. Monedas posibles en la liquidación
            Dim monedas As New List(Of moneda)
            ' Currency id 1 is always included. Each payment's form-of-payment currency is added
            ' to it, and duplicates are dropped by id. For example, payments in currencies 1, 2
            ' and 2 lead to calls for 1 and 2 only. The call ContableLiquidacion(mon, True, True)
            ' posts payments and withholdings without any debt lines.
            monedas.Add(New moneda(1))

            'Se agregan las monedas de los pagos
            monedas.AddRange(OrdenPago.lst_PagoProv.Select(Function(x) x.Forma_pago.Moneda))

            For Each mon In monedas.GroupBy(Function(m) m.id, Function(id, b) New With {id, .Group = b}).Select(Function(b) b.Group.First).ToList
                ContableLiquidacion(mon, True, True)
            Next

        End If


        'Liberamos los pagos y retenciones que se generaron para revertir
        OrdenPago.lst_PagoProv = Nothing
        OrdenPago.lst_OrdenPagoRetencion = Nothing
        lstPagoProvProceso = Nothing


        'Ponemos el registro sin confirmar
        If OrdenPago.lst_PagoProv.Exists(Function(x) x.proceso_id = 0) Or OrdenPago.lst_OrdenPagoRetencion.Exists(Function(x) x.proceso_id = 0) Then
            ' The order is marked unconfirmed by storing 1900-01-01 00:00:00 in confirmado. This
            ' happens only when some payment or withholding has proceso_id 0.
            OrdenPago.confirmado = "1900-01-01 00:00:00"
            OrdenPago.Update(getConn, gettrn)
        End If

    End Sub

    ''' <summary>
    ''' Returns False as soon as any payment's form tipo equals "CHEQUE PROPIO" or "E-CHEQ CHEQUE
    ''' PROPIO", matched exactly and case-sensitively. An empty payment list gives True.
    ''' </summary>
    Public Function PermiteAnulacion() As Boolean
        If OrdenPago.lst_PagoProv.Exists(Function(x) x.Forma_pago.tipo = "CHEQUE PROPIO" OrElse x.Forma_pago.tipo = "E-CHEQ CHEQUE PROPIO") Then
            Return False
        Else
            Return True
        End If
    End Function

#Region " Recalculo-Contable "

    ''' <summary>
    ''' Appends four entries in currency M, all for monto and dated and keyed to the current
    ''' Proceso. The account whose description is "MONEDA EXTRANJERA" (compared upper-cased) gets
    ''' two entries with monto in swapped positions, and the payment form's account gets the same
    ''' pair. The First call throws if no such account exists. An unknown forma_pago_id raises the
    ''' exception in the Else branch.
    ''' </summary>
    Protected Sub CompraYUsaMonedaExtranjera(monto As Decimal, coef As Decimal, ppp As pago_prov_proceso, M As moneda, lstDiario As List(Of libro_diario))
        Dim ld As New libro_diario
        Dim formas = ClsEnumerados.Instancia.Formas_Pago.Where(Function(fp) fp.id = ppp.forma_pago_id)

        If formas IsNot Nothing AndAlso formas.Count > 0 Then
            Dim formaPago As forma_pago = formas.First
            Dim cuentaId As Integer = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.descripcion.ToUpper = "MONEDA EXTRANJERA").ToList.First.id

            ld = New libro_diario(cuentaId, monto, 0, ppp.conciliado, Proceso.fechahora, Proceso.id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True, CStr(OrdenPago.nro_orden), 0, 0)
            lstDiario.Add(ld)
            ld = New libro_diario(cuentaId, 0, monto, ppp.conciliado, Proceso.fechahora, Proceso.id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True, CStr(OrdenPago.nro_orden), 0, 0)
            lstDiario.Add(ld)
            ld = New libro_diario(formaPago.cuenta_id, monto, 0, ppp.conciliado, Proceso.fechahora, Proceso.id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True, CStr(OrdenPago.nro_orden), 0, 0)
            lstDiario.Add(ld)
            ld = New libro_diario(formaPago.cuenta_id, 0, monto, ppp.conciliado, Proceso.fechahora, Proceso.id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True, CStr(OrdenPago.nro_orden), 0, 0)
            lstDiario.Add(ld)
        Else
            Throw New Exception("No se pudo efectuar la compra de moneda al registrar el pago.")
        End If
    End Sub

    ''' <summary>
    ''' Payments and withholdings in currency M are added to one list first, then the debt lines
    ''' depending on the flags. With usarCuentaMovimiento False, cancelled debt is posted. With it
    ''' True and not pending, the debt is posted. When pending with the movement account, no debt
    ''' lines are added. The whole list is then posted by AsientoContable in one call.
    ''' </summary>
    Public Sub ContableLiquidacion(M As moneda, Optional quedaPendiente As Boolean = False, Optional usarCuentaMovimiento As Boolean = True)
        Dim lstDiario As New List(Of libro_diario)

        AsentarPagos(M, lstDiario, quedaPendiente, usarCuentaMovimiento)
        AsentarRetenciones(M, lstDiario, quedaPendiente, usarCuentaMovimiento)

        If Not usarCuentaMovimiento Then
            AsentarDeudaCancelada(M, lstDiario)
        ElseIf Not quedaPendiente Then
            AsentarDeuda(M, lstDiario)
        End If

        libro_diario.AsientoContable(lstDiario, getConn, gettrn)

        ' Only for pending or non-movement-account postings in currency id 1: each payment that
        ' has a cheque gets its cheque movement linked to the id of its LibroDiario, read after
        ' the posting, and saved.
        If quedaPendiente Or Not usarCuentaMovimiento Then
            If M.id = 1 Then
                For Each p In OrdenPago.lst_PagoProv.Where(Function(x) x.ChequeMovimiento.Cheque.id > 0).ToList
                    p.ChequeMovimiento.libro_diario_id = p.ChequeMovimiento.LibroDiario.id
                    p.ChequeMovimiento.InsertUpdate(getConn, gettrn)
                Next
            End If
        End If
    End Sub

#End Region

End Class
