' Builds the accounting ledger entries (libro_diario) for the current OrdenPago's payments and
' retentions and appends them to the caller's list without saving anything here. Both methods pick
' one of two modes from their flags. In the pending or no-movement mode, the payment or retention
' accounts are posted, with the provider movement account only as an offset. Otherwise only the
' provider movement account is posted, split by the payment processes' reg_real/conciliado groups.
' Both read the shared OrdenPago and CuentaMadreMovimientoProv, and before calling
' CompraYUsaMonedaExtranjera for a currency mismatch they first assign the shared Proceso
' property.
Imports modFiscal
Imports modStock
Imports modEntities
Imports modFunciones
Imports modVentas
Imports modComunicacion
Imports MySql.Data.MySqlClient
Imports modWebServices
Imports Newtonsoft.Json
Partial Public Class ClsLiquidacionProv
    Inherits modEntities.ClsMain


    ''' <summary>
    ''' Walks every pago_prov of the order, resolves the account, date and entity for its payment
    ''' form, then appends entries for book currency M; quedaPendiente or usarCuentaMovimiento =
    ''' False selects the per-account mode, any other combination selects the movement-account mode.
    ''' </summary>
    Protected Sub AsentarPagos(M As moneda, ByRef LstDiario As System.Collections.Generic.List(Of libro_diario), Optional ByVal quedaPendiente As Boolean = False, Optional usarCuentaMovimiento As Boolean = True)
        Dim vCuentaID As Integer
        Dim vLibroDiario As libro_diario = New libro_diario
        Dim vImporte As Decimal = 0
        ' Only a starting value; each payment overwrites it with its own fecha before any
        ' type-specific date applies.
        Dim vFecha As Date = OrdenPago.confirmado


        For Each p As pago_prov In OrdenPago.lst_PagoProv
            vFecha = p.fecha
            vCuentaID = p.Forma_pago.cuenta_id
            Dim vLibDiarioAntic As New List(Of libro_diario)

            ' Defaults to the provider entity; the card path below replaces it with the card's
            ' bank branch id.
            Dim vEntidadBancoID As Integer = OrdenPago.Proveedor.entidad_id

            ' The branches are tested in order and the first match wins: any tipo containing
            ' CHEQUE, then a linked bank account, then ANTICIPO, then a card; other forms keep the
            ' payment form's account and the payment date.
            If p.Forma_pago.tipo.Contains("CHEQUE") Then
                vFecha = p.ChequeMovimiento.Cheque.vencimiento
                ' An own cheque posts against its issuing bank account's ledger account, while a
                ' third-party cheque stays on the payment form's account; either way the date
                ' becomes the cheque's due date.
                If p.ChequeMovimiento.Cheque.pertenece = "PROPIO" Then
                    vCuentaID = p.ChequeMovimiento.Cheque.Banco_Sucursal_Cuenta.cuenta_id
                Else
                    vCuentaID = p.Forma_pago.cuenta_id

                End If
            ElseIf p.Pago_prov_cuenta.banco_sucursal_cuenta_id > 0 Then
                vFecha = p.Pago_prov_cuenta.fechahora
                vCuentaID = p.Pago_prov_cuenta.Banco_sucursal_cuenta.cuenta_id
            ElseIf p.Forma_pago.tipo = "ANTICIPO" Then
                If p.libro_diario_id = 0 Then               'cuando no viene de un anticipo activo, estamos pagando en el momento
                    Dim vLstCuentas As New List(Of Integer)
                    vLstCuentas.Add(p.Forma_pago.cuenta_id)
                    ' Loads the provider's ledger entries on the advance account so the payment
                    ' can be spread over them below; if none come back, the payment is posted like
                    ' a normal one.
                    vLibDiarioAntic = libro_diario.FillListGenerico(getConn, vLstCuentas, Nothing, Nothing,
                                                                     OrdenPago.Proveedor.entidad_id)
                End If
            ElseIf p.PagoProvTarjeta.tarjeta_plastico_id > 0 Then
                vCuentaID = p.PagoProvTarjeta.TarjetaPlastico.BancoSucursalCuenta.cuenta_id
            End If

            If quedaPendiente Or Not usarCuentaMovimiento Then
                Dim vConciliado As Boolean
                ' With a point of sale the flag comes from it; otherwise it is True if any of the
                ' payment's processes is reconciled.
                If OrdenPago.pto_vta_id > 0 Then vConciliado = OrdenPago.PtoVta.conciliado Else vConciliado = p.lst_PagoProvProceso.Exists(Function(x) x.conciliado)

                ' Payments whose currency does not share a base with M produce no entries in this
                ' mode unless M is id 1.
                If p.Forma_pago.Moneda.TienenMismaBase(M) Or M.id = 1 Then           'Si es en PESOS hago estos pasos
                    ' A different currency is converted with Cotizar and then into M with
                    ' CotizarDePeso; the same base keeps importe unchanged.
                    vImporte = IIf(p.Forma_pago.Moneda.TienenMismaBase(M), p.importe, M.CotizarDePeso(p.Forma_pago.Moneda.Cotizar(p.importe)))
                    ' No advance entries to consume, so the payment is posted as one or more
                    ' installments.
                    If vLibDiarioAntic.Count = 0 Then
                        Dim vCuotasAImputar = 1
                        Dim vImporteDeImputacion = vImporte
                        Dim vImportePorCuota = 0D
                        ' For a card with 3 cuotas, first installment 100, discount 5 and cuota
                        ' 100, the loop posts 105, 100, 100, due at the card's vencimiento plus 0,
                        ' 1 and 2 months.
                        If p.PagoProvTarjeta.tarjeta_plastico_id > 0 Then
                            vCuotasAImputar = p.PagoProvTarjeta.cuotas
                            vImporteDeImputacion = p.PagoProvTarjeta.vImportePrimeraCuota + p.PagoProvTarjeta.vImporteDescuento
                            vImportePorCuota = p.PagoProvTarjeta.vImporteCuota
                            vFecha = p.PagoProvTarjeta.vencimiento

                            vEntidadBancoID = p.PagoProvTarjeta.TarjetaPlastico.BancoSucursalCuenta.banco_sucursal_id
                        End If
                        For vI = 1 To vCuotasAImputar
                            Dim vImporteSegunCuota = vImportePorCuota
                            If vI = 1 Then vImporteSegunCuota = vImporteDeImputacion
                            If p.libro_diario_id = 0 Then   'cuando no viene de un anticipo activo, estamos pagando en el momento
                                ' A new payment gets the resolved account, with the due date
                                ' shifted one month per installment and the installment number and
                                ' count attached.
                                vLibroDiario = New libro_diario(vCuentaID, 0, vImporteSegunCuota, vConciliado, vFecha.AddMonths(vI - 1), OrdenPago.proceso_id, vEntidadBancoID, M.id, True, OrdenPago.nro_orden, vI, vCuotasAImputar)
                            Else
                                ' A payment tied to an existing entry reuses that entry's account,
                                ' reconciliation, due date, comprobante, installment data and
                                ' branch, so only the amount changes.
                                vLibroDiario = New libro_diario(p.LibroDiario.cuenta_id, 0, vImporteSegunCuota, p.LibroDiario.conciliado, p.LibroDiario.vencimiento,
                                                             OrdenPago.proceso_id, vEntidadBancoID,
                                                             M.id,
                                                             p.LibroDiario.reg_real, p.LibroDiario.comprobante, p.LibroDiario.cuota, p.LibroDiario.cuotas)
                                vLibroDiario.sucursal_id = p.LibroDiario.sucursal_id
                            End If

                            ' Tags the entry with the payment id so it can be traced back to this
                            ' pago_prov.
                            vLibroDiario.setAdicional(libro_diario.vNombreAdicPagoProvID, p.id)
                            LstDiario.Add(vLibroDiario)

                            ' For a peso book, a cheque movement still holding a zero-amount entry
                            ' is pointed at the entry just built.
                            If p.ChequeMovimiento.Cheque.id > 0 And M.id = 1 Then      'Si antes no estaba en pesos ya deberia estar
                                If p.ChequeMovimiento.LibroDiario.v_Importe = 0 Then p.ChequeMovimiento.LibroDiario = vLibroDiario
                            End If
                        Next

                        ' The discount already inside the first installment is offset: one entry
                        ' on the payment account in the opposite column and one on the card
                        ' service's account, both on the first installment.
                        If p.PagoProvTarjeta.id > 0 AndAlso p.PagoProvTarjeta.descuento <> 0 Then
                            Dim vDescuento = p.PagoProvTarjeta.vImporteDescuento
                            vLibroDiario = New libro_diario(vCuentaID, vDescuento, 0, vConciliado, vFecha, OrdenPago.proceso_id, vEntidadBancoID, M.id, True, OrdenPago.nro_orden, 1, vCuotasAImputar)
                            vLibroDiario.setAdicional(libro_diario.vNombreAdicPagoProvID, p.id)
                            LstDiario.Add(vLibroDiario)

                            vLibroDiario = New libro_diario(p.PagoProvTarjeta.Servicio.cuenta_id, 0, vDescuento, vConciliado, vFecha, OrdenPago.proceso_id, vEntidadBancoID, M.id, True, OrdenPago.nro_orden, 1, vCuotasAImputar)
                            vLibroDiario.setAdicional(libro_diario.vNombreAdicPagoProvID, p.id)
                            LstDiario.Add(vLibroDiario)

                        End If


                    Else
                        Dim vImporte1 = vImporte
                        Dim vImporteRestandoAImputar As Decimal = vImporte1
                        ' The amount is spread over advance entries from the latest due date back,
                        ' skipping non-positive ones; 150 over entries of 100 and 80 posts 100 and
                        ' then 50, and any remainder beyond their total gets no entry.
                        For Each ld In vLibDiarioAntic.OrderByDescending(Function(x) x.vencimiento).ToList

                            If ld.v_Importe > 0 Then
                                If vImporteRestandoAImputar >= ld.v_Importe Then vImporte1 = ld.v_Importe Else vImporte1 = vImporteRestandoAImputar
                                vImporteRestandoAImputar -= vImporte1

                                vLibroDiario = New libro_diario(vCuentaID, 0, vImporte1, ld.conciliado, ld.vencimiento,
                                                             OrdenPago.proceso_id, vEntidadBancoID,
                                                             M.id,
                                                             ld.reg_real, ld.comprobante, ld.cuota, ld.cuotas)
                                vLibroDiario.setAdicional(libro_diario.vNombreAdicPagoProvID, p.id)
                                LstDiario.Add(vLibroDiario)
                                ' Records the consumed part on the advance entry itself.
                                ld.haber += vImporte1
                                If vImporteRestandoAImputar <= 0 Then Exit For
                            End If
                        Next
                    End If

                    ' Reached only when quedaPendiente is True, because this whole block requires
                    ' quedaPendiente or not usarCuentaMovimiento.
                    If usarCuentaMovimiento Then
                        'asiento la cuenta corriente
                        Dim vCtaMovProv = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(a) a.madre_id = CuentaMadreMovimientoProv.id And a.Moneda.TienenMismaBase(p.Forma_pago.Moneda))
                        ' The movement account is the child of CuentaMadreMovimientoProv whose
                        ' currency shares a base with the payment; without one, the whole call
                        ' fails.
                        If vCtaMovProv Is Nothing Then Throw New Exception("No se encontró una cuenta de movimiento para la moneda " & p.Forma_pago.Moneda.Moneda_Base.nombre & ".")
                        vCuentaID = vCtaMovProv.id

                        ' The full converted amount goes to the provider in the opposite column to
                        ' the payment-side entries, with no installment data.
                        vLibroDiario = New libro_diario(vCuentaID, vImporte, 0, vConciliado, vFecha,
                                                         OrdenPago.proceso_id, OrdenPago.Proveedor.entidad_id,
                                                         M.id,
                                                         True, OrdenPago.nro_orden, 0, 0)
                        vLibroDiario.setAdicional(libro_diario.vNombreAdicPagoProvID, p.id)
                        LstDiario.Add(vLibroDiario)
                    End If

                End If
            Else
                'entonces asiento
                Dim cm = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(a) a.madre_id = CuentaMadreMovimientoProv.id And a.Moneda.TienenMismaBase(p.Forma_pago.Moneda))
                ' Settled mode posts only the provider movement account, and it fails the same way
                ' when no account matches the payment currency.
                If cm Is Nothing Then Throw New Exception("No se encontró una cuenta de movimiento para la moneda " & p.Forma_pago.Moneda.Moneda_Base.nombre & ".")
                vCuentaID = cm.id

                ' Non-zero processes are grouped by reg_real and conciliado, with importe, apagar
                ' and v_APagarPeso summed per group; reconciled groups come first, then real ones,
                ' and each group's first process stands for it.
                Dim lst = p.lst_PagoProvProceso.Where(Function(e) e.apagar <> 0).GroupBy(Function(i) New With {Key .reg_real = i.reg_real, Key .conciliado = i.conciliado},
                              Function(b, c) New With {b.reg_real,
                                                       b.conciliado,
                                                       .grupo = c,
                                                       .importe = c.Sum(Function(p1) p1.importe),
                                                       .apagar = c.Sum(Function(p1) p1.apagar),
                                                       .v_APagarPeso = c.Sum(Function(p1) p1.v_APagarPeso)}).[Select](Function(g) New With {.entity = g.grupo.First(),
                                                                                  .importe = g.importe,
                                                                                  .apagar = g.apagar,
                                                                                  .v_APagarPeso = g.v_APagarPeso,
                                                                                  .valor = g.grupo}).OrderByDescending(Function(x) x.entity.conciliado).ThenByDescending(Function(x) x.entity.reg_real).ToList

                For Each ag In lst
                    ' A peso book takes importe when currencies match and the peso value of apagar
                    ' otherwise; a foreign book takes importe or the raw apagar.
                    If M.id = 1 Then            'Si es libro en PESOS hago estos pasos
                        If p.Forma_pago.Moneda.TienenMismaBase(M) Then vImporte = ag.importe Else vImporte = ag.v_APagarPeso
                    Else       'Para libros en moneda extranjera lo llevo a moneda original del pago o de la orden de Pago
                        If p.Forma_pago.Moneda.TienenMismaBase(M) Then vImporte = ag.importe Else vImporte = ag.apagar
                    End If

                    ' When the payment is in the book currency but the process is owed in another,
                    ' the implied rate importe/apagar is used: 1000 paid against 10 due gives 100.
                    If p.Forma_pago.Moneda.TienenMismaBase(M) And Not p.Forma_pago.Moneda.TienenMismaBase(ag.entity.APagarMoneda) And ag.apagar <> 0 Then
                        Proceso = p.Proceso
                        CompraYUsaMonedaExtranjera(vImporte, ag.importe / ag.apagar, ag.entity, M, LstDiario)
                    End If

                    ' Uses the payment's own proceso_id and the session branch, with the group's
                    ' reconciliation and reg_real.
                    vLibroDiario = New libro_diario(vCuentaID, 0, vImporte, ag.entity.conciliado, vFecha,
                                                         p.proceso_id, OrdenPago.Proveedor.entidad_id,
                                                         M.id,
                                                         ClsVariablesSesion.Instancia.Sucursal.id,
                                                         ag.entity.reg_real, OrdenPago.nro_orden, 0, 0)
                    vLibroDiario.setAdicional(libro_diario.vNombreAdicPagoProvID, p.id)
                    LstDiario.Add(vLibroDiario)

                    ' Here the cheque link is also skipped when the cheque movement already has a
                    ' ledger entry id.
                    If p.ChequeMovimiento.Cheque.id > 0 And M.id = 1 And p.ChequeMovimiento.libro_diario_id = 0 Then      'Si antes no estaba en pesos ya deberia estar
                        If p.ChequeMovimiento.LibroDiario.v_Importe = 0 Then p.ChequeMovimiento.LibroDiario = vLibroDiario
                    End If

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Same two modes as AsentarPagos, applied to the order's retentions; the movement account is
    ''' always the one sharing a base with currency 1.
    ''' </summary>
    Protected Sub AsentarRetenciones(M As moneda, ByRef LstDiario As System.Collections.Generic.List(Of libro_diario), Optional ByVal quedaPendiente As Boolean = False, Optional usarCuentaMovimiento As Boolean = True)
        Dim vLibroDiario As libro_diario = New libro_diario
        Dim vImporte As Decimal = 0

        Dim vCuentaID As Integer = 0
        For Each r In OrdenPago.lst_OrdenPagoRetencion
            If quedaPendiente Or Not usarCuentaMovimiento Then
                ' In the per-account mode, retentions are posted only for book 1; other books get
                ' no entries here.
                If M.id = 1 Then
                    vCuentaID = r.Retencion.cuenta_id

                    ' The retention's account takes the retained amount, always marked reconciled
                    ' and dated at the retention date.
                    vLibroDiario = New libro_diario(vCuentaID, 0, r.importe_retenido, True, r.fecha,
                                                             OrdenPago.proceso_id, OrdenPago.Proveedor.entidad_id,
                                                             M.id,
                                                             True, OrdenPago.nro_orden, 0, 0)
                    LstDiario.Add(vLibroDiario)
                    If usarCuentaMovimiento Then
                        'asiento la cuenta corriente
                        vCuentaID = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreMovimientoProv.id And c.Moneda.TienenMismaBase(New moneda(1))).ToList.First.id

                        ' Offsets the retention on the movement account; the account is the first
                        ' match, and First throws if none exists.
                        vLibroDiario = New libro_diario(vCuentaID, r.importe_retenido, 0, True, r.fecha,
                                                                 OrdenPago.proceso_id, OrdenPago.Proveedor.entidad_id,
                                                                 M.id,
                                                                 True, OrdenPago.nro_orden, 0, 0)
                        LstDiario.Add(vLibroDiario)
                    End If
                End If


            Else
                'entonces asiento
                vCuentaID = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreMovimientoProv.id And c.Moneda.TienenMismaBase(New moneda(1))).ToList.First.id
                ' Each non-zero process of the retention becomes one movement-account entry, with
                ' no grouping.
                For Each pp In r.lst_PagoProvProceso.Where(Function(e) e.apagar <> 0).ToList
                    If M.id = 1 Then            'Si es libro en PESOS hago estos pasos
                        ' Both paths of a peso book post importe; only a foreign-currency process
                        ' also triggers the purchase-and-use entries.
                        If M.TienenMismaBase(pp.APagarMoneda) Then
                            vImporte = pp.importe
                        Else
                            vImporte = pp.importe
                            Proceso = OrdenPago.Proceso
                            ' The rate is importe/apagar, so 500 against 5 due gives 100.
                            CompraYUsaMonedaExtranjera(pp.importe, pp.importe / pp.apagar, pp, M, LstDiario)
                        End If
                    Else       'Para libros en moneda extranjera lo llevo a moneda original del pago o de la orden de Pago
                        ' Foreign books post the amount owed in the process's own currency.
                        vImporte = pp.apagar
                    End If

                    ' Carries the process's reconciliation and reg_real, the retention's
                    ' proceso_id and date, and the session branch.
                    vLibroDiario = New libro_diario(vCuentaID, 0, vImporte, pp.conciliado, r.fecha,
                                                                 r.proceso_id, OrdenPago.Proveedor.entidad_id,
                                                                 M.id,
                                                            ClsVariablesSesion.Instancia.Sucursal.id,
                                                             pp.reg_real, OrdenPago.nro_orden, 0, 0)
                    LstDiario.Add(vLibroDiario)
                Next


            End If
        Next
    End Sub

End Class
