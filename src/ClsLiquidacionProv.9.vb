' Builds journal lines for a supplier payment order in a target currency M and appends them to a
' list the caller supplies. AsentarPagos walks each payment of OrdenPago and picks the ledger
' account and due date from its payment form: cheque, bank transfer, advance or card.
' AsentarRetenciones does the same for the order's withholdings. Both methods run in one of two
' modes. When quedaPendiente is set or usarCuentaMovimiento is off, lines post against the payment
' accounts and may be offset on a supplier movement account. Otherwise lines are built from each
' item's real process rows against that movement account, and CompraYUsaMonedaExtranjera adds
' exchange lines when the currencies differ.
Partial Public Class ClsLiquidacionProv
    Inherits modEntities.ClsMain

#Region "Metodos"
#Region "PagoProveedor"
    ''' <summary>
    ''' LstDiario is ByRef but is only added to, never replaced. Throws when an advance exceeds the
    ''' supplier's open advances, or when no movement account matches the currency.
    ''' </summary>
    Protected Sub AsentarPagos(M As modEntities.moneda, ByRef LstDiario As List(Of modEntities.libro_diario),
                                  Optional quedaPendiente As Boolean = False,
                                  Optional usarCuentaMovimiento As Boolean = True)
        Dim D As New modEntities.libro_diario
        Dim NroCuenta As Integer = 0
        Dim Importe As Decimal = 0
        Dim Vencimiento As DateTime = OrdenPago.confirmado
        For Each PagoProv As modEntities.pago_prov In OrdenPago.lst_PagoProv
            ' The due date starts as the payment date and is replaced by the cheque, transfer or
            ' card date where one applies.
            Vencimiento = PagoProv.fecha
            NroCuenta = PagoProv.Forma_pago.cuenta_id
            Dim lstLdGP As New List(Of modEntities.libro_diario)
            ' The third-party id on the lines defaults to the supplier's entity; card payments
            ' replace it with the card's bank branch id.
            Dim BancoId As Integer = OrdenPago.Proveedor.entidad_id
            ' Only one branch applies per payment, tested in this order: cheque, bank transfer,
            ' advance, card. Any other form keeps the payment form's account and the payment date.
            If PagoProv.Forma_pago.tipo.Contains("CHEQUE") Then
                Vencimiento = PagoProv.ChequeMovimiento.Cheque.vencimiento
                If PagoProv.ChequeMovimiento.Cheque.pertenece = "PROPIO" Then
                    NroCuenta = PagoProv.ChequeMovimiento.Cheque.Banco_Sucursal_Cuenta.cuenta_id
                Else
                    'Utiliza la cuenta de proveedores de la forma de pago
                    NroCuenta = PagoProv.Forma_pago.cuenta_id
                End If
            ElseIf PagoProv.Pago_prov_cuenta.banco_sucursal_cuenta_id > 0 Then
                Vencimiento = PagoProv.Pago_prov_cuenta.fechahora
                NroCuenta = PagoProv.Pago_prov_cuenta.Banco_sucursal_cuenta.cuenta_id
            ElseIf PagoProv.Forma_pago.tipo = "ANTICIPO" Then
                ' An advance already linked to a ledger entry skips the lookup. lstLdGP then stays
                ' empty, and the posting below copies that existing entry instead.
                If PagoProv.libro_diario_id = 0 Then
                    Dim lstCtaAnticipoPago As New List(Of Integer)
                    lstCtaAnticipoPago.Add(PagoProv.Forma_pago.cuenta_id)
                    ' Loads the supplier's ledger entries on the advance account; their v_Importe
                    ' is treated as the amount still available to apply.
                    lstLdGP = modEntities.libro_diario.FillListGenerico(getConn, lstCtaAnticipoPago, Nothing, Nothing, OrdenPago.Proveedor.entidad_id, 0, Nothing, Nothing, True, True, False, True, Nothing, "", False, False, False, Nothing)
                    ' Only what is left of the supplier's advances can be applied.
                    If lstLdGP.Sum(Function(x) x.v_Importe) < PagoProv.importe Then Throw New Exception("El proveedor no tiene anticipos disponibles por " & PagoProv.importe.ToString("N2") & ".")
                End If
            ElseIf PagoProv.PagoProvTarjeta.tarjeta_plastico_id > 0 Then
                NroCuenta = PagoProv.PagoProvTarjeta.TarjetaPlastico.BancoSucursalCuenta.cuenta_id
            End If
            ' Pending or direct mode posts against the payment's own account. The Else branch
            ' posts one line per process-row group on the movement account.
            If quedaPendiente Or usarCuentaMovimiento = False Then
                Dim Conciliado As Boolean
                ' The reconciled state comes from the point of sale when the order has one,
                ' otherwise from whether any process row of the payment is reconciled.
                If OrdenPago.pto_vta_id > 0 Then
                    Conciliado = OrdenPago.PtoVta.conciliado
                Else
                    Conciliado = PagoProv.lst_PagoProvProceso.Exists(Function(x) x.conciliado)
                End If
                ' A payment whose currency base differs from M is posted only when M is id 1;
                ' otherwise it adds no lines in this mode.
                If PagoProv.Forma_pago.Moneda.TienenMismaBase(M) Or M.id = 1 Then
                    ' Different bases convert through pesos: the payment currency's Cotizar gives
                    ' pesos and M.CotizarDePeso turns them into M. IIf evaluates both arguments,
                    ' so the conversion runs even when its result is not used.
                    Importe = IIf(PagoProv.Forma_pago.Moneda.TienenMismaBase(M), PagoProv.importe, M.CotizarDePeso(PagoProv.Forma_pago.Moneda.Cotizar(PagoProv.importe)))
                    If lstLdGP.Count = 0 Then
                        Dim Cuotas As Integer = 1
                        Dim ImporteCompensado As Decimal = Importe
                        Dim vImporteCuota As Decimal = 0
                        ' Cards split into installments. The first line carries the first
                        ' installment plus the discount, later ones carry vImporteCuota, and the
                        ' discount lines below post the discount separately.
                        If PagoProv.PagoProvTarjeta.tarjeta_plastico_id > 0 Then
                            Cuotas = PagoProv.PagoProvTarjeta.cuotas
                            ImporteCompensado = PagoProv.PagoProvTarjeta.vImportePrimeraCuota + PagoProv.PagoProvTarjeta.vImporteDescuento
                            vImporteCuota = PagoProv.PagoProvTarjeta.vImporteCuota
                            Vencimiento = PagoProv.PagoProvTarjeta.vencimiento
                            BancoId = PagoProv.PagoProvTarjeta.TarjetaPlastico.BancoSucursalCuenta.banco_sucursal_id
                        End If
                        ' For 3 installments the lines fall due in month m, m+1 and m+2, numbered
                        ' 1 to 3 of 3. Payments other than cards run once with the full Importe.
                        For c = 1 To Cuotas
                            Dim ImporteDeLaCuota As Decimal = vImporteCuota
                            If c = 1 Then ImporteDeLaCuota = ImporteCompensado
                            If PagoProv.libro_diario_id = 0 Then
                                D = New modEntities.libro_diario(NroCuenta, 0, ImporteDeLaCuota, Conciliado, Vencimiento.AddMonths(c - 1), OrdenPago.proceso_id, BancoId, M.id, True, OrdenPago.nro_orden, c, Cuotas)
                            Else
                                ' An already-posted payment reuses the account, reconciliation,
                                ' due date and numbering of its existing entry; only the amount
                                ' comes from this posting.
                                D = New modEntities.libro_diario(PagoProv.LibroDiario.cuenta_id, 0, ImporteDeLaCuota, PagoProv.LibroDiario.conciliado, PagoProv.LibroDiario.vencimiento, OrdenPago.proceso_id, BancoId, M.id, PagoProv.LibroDiario.reg_real, PagoProv.LibroDiario.comprobante, PagoProv.LibroDiario.cuota, PagoProv.LibroDiario.cuotas)
                                D.sucursal_id = PagoProv.LibroDiario.sucursal_id
                            End If
                            D.setAdicional(modEntities.libro_diario.vNombreAdicPagoProvID, PagoProv.id)
                            LstDiario.Add(D)
                            ' Links the cheque movement to a peso line only while its entry still
                            ' has a zero amount, so an existing link is left untouched.
                            If PagoProv.ChequeMovimiento.Cheque.id > 0 And M.id = 1 AndAlso PagoProv.ChequeMovimiento.LibroDiario.v_Importe = 0 Then PagoProv.ChequeMovimiento.LibroDiario = D
                        Next
                        ' The discount posts in the second amount position on the card account,
                        ' opposite the installments, and in the third position on the card
                        ' service's account.
                        If PagoProv.PagoProvTarjeta.id > 0 AndAlso PagoProv.PagoProvTarjeta.descuento <> 0 Then
                            Dim mImporteDescuento As Decimal = PagoProv.PagoProvTarjeta.vImporteDescuento
                            D = New modEntities.libro_diario(NroCuenta, mImporteDescuento, 0, Conciliado, Vencimiento, OrdenPago.proceso_id, BancoId, M.id, True, OrdenPago.nro_orden, 1, Cuotas)
                            D.setAdicional(modEntities.libro_diario.vNombreAdicPagoProvID, PagoProv.id)
                            LstDiario.Add(D)
                            D = New modEntities.libro_diario(PagoProv.PagoProvTarjeta.Servicio.cuenta_id, 0, mImporteDescuento, Conciliado, Vencimiento, OrdenPago.proceso_id, BancoId, M.id, True, OrdenPago.nro_orden, 1, Cuotas)
                            D.setAdicional(modEntities.libro_diario.vNombreAdicPagoProvID, PagoProv.id)
                            LstDiario.Add(D)
                        End If
                    Else
                        Dim mImporte As Decimal = Importe
                        Dim vImporte As Decimal = mImporte
                        ' Advances are consumed newest due date first, and each entry gives up to
                        ' its open amount. For example, applying 150 to entries of 100 (newer) and
                        ' 80 takes 100, then 50, and stops. ld.haber is raised by the amount
                        ' taken, so the in-memory entry reflects the use.
                        For Each ld As modEntities.libro_diario In lstLdGP.OrderByDescending(Function(x) x.vencimiento).ToList
                            If ld.v_Importe > 0 Then
                                If vImporte >= ld.v_Importe Then
                                    mImporte = ld.v_Importe
                                Else
                                    mImporte = vImporte
                                End If
                                vImporte -= mImporte
                                D = New modEntities.libro_diario(NroCuenta, 0, mImporte, ld.conciliado, ld.vencimiento, OrdenPago.proceso_id, BancoId, M.id, ld.reg_real, ld.comprobante, ld.cuota, ld.cuotas)
                                D.setAdicional(modEntities.libro_diario.vNombreAdicPagoProvID, PagoProv.id)
                                LstDiario.Add(D)
                                ld.haber += mImporte
                                If vImporte <= 0 Then Exit For
                            End If
                        Next
                    End If
                    ' The movement account must share M's currency base. The whole Importe goes in
                    ' the second amount position, opposite the payment lines, with no installment
                    ' numbering.
                    If usarCuentaMovimiento Then
                        Dim Cmd As modEntities.cuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(X) X.madre_id = CuentaMadreMovimientoProv.id And X.Moneda.TienenMismaBase(M))
                        If Cmd Is Nothing Then Throw New Exception("No se encontró una cuenta de movimiento para la moneda " & PagoProv.Forma_pago.Moneda.Moneda_Base.nombre & ".")
                        NroCuenta = Cmd.id
                        D = New modEntities.libro_diario(NroCuenta, Importe, 0, Conciliado, Vencimiento, OrdenPago.proceso_id, OrdenPago.Proveedor.entidad_id, M.id, True, OrdenPago.nro_orden, 0, 0)
                        D.setAdicional(modEntities.libro_diario.vNombreAdicPagoProvID, PagoProv.id)
                        LstDiario.Add(D)
                    End If
                End If
            Else
                ' In this mode the movement account follows the payment form's currency rather
                ' than M.
                Dim Cmd As modEntities.cuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(X) X.madre_id = CuentaMadreMovimientoProv.id And X.Moneda.TienenMismaBase(PagoProv.Forma_pago.Moneda))
                If Cmd Is Nothing Then Throw New Exception("No se encontró una cuenta de movimiento para la moneda " & PagoProv.Forma_pago.Moneda.Moneda_Base.nombre & ".")
                NroCuenta = Cmd.id
                ' Real process rows are grouped by reconciled state (reg_real is always true after
                ' the filter), and their importe, apagar and v_APagarPeso are summed. Reconciled
                ' groups come first, and each group gets one line.
                For Each ltrd In (From Jtrd In PagoProv.lst_PagoProvProceso Where Jtrd.reg_real).GroupBy(Function(p) New With {Key p.reg_real, Key p.conciliado}, Function(a, b) New With {a.reg_real, a.conciliado, .Group = b, .importe = b.Sum(Function(p) p.importe), .apagar = b.Sum(Function(p) p.apagar), .v_APagarPeso = b.Sum(Function(p) p.v_APagarPeso)}).Select(Function(a) New With {.First = a.Group.First, a.importe, a.apagar, a.v_APagarPeso, a.Group}).OrderByDescending(Function(a) a.First.conciliado).ThenByDescending(Function(a) a.First.reg_real).ToList
                    ' The amount depends on currency: a base matching M uses importe; otherwise
                    ' pesos use v_APagarPeso and other currencies use apagar.
                    If M.id = 1 Then
                        If PagoProv.Forma_pago.Moneda.TienenMismaBase(M) Then
                            Importe = ltrd.importe
                        Else
                            Importe = ltrd.v_APagarPeso
                        End If
                    Else
                        If PagoProv.Forma_pago.Moneda.TienenMismaBase(M) Then
                            Importe = ltrd.importe
                        Else
                            Importe = ltrd.apagar
                        End If
                    End If
                    ' When the payment is in M's base but the rows owe another currency, exchange
                    ' lines are added at the rate importe / apagar; for example, 1000 paid against
                    ' 10 owed gives 100. The apagar check keeps that division from running on
                    ' zero.
                    If PagoProv.Forma_pago.Moneda.TienenMismaBase(M) And Not PagoProv.Forma_pago.Moneda.TienenMismaBase(ltrd.First.APagarMoneda) And ltrd.apagar <> 0 Then
                        ' Proceso is overwritten with each such payment's process right before the
                        ' exchange lines are built, so after the loop it holds the last one.
                        Proceso = PagoProv.Proceso
                        CompraYUsaMonedaExtranjera(Importe, ltrd.importe / ltrd.apagar, ltrd.First, M, LstDiario)
                    End If
                    ' This constructor form also takes the session's branch id.
                    D = New modEntities.libro_diario(NroCuenta, 0, Importe, ltrd.First.conciliado, Vencimiento, PagoProv.proceso_id, OrdenPago.Proveedor.entidad_id, M.id, modEntities.ClsVariablesSesion.Instancia.Sucursal.id, ltrd.First.reg_real, OrdenPago.nro_orden, 0, 0)
                    D.setAdicional(modEntities.libro_diario.vNombreAdicPagoProvID, PagoProv.id)
                    LstDiario.Add(D)
                    ' Here cheque linking also requires that the movement has no stored ledger id.
                    If PagoProv.ChequeMovimiento.Cheque.id > 0 And M.id = 1 And PagoProv.ChequeMovimiento.libro_diario_id = 0 AndAlso PagoProv.ChequeMovimiento.LibroDiario.v_Importe = 0 Then PagoProv.ChequeMovimiento.LibroDiario = D
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the same two modes as AsentarPagos, applied to the order's withholdings. The movement
    ''' account is the first one with a peso base, and First throws if none exists.
    ''' </summary>
    Protected Sub AsentarRetenciones(M As modEntities.moneda, ByRef LstDiario As List(Of modEntities.libro_diario),
                                  Optional quedaPendiente As Boolean = False,
                                  Optional usarCuentaMovimiento As Boolean = True)
        Dim D As New modEntities.libro_diario
        Dim Importe As Decimal = 0
        Dim NroCuenta As Integer = 0
        For Each OPR In OrdenPago.lst_OrdenPagoRetencion
            If quedaPendiente Or Not usarCuentaMovimiento Then
                ' In pending or direct mode, withholdings post only when M is id 1; other
                ' currencies add nothing here.
                If M.id = 1 Then
                    NroCuenta = OPR.Retencion.cuenta_id
                    ' The withheld amount posts on the retention's account, always marked
                    ' reconciled and dated on the withholding.
                    D = New modEntities.libro_diario(NroCuenta, 0, OPR.importe_retenido, True, OPR.fecha, OrdenPago.proceso_id, OrdenPago.Proveedor.entidad_id, M.id, True, OrdenPago.nro_orden, 0, 0)
                    LstDiario.Add(D)
                    If usarCuentaMovimiento Then
                        NroCuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreMovimientoProv.id And c.Moneda.TienenMismaBase(New modEntities.moneda(1))).ToList.First.id
                        D = New modEntities.libro_diario(NroCuenta, OPR.importe_retenido, 0, True, OPR.fecha, OrdenPago.proceso_id, OrdenPago.Proveedor.entidad_id, M.id, True, OrdenPago.nro_orden, 0, 0)
                        LstDiario.Add(D)
                    End If
                End If
            Else
                ' The peso-base movement account is looked up once per withholding.
                NroCuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreMovimientoProv.id And c.Moneda.TienenMismaBase(New modEntities.moneda(1))).ToList.First.id
                For Each OPRTRD In OPR.lst_PagoProvProceso.Where(Function(x) x.reg_real).ToList
                    If M.id = 1 Then
                        ' Both branches post importe; only a foreign owed currency also adds
                        ' exchange lines at the rate importe / apagar.
                        If M.TienenMismaBase(OPRTRD.APagarMoneda) Then
                            Importe = OPRTRD.importe
                        Else
                            Importe = OPRTRD.importe
                            Proceso = OrdenPago.Proceso
                            CompraYUsaMonedaExtranjera(OPRTRD.importe, OPRTRD.importe / OPRTRD.apagar, OPRTRD, M, LstDiario)
                        End If
                    Else
                        ' For a non-peso M, the line carries the amount in the owed currency.
                        Importe = OPRTRD.apagar
                    End If
                    D = New modEntities.libro_diario(NroCuenta, 0, Importe, OPRTRD.conciliado, OPR.fecha, OPR.proceso_id, OrdenPago.Proveedor.entidad_id, M.id, modEntities.ClsVariablesSesion.Instancia.Sucursal.id, OPRTRD.reg_real, OrdenPago.nro_orden, 0, 0)
                    LstDiario.Add(D)
                Next
            End If
        Next
    End Sub
#End Region
#End Region
End Class
