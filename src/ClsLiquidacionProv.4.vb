' Works out how much is owed to a supplier and spreads payment amounts over the supplier's journal
' debts, taking the oldest due date first. Vincular is the shared allocator: it walks the debt
' groups in lstLibroDiario and creates pago_prov_proceso entries, attaching them to a pago_prov or
' orden_pago_retencion. TomarNotasDeCreditoAFavor uses it to apply credit notes through pago_prov
' objects held in the hidden lists _lstPagoProv_oculta and _lstPagoProvProc_oculta. getSourceDeuda
' then subtracts those hidden applications from the debt, so it should run after
' TomarNotasDeCreditoAFavor.
Imports modEntities

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

#Region "Funciones"

    ''' <summary>
    ''' Returns one row per currency, conciliado and reg_real combination, with debt, paid and
    ''' balance amounts.
    ''' </summary>
    Public Function getSourceDeuda()


        ' deuda is the creditor total less what the hidden credit-note entries already cover;
        ' pagado comes from the visible payment entries. For example, creditor 1000 with hidden
        ' 200 gives deuda 800, and pagado 300 then leaves saldo 500.
        Dim lstDeuda = (From ld In Me.lstLibroDiario
       Group By ld.Moneda.v_Base_o_Moneda.id, ld.conciliado, ld.reg_real
       Into Group
                        Select moneda_id = id, conciliado, reg_real,
                               detalle = Group.First.Moneda.v_Base_o_Moneda.nombre,
                                        deuda = (From x In Group Select x.v_ImporteAcreedor).Sum - _lstPagoProvProc_oculta.FindAll(Function(x) x.apagar_moneda_id = id AndAlso x.conciliado = conciliado AndAlso x.reg_real = reg_real).Sum(Function(x) x.apagar),
                                        pagado = Me.lstPagoProvProceso.FindAll(Function(x) x.apagar_moneda_id = id AndAlso x.conciliado = conciliado AndAlso x.reg_real = reg_real).Sum(Function(x) x.apagar))

        ' saldo is derived here and not in the grouping query.
        Return (From liq In lstDeuda Select liq.moneda_id, liq.conciliado, liq.reg_real, liq.detalle, liq.deuda, liq.pagado, saldo = liq.deuda - liq.pagado).ToList

    End Function

    ''' <summary>
    ''' Rebuilds the hidden credit-note applications from scratch each time it is called.
    ''' </summary>
    Public Sub TomarNotasDeCreditoAFavor()

        ' Clearing both lists first stops earlier runs from counting twice as paid inside Vincular
        ' and getSourceDeuda.
        _lstPagoProv_oculta.Clear()
        _lstPagoProvProc_oculta.Clear()

        ' Journal groups whose v_Importe sums to a positive amount are credits in the supplier's
        ' favour, ordered by the due date of each group's first line.
        Dim lst_cmp = (From ld In lstLibroDiario
                                    Group By ld.proceso_id, ld.comprobante, ld.cuenta_id, ld.conciliado, ld.reg_real, ld.cuota
                                      Into Group
                                    Where (From x In Group Select x.v_Importe).Sum > 0
                                    Order By Group.First.vencimiento).ToList

        For Each prov In lst_cmp

            Dim imp = (From x In prov.Group Select x.v_Importe).Sum

            'creo un nuevo pago
            If (imp > 0) Then

                ' Each credit gets its own zero-amount pago_prov that uses payment form id 4, so
                ' the credit moves money only through its linked entries.
                Me.PagoProv = New pago_prov
                With Me.PagoProv
                    .Forma_pago = modEntities.ClsEnumerados.Instancia.Formas_Pago.Find(
                                                        Function(x) x.id = 4)
                    .forma_pago_id = Me.PagoProv.Forma_pago.id
                    .fecha = modEntities.ClsMain.FechaHoy
                    .importe = 0
                    .conciliado = prov.conciliado
                End With

                ' The pago_prov goes into the hidden list before Vincular runs, so its entries
                ' count as already paid for later credits.
                _lstPagoProv_oculta.Add(Me.PagoProv)

                ' The credit is spread only over debts with the same conciliado and reg_real flags
                ' as the credit itself.
                Me.Vincular(imp, Me._lstPagoProvProc_oculta, Me.PagoProv, Nothing, True, prov.conciliado, prov.reg_real)

                ' These are the entries Vincular linked to the credit's own process and
                ' instalment.
                Dim lstppp = Me.PagoProv.lst_PagoProvProceso.FindAll(Function(x) x.cuota = prov.cuota AndAlso x.proceso_id = prov.proceso_id)

                Dim imp_ppp = (From x In lstppp Select x.apagar).Sum

                ' When something landed on the credit's own document, a negative entry of the same
                ' size is added so that the pago_prov nets to zero for that process and
                ' instalment.
                If imp_ppp <> 0 Then

                    Me.PagoProvProceso = New pago_prov_proceso

                    With Me.PagoProvProceso
                        .importe = imp_ppp * (-1)
                        .apagar = .importe
                        .conciliado = prov.conciliado
                        .reg_real = prov.reg_real
                        .cuota = prov.cuota
                        .Pago_prov = Me.PagoProv
                        .proceso_id = prov.proceso_id
                        .apagar_moneda_id = prov.Group.First.moneda_id
                    End With

                    Me.PagoProv.lst_PagoProvProceso.Add(Me.PagoProvProceso)
                    _lstPagoProvProc_oculta.Add(Me.PagoProvProceso)

                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Spreads imp over open debts in due-date order and returns what is left of the balance that
    ''' the conci and regreal flags select.
    ''' </summary>
    Private Function Vincular(imp As Decimal, lstPPP As List(Of pago_prov_proceso),
                                   Optional ByVal pp As pago_prov = Nothing,
                                   Optional ByVal opr As orden_pago_retencion = Nothing,
                                   Optional ByVal soloDeuda As Boolean = False,
                                   Optional ByVal conci As Boolean? = Nothing,
                                   Optional ByVal regreal As Boolean? = Nothing) As Decimal

        ' There are three running balances because each debt class draws on a different set of
        ' them.
        Dim _imp_vinventario As Decimal = imp
        Dim _imp_conciliado As Decimal = imp
        Dim _imp_noconciliado As Decimal = imp
        Dim moneda_forma_pago As moneda = Nothing

        If pp IsNot Nothing Then
            moneda_forma_pago = pp.Forma_pago.Moneda
        End If

        If opr IsNot Nothing Then
            moneda_forma_pago = New moneda(1)
        End If

        'busco las deudas de menor a mayor de acuerdo al vto.
        Dim lst_cmp = (From ld In Me.lstLibroDiario
                                    Where (conci Is Nothing OrElse ld.conciliado = conci) AndAlso (regreal Is Nothing OrElse ld.reg_real = regreal)
                                    Group By ld.proceso_id, ld.comprobante, ld.cuenta_id, ld.conciliado, ld.reg_real, ld.cuota
                                        Into Group
                                    Where (From x In Group Select x.v_ImporteAcreedor).Sum > 0
                                    Order By Group.First.vencimiento).ToList

        ' Groups already fully covered are skipped through the imp_lbd and imp_ppp comparison.
        For Each prov In lst_cmp

            ' Counts what is already applied to this process and instalment, in both the visible
            ' and the hidden entry lists.
            Dim imp_ppp = (From x In Me.lstPagoProvProceso.Union(Me._lstPagoProvProc_oculta).ToList _
                            .FindAll(Function(x) x.cuota = prov.cuota AndAlso
                                                                                x.proceso_id = prov.proceso_id)
                            Select x.apagar).Sum

            ' imp_lbd sums every journal line for the process and instalment, across vouchers and
            ' accounts, not only the current group.
            Dim imp_lbd = (From x In Me.lstLibroDiario.FindAll(Function(x) x.cuota = prov.cuota AndAlso
                                                                            x.proceso_id = prov.proceso_id)
                            Select x.v_ImporteAcreedor).Sum

            If imp_lbd > imp_ppp Then

                    'deuda
                    Dim deuda_prov = (From x In prov.Group Select x.v_ImporteAcreedor).Sum

                    Dim pagado_prov = (From x In Me.lstPagoProvProceso.Union(Me._lstPagoProvProc_oculta).ToList _
                                    .FindAll(Function(x) x.cuota = prov.cuota AndAlso
                                                              x.proceso_id = prov.proceso_id)
                                    Select x.apagar).Sum

                    ' The amount still to link is the group's creditor total minus what is already
                    ' applied.
                    Dim porVincular_prov As Decimal = deuda_prov - pagado_prov

                    porVincular_prov = (From x In prov.Group Select x.v_ImporteAcreedor).Sum
                    porVincular_prov = porVincular_prov - (From x In Me.lstPagoProvProceso.Union(Me._lstPagoProvProc_oculta).ToList _
                            .FindAll(Function(x) x.cuota = prov.cuota AndAlso
                                                              x.proceso_id = prov.proceso_id)
                                    Select x.apagar).Sum

                    If porVincular_prov > 0 Then

                        ' The amount is capped at what is open for the whole process and
                        ' instalment. For example, a group with 400 open when only 250 remains
                        ' gives 250.
                        If porVincular_prov > imp_lbd - imp_ppp Then
                            porVincular_prov = imp_lbd - imp_ppp
                        End If

                        Me.PagoProvProceso = New pago_prov_proceso

                        With Me.PagoProvProceso
                            ' A real and conciliated debt uses the conciliado balance and reduces
                            ' all three. Example: imp 500 and a 300 debt give an importe of 300,
                            ' leaving each balance at 200.
                            If (prov.reg_real And prov.conciliado) Then

                                .importe = IIf(_imp_conciliado > porVincular_prov, porVincular_prov, _imp_conciliado)

                                _imp_conciliado -= .importe
                                _imp_vinventario -= .importe
                                _imp_noconciliado -= .importe

                            ElseIf prov.reg_real And Not prov.conciliado Then
                                ' A real debt that is not conciliated uses the noconciliado
                                ' balance and also reduces the conciliado one.
                                .importe = IIf(_imp_noconciliado > porVincular_prov, porVincular_prov, _imp_noconciliado)
                                _imp_conciliado -= .importe
                                _imp_noconciliado -= .importe

                            Else
                                ' Any other debt draws only on the vinventario balance.
                                .importe = IIf(_imp_vinventario > porVincular_prov, porVincular_prov, _imp_vinventario)
                                _imp_vinventario -= .importe
                            End If

                            .apagar = .importe
                            .conciliado = prov.conciliado
                            .reg_real = prov.reg_real
                            .cuota = prov.cuota
                            .Pago_prov = pp
                            .OrdenPagoRetencion = opr
                            .proceso_id = prov.proceso_id
                            .cuenta_id = prov.cuenta_id
                            .apagar_moneda_id = prov.Group.First.moneda_id
                        End With

                        ' Entries with a zero importe are dropped, so exhausted balances create no
                        ' records.
                        If PagoProvProceso.importe <> 0 Then
                            If pp IsNot Nothing Then
                                pp.lst_PagoProvProceso.Add(Me.PagoProvProceso)
                            End If

                            If opr IsNot Nothing Then
                                opr.lst_PagoProvProceso.Add(Me.PagoProvProceso)
                            End If

                            ' lstPPP gets every entry, even when no pp or opr is given.
                            lstPPP.Add(Me.PagoProvProceso)
                        End If

                        ' The loop stops early only when all three balances are used up. Any one
                        ' balance that is still positive keeps the search going.
                        If _imp_vinventario <= 0 And _imp_conciliado <= 0 And _imp_noconciliado <= 0 Then Exit For
                    End If
                End If

            Next

        ' When conci is True, the result is the vinventario balance if regreal is False and the
        ' conciliado balance if regreal is True. In the other cases it is the noconciliado
        ' balance.
        Return If(conci And Not regreal,
                  _imp_vinventario,
                  If(conci And regreal, _imp_conciliado, _imp_noconciliado))

    End Function

#End Region


End Class
