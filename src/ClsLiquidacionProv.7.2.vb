' Persists the accounting for a supplier payment order within the shared connection and
' transaction from getConn and gettrn. ConfirmarLiquidacion gives each pending payment and
' retention a process id and the accreditation date, then posts one ContableLiquidacion per
' distinct currency. PreservarAnticipos and PreservarRecargos give processes to pending advances
' and save new surcharge entries and their invoice tax lines. AnularOrdenDePago records an
' annulment process, detaches the order lines, removes the settlement and logs the action.
' EliminarOrdenPagoProv hands deletion to a ClsPagosProveedores instance.
Imports System.Windows.Forms
Imports modEntities
Imports modCuentas
Imports modFunciones
Imports modTarjeta
Imports modTesoreria
Imports MySql.Data.MySqlClient

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Protected Sub PreservarAnticipos()
        ' One "ANTICIPO A PROVEEDORES" process is created per group of unprocessed entries with a
        ' pending advance booked on them, and each of those advances takes its id and account.
        If lstPagoProvProceso.Count > 0 Then
            'registramos los anticipos en el proceso
            For Each item In (From ld In lstLibroDiario
                               Group By ld.proceso_id, ld.reg_real, ld.conciliado, ld.comprobante, ld.cuenta_id Into Group
                               Where Group.First.proceso_id = 0 And lstPagoProvProceso.Exists(Function(pg) Group.Contains(pg.v_libroDiario)) _
                               Select proceso_id, reg_real, conciliado, comprobante, cuenta_id, Group).ToList

                ' Only the group's first entry gets the new process id and Proceso; its account
                ' and date are also what the matching advances receive.
                With item.Group.First
                    .Proceso = New proceso("ANTICIPO A PROVEEDORES", item.comprobante, .fechahora, "")
                    .proceso_id = .Proceso.Insert(getConn, gettrn)

                    ' Every advance whose journal entry falls in this group is linked to the same
                    ' new process and takes the group's account, so several advances on one
                    ' voucher share one process.
                    For Each pg In (From pag In lstPagoProvProceso Where item.Group.Contains(pag.v_libroDiario)).ToList
                        pg.proceso_id = .proceso_id
                        pg.Proceso = .Proceso
                        pg.cuenta_id = .cuenta_id

                    Next
                End With

            Next

        End If
    End Sub


    Protected Sub PreservarRecargos()
        ' A missing invoice list is replaced by an empty one so the FindAll below simply finds
        ' nothing.
        If lstFacturas Is Nothing Then
            lstFacturas = New List(Of factura)
        End If

        ' An invoice is handled only when a new journal entry uses its invoice number as voucher.
        For Each fc In lstFacturas.FindAll(Function(x) lstLDnuevos.Exists(Function(d) d.comprobante = x.nro_factura))


            ' Only tax lines not yet saved (factura_id 0) are inserted, after they are tied to the
            ' invoice, so lines already stored are not inserted again.
            For Each itm In fc.lst_FacturaImpuesto.FindAll(Function(x) x.factura_id = 0)
                itm.factura_id = fc.id
                itm.Insert(getConn, gettrn)
            Next

            fc.lst_FacturaImpuesto = Nothing
        Next

        'Insercion de recargos previos en asientos existentes
        For Each item In (From l In lstLDnuevos
                          Group By l.proceso_id Into Group
                          Select Group.First.Proceso).ToList

            ' The process's entry list is reset before its new entries are added, so the balance
            ' check below sees the entries of this settlement.
            item.lst_libro_diario = Nothing

            Dim ldeliminados = lstLDnuevos.FindAll(Function(l) l.proceso_id = item.id)
            item.lst_libro_diario.AddRange(ldeliminados)

            ' If the process is not balanced, none of its new entries is inserted and the
            ' exception stops the rest of the loop.
            If item.vBalanceado Then

                For Each ldnuevo In ldeliminados
                    ldnuevo.Insert(getConn, gettrn)

                Next

            Else
                Throw New Exception("El asiento de Recargo no está balanceado.")

            End If


        Next

    End Sub

    Public Sub ConfirmarLiquidacion(Optional lstPagoProv As List(Of pago_prov) = Nothing, Optional lstOrdenPagoRetencion As List(Of orden_pago_retencion) = Nothing, Optional fechaAcred As Date = Nothing, Optional usarCuentaMovimiento As Boolean = True)
        ' An omitted date arrives as Nothing, so payments and retentions are then dated today.
        If fechaAcred = Nothing Then
            fechaAcred = FechaHoy
        End If

        Dim lstmon As New List(Of moneda)
        ' The list of currencies to settle always starts with moneda(1); the other currencies are
        ' added from the payments and retentions.
        lstmon.Add(New moneda(1))


        With OrdenPago

            ' When either list is supplied, both order lists are replaced, and a missing one
            ' becomes empty; when neither is supplied, the existing lists keep only items without
            ' a process id.
            If Not lstPagoProv Is Nothing Or Not lstOrdenPagoRetencion Is Nothing Then


                If Not lstPagoProv Is Nothing Then
                    .lst_PagoProv = lstPagoProv
                Else
                    .lst_PagoProv = New List(Of pago_prov)
                End If

                If Not lstOrdenPagoRetencion Is Nothing Then
                    .lst_OrdenPagoRetencion = lstOrdenPagoRetencion
                Else
                    .lst_OrdenPagoRetencion = New List(Of orden_pago_retencion)
                End If
            Else
                .lst_PagoProv = .lst_PagoProv.FindAll(Function(x) x.proceso_id = 0)
                .lst_OrdenPagoRetencion = .lst_OrdenPagoRetencion.FindAll(Function(x) x.proceso_id = 0)

            End If

            ' The advance links are loaded from the database only when none are held yet, by
            ' payment ids and by order and retention id pairs.
            If lstPagoProvProceso.Count = 0 Then
                If .lst_OrdenPagoRetencion.Count > 0 Then
                    Me.lstOrdenPagoRetencion = .lst_OrdenPagoRetencion
                End If

                lstPagoProvProceso.AddRange(modEntities.pago_prov_proceso.FillListByPagoProvIds(
                            (From x In .lst_PagoProv Select x.id).ToList, getConn))

                lstPagoProvProceso.AddRange(modEntities.pago_prov_proceso.FillListByRetencionIds(
                        (From x In Me.lstOrdenPagoRetencion Select x.orden_pago_id).ToList,
                        (From x In Me.lstOrdenPagoRetencion Select x.retencion_id).ToList, getConn))

            End If

            'seteamos las fechas de acreditacion en pago prov
            For Each pagprov In OrdenPago.lst_PagoProv.FindAll(Function(x) x.proceso_id = 0)

                ' With usarCuentaMovimiento each payment gets its own "PAGO PROVEEDOR" process;
                ' otherwise it reuses the order's process id. The class field Proceso is left on
                ' the last process created.
                If usarCuentaMovimiento Then
                    Proceso = New proceso("PAGO PROVEEDOR", .nro_orden, .fechahora, "")
                    pagprov.proceso_id = Proceso.Insert(getConn, gettrn)

                Else
                    pagprov.proceso_id = .proceso_id

                End If


                pagprov.fecha = fechaAcred
                pagprov.Update(getConn, gettrn)

                lstmon.Add(pagprov.Forma_pago.Moneda)

                For Each pag_prov_pro In pagprov.lst_PagoProvProceso()
                    lstmon.Add(pag_prov_pro.APagarMoneda)
                Next

            Next

            'seteamos las fechas de acreditacion en las retenciones
            For Each oprent In Me.lstOrdenPagoRetencion.FindAll(Function(x) x.proceso_id = 0)

                If usarCuentaMovimiento Then
                    Proceso = New proceso("PAGO PROVEEDOR", .nro_orden, .fechahora, "")
                    oprent.proceso_id = Proceso.Insert(getConn, gettrn)
                Else
                    oprent.proceso_id = .proceso_id
                End If

                oprent.fecha = fechaAcred
                oprent.Update(getConn, gettrn)

                For Each pag_prov_pro In oprent.lst_PagoProvProceso()
                    lstmon.Add(pag_prov_pro.APagarMoneda)
                Next

            Next

            'registramos los movimientos en la cuenta de caja
            For Each monLiq In (From mon In lstmon Group By id = mon.id Into Group Select Group.First).ToList
                ContableLiquidacion(monLiq, False, usarCuentaMovimiento)
            Next

            .lst_PagoProv = Nothing
            .lst_OrdenPagoRetencion = Nothing

            lstPagoProvProceso = Nothing

            ' The order gets the confirmed timestamp only when no payment and no retention lacks a
            ' process id.
            If Not .lst_PagoProv.Exists(Function(x) x.proceso_id = 0) And Not .lst_OrdenPagoRetencion.Exists(Function(x) x.proceso_id = 0) Then
                .confirmado = FechaHora
                .Update(getConn, gettrn)

            End If

        End With

    End Sub


    Public Sub EliminarOrdenPagoProv(ByRef OrdenPago As orden_pago)
        Dim ls As New ClsPagosProveedores

        ls.OrdenPago = OrdenPago

        ls.EliminarOrdenPago()

    End Sub
    ''' <summary>
    ''' The annulment process is inserted first, so its id can be stored in the order's anulado
    ''' field after the settlement is removed.
    ''' </summary>
    Public Sub AnularOrdenDePago()

        Dim msg As String

        Dim pro As New proceso("ANULACION ORDEN PAGO", "")
        With pro
            .fecha_operacion = OrdenPago.fechahora
            .caja_operacion_id = 0
            .Insert(getConn, gettrn)
        End With

        ' Each order line is marked for update and cut from its journal entry before
        ' EliminarLiquidacion runs.
        For Each oplin In OrdenPago.lst_OrdenPagoLinea
            oplin.EstadoFila = "U"c
            oplin.libro_diario_id = 0
            oplin.libro_diario = Nothing
            oplin.Update(getConn, gettrn)
        Next

        Me.EliminarLiquidacion()

        OrdenPago.anulado = pro.id
        OrdenPago.Update(getConn, gettrn)


        ' The log message includes the order number and the supplier's business name, tied to the
        ' order's id.
        msg = "Anulacion de orden de pago nro: " & OrdenPago.nro_orden & " del Proveedor " & OrdenPago.Proveedor.razon_social
        Dim log As New log("ANULA ORDEN DE PAGO", "orden_pago", OrdenPago.id, msg)
        log.Insert(getConn, gettrn)

    End Sub

End Class
