' Matches supplier payments against open credit balances in lstLibroDiario, grouped by process,
' voucher, account, conciliado flag, reg_real flag and installment. Vincular walks those groups by
' earliest due date and creates pago_prov_proceso allocations, each capped by the group's and the
' process's unallocated balance. TomarNotasDeCreditoAFavor rebuilds the hidden lists
' _lstPagoProv_oculta and _lstPagoProvProc_oculta with provisional credit-note payments. Vincular
' counts those hidden lists as already allocated, and getSourceDeuda subtracts today's hidden
' allocations from each currency's debt. VincularPagoADedua rebuilds one payment's allocations
' through several Vincular calls.
Imports modEntities
Imports modFunciones

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    ''' <summary>
    ''' Summarises debt per base currency, conciliado flag and reg_real flag. The hidden-allocation
    ''' subtraction filters only by currency, so every flag group of a currency loses the same
    ''' amount. Example: credits 1000, hidden 200, pagado 300 give deuda 800 and saldo 500.
    ''' </summary>
    Public Function getSourceDeuda()
        Return (From ld In lstLibroDiario
                Group ld By ld.Moneda.v_Base_o_Moneda.id, ld.conciliado, ld.reg_real Into Group
                Select moneda_id = id, conciliado, reg_real, detalle = Group.First.Moneda.v_Base_o_Moneda.nombre,
                    deuda = Group.Sum(Function(x) x.v_ImporteAcreedor) - _lstPagoProvProc_oculta.FindAll(Function(x) x.Pago_prov.fecha = FechaHoy And x.Pago_prov.Forma_pago.operacion_conciliada = "SI" And x.Pago_prov.Forma_pago.Moneda.id = id).Sum(Function(x) x.apagar),
                    pagado = lstPagoProvProceso.FindAll(Function(x) x.Pago_prov.Forma_pago.operacion_conciliada = "SI" And x.Pago_prov.Forma_pago.Moneda.id = id And x.conciliado = conciliado And x.reg_real = reg_real).Sum(Function(x) x.apagar)
                Select moneda_id, conciliado, reg_real, detalle, deuda, pagado, saldo = deuda - pagado
                ).ToList
    End Function

    Public Sub TomarNotasDeCreditoAFavor()
        ' Clearing first stops repeated calls from piling up provisional payments that Vincular
        ' would then count twice.
        Call _lstPagoProv_oculta.Clear()
        Call _lstPagoProvProc_oculta.Clear()

        ' A positive net v_Importe marks a balance in the supplier's favour that can be offered
        ' against debt.
        For Each Item In (From ld In lstLibroDiario
                          Group ld By ld.proceso_id, ld.comprobante, ld.cuenta_id, ld.conciliado, ld.reg_real, ld.cuota Into Group
                          Where Group.Sum(Function(x) x.v_Importe) > 0
                          Order By Group.First.vencimiento).ToList

            Dim total = Item.Group.Sum(Function(x) x.v_Importe)

            If total > 0 Then
                PagoProv = New pago_prov
                With PagoProv
                    ' The provisional payment takes the currency of the group's first ledger line.
                    .Forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = "N\C Provisorio" And x.Moneda.id = Item.Group.First.moneda_id)
                    .forma_pago_id = .Forma_pago.id
                    .fecha = FechaHoy
                    .importe = 0
                    .conciliado = Item.conciliado
                End With
                Call _lstPagoProv_oculta.Add(PagoProv)

                ' Allocates the credit against debt groups in the same currency with the same
                ' flags, adding lines both to PagoProv and to the hidden list.
                Call Vincular(total, _lstPagoProvProc_oculta, PagoProv, Nothing, True, Item.conciliado, Item.reg_real)
                ' Offsets the allocations with a negative line on the credit note's own process.
                ' Example: 150 allocated gives a -150 line, so the note nets to zero in that
                ' currency.
                Dim totalAPagarMoneda = PagoProv.lst_PagoProvProceso.FindAll(Function(x) x.apagar_moneda_id = Item.Group.First.moneda_id).Sum(Function(x) x.apagar)
                If totalAPagarMoneda <> 0 Then
                    PagoProvProceso = New pago_prov_proceso
                    With PagoProvProceso
                        .importe = totalAPagarMoneda * -1
                        .apagar = .importe
                        .conciliado = Item.conciliado
                        .reg_real = Item.reg_real
                        .cuota = Item.cuota
                        .Pago_prov = PagoProv
                        .proceso_id = Item.proceso_id
                        .apagar_moneda_id = Item.Group.First.moneda_id
                    End With
                    Call PagoProv.lst_PagoProvProceso.Add(PagoProvProceso)
                    Call _lstPagoProvProc_oculta.Add(PagoProvProceso)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the amount left unallocated. pp or opr receives each new line, and lstPPP collects
    ''' it as well.
    ''' </summary>
    Private Function Vincular(imp As Decimal, lstPPP As List(Of pago_prov_proceso), Optional pp As pago_prov = Nothing, Optional opr As orden_pago_retencion = Nothing, Optional soloDeuda As Boolean = False, Optional conci As Boolean? = Nothing, Optional regreal As Boolean? = Nothing) As Decimal
        ' Three running remainders, one per pairing of reconciliation and real-record flags; each
        ' group kind consumes a different subset of them.
        Dim impLegal = imp, impConci = imp, impReg = imp

        Dim monLiq As moneda = Nothing
        If pp IsNot Nothing Then monLiq = pp.Forma_pago.Moneda
        ' A retention order always sets the liquidation currency to New moneda(1), replacing any
        ' currency taken from pp.
        If opr IsNot Nothing Then monLiq = New moneda(1)

        For Each X In (From ld In lstLibroDiario
                       Where ld.Moneda.v_Base_o_Moneda.id = monLiq.id
                       Where ld.conciliado = conci And ld.reg_real = regreal
                       Group ld By ld.proceso_id, ld.comprobante, ld.cuenta_id, ld.conciliado, ld.reg_real, ld.cuota Into Group
                       Where Group.Sum(Function(Y) Y.v_ImporteAcreedor) > 0
                       Order By Group.First.vencimiento).ToList


            ' The process/installment total covers every group in the liquidation currency;
            ' totalAsignado covers both visible and hidden allocations.
            Dim total = lstLibroDiario.FindAll(Function(Y) Y.proceso_id = X.proceso_id And Y.cuota = X.cuota).Sum(Function(Y) If(Y.Moneda.v_Base_o_Moneda.id = monLiq.id, Y.v_ImporteAcreedor, 0D))
            Dim totalAsignado = (lstPagoProvProceso.Union(_lstPagoProvProc_oculta)).ToList.FindAll(Function(Y) Y.proceso_id = X.proceso_id And Y.cuota = X.cuota).Sum(Function(Y) Y.apagar)

            If total > totalAsignado Then
                Dim disponible = X.Group.Sum(Function(Y) Y.v_ImporteAcreedor) - (lstPagoProvProceso.Union(_lstPagoProvProc_oculta)).ToList.FindAll(Function(Y) Y.proceso_id = X.proceso_id And Y.cuota = X.cuota And Y.Pago_prov.Forma_pago.Moneda.id = monLiq.id).Sum(Function(Y) Y.apagar)

                ' Available amount for this group: its credit minus allocations already made in
                ' the same currency.
                disponible = X.Group.Sum(Function(Y) Y.v_ImporteAcreedor)
                Dim asignado = (lstPagoProvProceso.Union(_lstPagoProvProc_oculta)).ToList.FindAll(Function(Y) Y.proceso_id = X.proceso_id And Y.cuota = X.cuota And Y.Pago_prov.Forma_pago.Moneda.id = monLiq.id).Sum(Function(Y) Y.apagar)
                disponible = disponible - asignado

                If disponible > 0 Then
                    ' Cap by what the whole process/installment still owes. Example: group 400
                    ' available, process 600 less 350 assigned leaves 250, so 250 is used.
                    If disponible > total - totalAsignado Then disponible = total - totalAsignado

                    PagoProvProceso = New pago_prov_proceso

                    With PagoProvProceso
                        ' Reconciled real groups consume all three remainders, real unreconciled
                        ' groups consume two, and any other group consumes only impLegal.
                        If X.reg_real And X.conciliado Then
                            .importe = IIf(impConci > disponible, disponible, impConci)
                            impConci -= .importe
                            impLegal -= .importe
                            impReg -= .importe
                        ElseIf X.reg_real And Not X.conciliado Then
                            .importe = IIf(impReg > disponible, disponible, impReg)
                            impConci -= .importe
                            impReg -= .importe
                        Else
                            .importe = IIf(impLegal > disponible, disponible, impLegal)
                            impLegal -= .importe
                        End If
                        .apagar = .importe
                        .conciliado = X.conciliado
                        .reg_real = X.reg_real
                        .cuota = X.cuota
                        .Pago_prov = pp
                        .OrdenPagoRetencion = opr
                        .proceso_id = X.proceso_id
                        .apagar_moneda_id = X.Group.First.moneda_id
                    End With

                    ' Zero-amount lines are dropped, so neither the owners nor lstPPP receive
                    ' them.
                    If PagoProvProceso.importe <> 0 Then
                        If pp IsNot Nothing Then pp.lst_PagoProvProceso.Add(PagoProvProceso)
                        If opr IsNot Nothing Then opr.lst_PagoProvProceso.Add(PagoProvProceso)
                        lstPPP.Add(PagoProvProceso)
                    End If

                    ' Stops only once all three remainders are used up.
                    If impLegal <= 0 And impConci <= 0 And impReg <= 0 Then Exit For
                End If
            End If
        Next

        Dim imp2 As Decimal
        ' The returned remainder depends on the flags. A Nothing flag makes the condition fail,
        ' falling through to impReg.
        If conci And Not regreal Then
            imp2 = impLegal
        ElseIf conci And regreal Then
            imp2 = impConci
        Else
            imp2 = impReg
        End If

        Return imp2
    End Function

    ''' <summary>
    ''' Clearing first lets the payment's allocations be rebuilt from scratch each time.
    ''' </summary>
    Public Sub VincularPagoADedua(pp As pago_prov)
        pp.lst_PagoProvProceso.Clear()
        Dim conci As Boolean?

        ' Reconciliation comes from the form of payment, and for third-party cheques from the
        ' cheque itself; otherwise conci stays Nothing and the Else branch runs.
        If pp.Forma_pago.operacion_conciliada = "NO" Then
            conci = False
        ElseIf pp.Forma_pago.operacion_conciliada = "SI" Then
            conci = True
        Else
            If pp.Forma_pago.tipo.ToUpper = "CHEQUE TERCERO" Or pp.Forma_pago.tipo.ToUpper = "E-CHEQ CHEQUE TERCERO" Then
                conci = pp.ChequeMovimiento.Cheque.vConciliado
            End If
        End If

        If conci Then
            Dim imp = Vincular(pp.importe, lstPagoProvProceso, pp, , False, True, False)
            Dim imp2 = Vincular(pp.importe - imp, lstPagoProvProceso, pp, , False, False, Nothing)
            ' Uses the smaller of the two remainders, falling back to imp when imp2 is zero.
            Dim imp3 = IIf(imp < imp2 OrElse imp2 = 0, imp, imp2)
            Call Vincular(imp3, lstPagoProvProceso, pp, , False, True, True)
        Else
            Call Vincular(pp.importe, lstPagoProvProceso, pp, , False, conci)
        End If

    End Sub

End Class
