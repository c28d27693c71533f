Imports modEntities
Imports MySql.Data.MySqlClient
Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Public Sub EliminarLiquidacion()
        'Revierte cheque propio o echeq propio y elimina cheque (solo si no está conciliado)
        For Each PP In OrdenPago.lst_PagoProv
            ' The cheque itself is deleted only when no movements remain on it.
            Dim CM_tmp = PP.ChequeMovimiento
            CM_tmp.Delete(getConn, gettrn)
            PP.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If PP.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                PP.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If
        Next

        'Elimina pagos
        For Each PP In OrdenPago.lst_PagoProv
            'Borra todos los libro diario del proceso
            For Each LD In PP.Proceso.lst_libro_diario
                ' The process's journal lines are deleted before the payment that owns the
                ' process.
                LD.Delete(getConn, gettrn)
            Next
            'Borra la cuenta donde quedó la deuda
            PP.Pago_prov_cuenta.Delete(getConn, gettrn)
            'Borra cada registro de pago proceso
            For Each PPP In PP.lst_PagoProvProceso
                PPP.Delete(getConn, gettrn)
            Next
            'Borra pago
            PP.Delete(getConn, gettrn)

            Dim titulo = "Eliminacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & PP.ImportePeso
            Dim descripcion As String = titulo
            Dim log As New log("ELIMINA PAGO PROVEEDOR", "pago_prov", PP.id, descripcion)
            log.Insert(getConn, gettrn)
        Next

        'Reversa Retenciones
        For Each OPR In OrdenPago.lst_OrdenPagoRetencion
            'Borra las posibles cuentas creadas para la reclasificación de IVA
            For Each PPP In OPR.lst_PagoProvProceso
                PPP.Delete(getConn, gettrn)
            Next
            'Borra la retencion
            OPR.Delete(getConn, gettrn)
            Dim titulo = "Eliminacion de retención " & OPR.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & OPR.importe_retenido
            Dim descripcion As String = titulo
            ' This log is keyed by the order id, not by the withholding id.
            Dim log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", OPR.orden_pago_id, descripcion)
            log.Insert(getConn, gettrn)
        Next
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        'Reversa billete movimiento
        For Each BM In OrdenPago.Proceso.lstBilleteMovimiento
            Dim BM_tmp = BM
            BM_tmp.Delete(getConn, gettrn)
            'Log de eliminacion de billete_movimiento
            Dim titulo_bm As String = "Eliminacion de movimiento de billete: " & BM.Billete.nro_serie & " " & BM.Billete.v_monedaBaseSimbolo & BM.Billete.denominacion & " por eliminación del pago."
            Dim descripcion_bm As String = titulo_bm
            Dim log_bm As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", BM.id, descripcion_bm)
            log_bm.Insert(getConn, gettrn)
        Next

        ' Only the in-memory order is cleared here; nothing saves it in this method.
        OrdenPago.nro_orden = Nothing
        OrdenPago.pto_vta_id = Nothing
    End Sub

    Public Sub DeshacerConfirmacionPago(Optional ByVal lstPagoProv As List(Of pago_prov) = Nothing, Optional ByVal lstOrdenPagoRetencion As List(Of orden_pago_retencion) = Nothing, Optional BORRARsaltarPregunta As Boolean = False)
        ' If either list is passed, the missing one becomes empty and only the passed items are
        ' undone; with neither passed, the order's current lists are used.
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

        Dim Procesos As New List(Of proceso)
        Procesos.AddRange(OrdenPago.lst_PagoProv.Select(Function(x) x.Proceso))
        Procesos.AddRange(OrdenPago.lst_OrdenPagoRetencion.Select(Function(x) x.Proceso))
        ' A process shared by several payments or withholdings is kept once, so its journal lines
        ' are deleted only once. Example: payment processes 5, 5 and withholding process 7 give 5
        ' and 7.
        Procesos = (From p In Procesos Group By id = p.id Into Group Select Group.First).ToList
        Dim lstPagoProvProc As New List(Of pago_prov)
        Dim lstPagoProvBD As New List(Of pago_prov)
        Dim lstOrdenPagoRetProc As New List(Of orden_pago_retencion)
        Dim lstOrdenPagoRetBD As New List(Of orden_pago_retencion)
        ' These lists are read from the database by order id, so they hold every payment and
        ' withholding of the order even when the lists above were replaced by parameters.
        lstPagoProvBD = pago_prov.FillListByOrden_pago(OrdenPago.id, getConn)
        lstOrdenPagoRetBD = orden_pago_retencion.FillListByOrden_pago(OrdenPago.id, getConn)

        For Each proc In Procesos
            'Verifica existencia de operaciones conciliadas en el banco
            If proc.lst_libro_diario.Exists(Function(x) x.Banco_Conciliacion.libro_diario_id > 0) Then
                ' BORRARsaltarPregunta skips the prompt and deletes the reconciliations; the
                ' default button is No, and answering No stops the undo with an exception before
                ' this process's journal lines are touched.
                If BORRARsaltarPregunta OrElse MessageBox.Show("Existen operaciones conciliadas en el banco. ¿Desea eliminarlas y luego volver a conciliarlas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    For Each BancoCon In proc.lst_libro_diario.Where(Function(ld) ld.Banco_Conciliacion.libro_diario_id > 0).Select(Function(ld) ld.Banco_Conciliacion).ToList
                        BancoCon.Delete(getConn, gettrn)
                    Next
                Else
                    Throw New Exception("No se puede deshacer la confirmación del pago porque hay operaciones conciliadas en el banco.")
                End If
            End If

            'Establece lista para revertir del banco por si el pago propv está suelto en el proceso
            If Not proc.lst_libro_diario.Exists(Function(x) x.Cuenta.madre_id = CuentaMadreMovimientoProv.id) Then
                lstPagoProvProc.AddRange(lstPagoProvBD.FindAll(Function(x) x.proceso_id = proc.id))
                lstOrdenPagoRetProc.AddRange(lstOrdenPagoRetBD.FindAll(Function(x) x.proceso_id = proc.id))
            End If

            'Borra todos los libro diario del proceso
            For Each LD In proc.lst_libro_diario
                ' The cheque movement is detached from the journal line and saved before the line
                ' is deleted, so it no longer points to a deleted entry.
                If LD.ChequeMovimiento.id > 0 Then
                    LD.ChequeMovimiento.libro_diario_id = 0
                    LD.ChequeMovimiento.LibroDiario = Nothing
                    LD.ChequeMovimiento.InsertUpdate(getConn, gettrn)
                End If
                LD.Delete(getConn, gettrn)
            Next

            'Reinicia proc_id de pago proveedor
            For Each PP In lstPagoProvBD.FindAll(Function(x) x.proceso_id = proc.id)
                ' The payment is kept but unlinked from the deleted process.
                PP.proceso_id = Nothing
                PP.Update(getConn, gettrn)
            Next

            'Reinicia proc_id de orden_pago_retencion
            For Each OPR In lstOrdenPagoRetBD.FindAll(Function(x) x.proceso_id = proc.id)
                OPR.proceso_id = Nothing
                OPR.Update(getConn, gettrn)
            Next

        Next

        If lstPagoProvProc.Count > 0 Or lstOrdenPagoRetProc.Count > 0 Then 'Estas variables son solo auxiliares y no listas que se actualicen según el registro en la base de datos
            'Acá se necesita hacer el asiento el final sin considerar los procesos (recalcular el porcentaje)
            OrdenPago.lst_PagoProv = lstPagoProvProc
            OrdenPago.lst_OrdenPagoRetencion = lstOrdenPagoRetProc
            Dim lstMonedas As New List(Of moneda)
            ' Currency 1 is always included, so the base currency entry is posted even if every
            ' payment is in foreign currency. Example: payments in 2, 2 and 3 give 1, 2 and 3.
            lstMonedas.Add(New moneda(1))
            lstMonedas.AddRange(OrdenPago.lst_PagoProv.Select(Function(x) x.Forma_pago.Moneda))
            For Each M In (From mon In lstMonedas Group By id = mon.id Into Group Select Group.First).ToList
                ' quedaPendiente is True here, so the debt is not posted again to the movement
                ' account.
                ContableLiquidacion(M, True)
            Next
        End If

        'Marca la fecha de confirmación como nula (deshace la confirmación)
        OrdenPago.lst_PagoProv = Nothing
        OrdenPago.lst_OrdenPagoRetencion = Nothing
        lstPagoProvProceso = Nothing

        If OrdenPago.lst_PagoProv.Exists(Function(x) x.proceso_id = 0) Or OrdenPago.lst_OrdenPagoRetencion.Exists(Function(x) x.proceso_id = 0) Then
            OrdenPago.confirmado = CDate("1900-01-01 00:00:00") 'convierte en null la fecha de confirmación
            OrdenPago.Update(getConn, gettrn)
        End If

    End Sub

    Public Function PermiteAnulacion() As Boolean
        'No permite anulacion si hay echeq o cheques
        If OrdenPago.lst_PagoProv.Exists(Function(x) x.Forma_pago.tipo = "CHEQUE PROPIO" OrElse x.Forma_pago.tipo = "E-CHEQ CHEQUE PROPIO") Then
            Return False
        End If

        Return True

    End Function

    Protected Sub CompraYUsaMonedaExtranjera(monto As Decimal, coef As Decimal, ppp As pago_prov_proceso, M As moneda, lstDiario As List(Of libro_diario))
        Dim LD As New libro_diario

        ' Only active payment forms that accept currency M qualify; the first one found is used.
        Dim Formas_pago = modEntities.ClsEnumerados.Instancia.Formas_Pago.Where(Function(f) f.monedas_aceptadas.Any(Function(monId) monId = M.id AndAlso f.activo = True))

        If Formas_pago IsNot Nothing AndAlso Formas_pago.Count > 0 Then
            Dim Forma_pago = Formas_pago.First


            'CUENTA.  moneda Extranjera - Forma_pago.Cuenta
            'Obtiene el id de la cuenta pasivo "Compra de moneda"
            Dim cuenta_mon_ext_id = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.descripcion.ToUpper = "MONEDA EXTRANJERA").ToList.First.id


            ' Each account gets a debit and a credit of the same amount, so the four lines net to
            ' zero. Example: monto 100 gives 100/0 and 0/100 on both accounts.
            LD = New libro_diario(cuenta_mon_ext_id, monto, 0, ppp.conciliado, Proceso.fechahora, Proceso.id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True,
                          OrdenPago.nro_orden)
            lstDiario.Add(LD)
            LD = New libro_diario(cuenta_mon_ext_id, 0, monto, ppp.conciliado, Proceso.fechahora, Proceso.id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True,
                          OrdenPago.nro_orden)
            lstDiario.Add(LD)

            LD = New libro_diario(Forma_pago.cuenta_id, monto, 0, ppp.conciliado, Proceso.fechahora, Proceso.id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True,
                          OrdenPago.nro_orden)
            lstDiario.Add(LD)
            LD = New libro_diario(Forma_pago.cuenta_id, 0, monto, ppp.conciliado, Proceso.fechahora, Proceso.id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True,
                          OrdenPago.nro_orden)
            lstDiario.Add(LD)

        Else
            ' Raised when no active payment form accepts the currency.
            Throw New Exception("No se pudo efectuar la compra de moneda al registrar el pago.")
        End If
    End Sub

    'Nuevo negocio
    Public Sub ContableLiquidacion(M As moneda, Optional ByVal quedaPendiente As Boolean = False, Optional usarCuentaMovimiento As Boolean = True) 'El final se va pasando a pesos para sumar con el resto del asiento que está en pesos
        Dim LD As New libro_diario

        Dim lstDiario As New List(Of libro_diario)
        Dim CMPfechahora As DateTime 'Se marca para saber si es necesario hacer el asiento
        CMPfechahora = OrdenPago.confirmado
        ' Payments and withholdings add to the same list, which is posted once below in the same
        ' transaction.
        AsentarPagos(M, lstDiario, quedaPendiente, usarCuentaMovimiento)
        AsentarRetenciones(M, lstDiario, quedaPendiente, usarCuentaMovimiento)

        'Nota: Si se tomó desde la cuenta movimiento c/proveedor, se cancela la deuda, el resto de las veces ya se generó la deuda

        'Verifica si se debe cancelar la cuenta de movimiento (Si se tomó de la cuenta de movimiento o si desea llevarlo a cuenta de movimiento)
        If usarCuentaMovimiento = False Then
            'Chequea el haber total para el prv para en moneda original para la cuenta con moneda (ejemplo: si costó en USD debe cancelarse en USD)
            AsentarDeudaCancelada(M, lstDiario)
        Else
            If Not quedaPendiente Then
                'Verifica el haber total para el prv para en moneda original e inserta en la cuenta de movimiento
                AsentarDeuda(M, lstDiario)
            End If
        End If

        'Acá modifica chequemovimiento con id, si hace falta pero lo debería hacer atómico
        modEntities.libro_diario.AsientoContable(lstDiario, getConn, gettrn)

        'Si debe generar la cuenta de movimiento porque la paga con fondos, hace el asiento y al terminar debe actualizar chequeMovimiento con ID cargado desde libro_diario
        If (quedaPendiente = True Or usarCuentaMovimiento = False) AndAlso M.id = 1 Then
            ' Must run after AsientoContable, which gives the journal line the id copied here;
            ' only base-currency payments with a cheque are updated.
            For Each pp In OrdenPago.lst_PagoProv.Where(Function(p) p.ChequeMovimiento.Cheque.id > 0).ToList
                pp.ChequeMovimiento.libro_diario_id = pp.ChequeMovimiento.LibroDiario.id
                pp.ChequeMovimiento.InsertUpdate(getConn, gettrn)
            Next
        End If


    End Sub

End Class
