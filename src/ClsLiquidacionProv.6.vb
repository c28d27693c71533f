' Builds and saves a supplier payment order for a liquidation. CrearLineasOrden rebuilds the
' order's summary lines from the real payment-to-process allocations, either one line per process
' or one per currency and advance/settlement kind. PreservarOrdenPagoPendiente then writes
' everything on the shared connection and transaction: the process record, the order, its lines,
' each payment with its cheque, card or account detail and banknotes, the retentions and their
' allocations, and finally accounting per base currency. CrearLineasOrden has to run first for its
' lines to be saved, and the hidden lists _lstPagoProv_oculta and _lstPagoProvProc_oculta are
' merged into the visible ones only during saving.
Imports modEntities
Imports MySql.Data.MySqlClient

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain


    Public Sub CrearLineasOrden(detallado As Boolean)

        ' Lines are rebuilt from scratch, so calling this again replaces the previous lines
        ' instead of adding to them.
        OrdenPago.lst_OrdenPagoLinea.Clear()

        ' Allocations from the visible and hidden lists are combined, and only rows flagged
        ' reg_real feed any line.
        Dim lstPagoProvProcesoTodos = lstPagoProvProceso.Union(_lstPagoProvProc_oculta).ToList()
        Dim lstPagoProvProcesoReal = lstPagoProvProcesoTodos.Where(Function(ppp) ppp.reg_real = True).ToList()

        If detallado = True Then

            Dim lstProceso = lstPagoProvProcesoReal.Select(Function(x) x.proceso_id).Distinct().ToList()

            ' Invoices for all involved processes are loaded in a single query, then matched in
            ' memory per group.
            Dim lstFactura = factura.FillListByProcesoIds(lstProceso, getConn)

            ' Detailed mode builds one candidate line per proceso_id.
            For Each _pagoProvProcesoPorProcesoAPagar In lstPagoProvProcesoReal _
                                                            .GroupBy(Function(pp) pp.proceso_id, Function(proceso_id, a) New With {.proceso_id = proceso_id, .Group = a}) _
                                                            .Select(Function(x) x.Group.ToList())

                OrdenPagoLinea = New orden_pago_linea

                With OrdenPagoLinea

                    ' A proceso_id of 0 marks an advance that is not tied to any process.
                    If _pagoProvProcesoPorProcesoAPagar.First().proceso_id = 0 Then
                        .descripcion = "Anticipo "
                    Else
                        ' The invoice's prefix/type/number is preferred as the description, and
                        ' the process's comprobante text is used when no loaded invoice matches.
                        Dim fact = lstFactura.Find(Function(f) f.id = _pagoProvProcesoPorProcesoAPagar.First().Proceso.comprobante_factura_id)
                        If fact IsNot Nothing Then
                            .descripcion = fact.v_PrefijoTipoNro
                            .factura_id = fact.id
                        Else
                            .descripcion = _pagoProvProcesoPorProcesoAPagar.First().Proceso.comprobante
                        End If
                    End If

                    ' Appends one subtotal per payment currency. For example, rows of 100 and 50
                    ' in the same currency add " | <name> 150".
                    For Each _grupo_anticipo_or_cancelacion In _pagoProvProcesoPorProcesoAPagar.
                                                                Where(Function(ppp) ppp.reg_real = True).
                                                                GroupBy(Function(ppp) ppp.apagar_moneda_id, Function(apagar_moneda_id, a) New With {.apagar_moneda_id = apagar_moneda_id, .Group = a})

                        .descripcion &= " | " & _grupo_anticipo_or_cancelacion.Group.First().APagarMoneda.v_Base_o_Moneda.nombre & " " & _grupo_anticipo_or_cancelacion.Group.ToList().Sum(Function(x) x.apagar)

                    Next

                    ' Each amount is converted with Cotizar before summing, so mixed currencies
                    ' add into one figure, while the description above shows the unconverted
                    ' per-currency amounts.
                    .importe = _pagoProvProcesoPorProcesoAPagar.FindAll(Function(x) x.reg_real).Sum(Function(x) x.APagarMoneda.Cotizar(x.apagar))

                    ' A group that nets to zero, for example +100 and -100, produces no line.
                    If .importe <> 0 Then
                        OrdenPago.lst_OrdenPagoLinea.Add(OrdenPagoLinea)
                    End If

                End With

            Next

        Else

            ' Summary mode groups by currency and by the advance flag, so each currency yields at
            ' most two lines: one for advances and one for settlements.
            For Each grupo In lstPagoProvProcesoReal _
                            .Select(Function(ppp) New With {ppp, .esAnti = (ppp.proceso_id = 0)}) _
                            .GroupBy(Function(a) New With {Key .apagar_moneda_id = a.ppp.apagar_moneda_id, Key .esAnti = a.esAnti}, Function(a, b) New With {
                                .apagar_moneda_id = a.apagar_moneda_id,
                                .esAnti = a.esAnti,
                                .Group = b
                            }) _
                            .Select(Function(a) New With {
                                .esAnti = a.esAnti,
                                .Moneda = a.Group.First().ppp.APagarMoneda,
                                .importe = a.Group.Sum(Function(x) x.ppp.apagar)
                            })

                Dim olp As New orden_pago_linea

                If grupo.esAnti = True Then
                    ' The amount is rounded to two decimals only in the text.
                    olp.descripcion = "Anticipo " & grupo.Moneda.nombre & " " & grupo.Moneda.v_Base_o_Moneda.simbolo & Math.Round(grupo.importe, 2)
                Else
                    olp.descripcion = "Cancelación " & grupo.Moneda.nombre & " " & grupo.Moneda.v_Base_o_Moneda.simbolo & Math.Round(grupo.importe, 2)
                End If

                ' Unlike detailed mode, this importe is the unconverted sum in the group's own
                ' currency.
                olp.importe = grupo.importe

                If Not olp.importe = 0 Then OrdenPago.lst_OrdenPagoLinea.Add(olp)

            Next
        End If


    End Sub

    ''' <summary>
    ''' registrarContabilidadMovimiento gates both PreservarAnticipos and the final accounting. A
    ''' fechaPago other than Nothing overrides the dates of a newly created process and of a new
    ''' order.
    ''' </summary>
    Public Sub PreservarOrdenPagoPendiente(Optional registrarContabilidadMovimiento As Boolean = True, Optional fechaPago As Date = Nothing)

        Dim lstMoneda As New List(Of moneda)

        ' A moneda built from 1 is always seeded, so accounting runs for it even when no newly
        ' inserted payment adds a currency.
        lstMoneda.Add(New moneda(1))

        With OrdenPago

            ' A process is created only when the order has none yet and there is at least one
            ' payment or retention. The number uses vNroOrden when a point of sale is set.
            If .proceso_id = 0 AndAlso (.lst_PagoProv.Count > 0 Or lstOrdenPagoRetencion.Count > 0) Then

                .Proceso = New proceso("PAGO PROVEEDOR", IIf(.pto_vta_id > 0, .vNroOrden, .nro_orden), .fechahora, "")

                .Proceso.observacion = .observaciones

                .proceso_id = .Proceso.Insert(getConn, gettrn)

                ' The process is first inserted with the order's timestamp, then its dates are
                ' overwritten and updated when a payment date was given.
                If fechaPago <> Nothing Then
                    .Proceso.fechahora = fechaPago
                    .Proceso.fecha_operacion = fechaPago
                    .Proceso.UpdateConFecha(getConn, gettrn)
                End If

            End If

            ' A new order gets the session company and a date. For an existing order, its stored
            ' lines and the allocations on the order are deleted so they can be reinserted below.
            If .EstadoFila = "N" Then
                .empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                'Si se fecha el pago de manera especial
                .fechahora = If(fechaPago <> Nothing, fechaPago, FechaHora)
            Else

                For Each _linea In orden_pago_linea.FillListByOrden_pago(.id, getConn)
                    _linea.Delete(getConn, gettrn)
                Next

                For Each _ppp In .lst_PagoProvProceso
                    _ppp.Delete(getConn, gettrn)
                Next

            End If


            ' The order must be saved before the lines, because each line takes the order's id.
            .InsertUpdate(getConn, gettrn)

            For Each _linea In .lst_OrdenPagoLinea
                _linea.orden_pago_id = .id
                _linea.Insert(getConn, gettrn)
            Next


            ' Hidden payments and allocations are merged only now, so they are saved but take no
            ' part in the lines built by CrearLineasOrden.
            OrdenPago.lst_PagoProv.AddRange(_lstPagoProv_oculta)
            lstPagoProvProceso.AddRange(_lstPagoProvProc_oculta)

            If registrarContabilidadMovimiento Then
                PreservarAnticipos()
            End If

            PreservarRecargos()

            For Each _pago_prov As pago_prov In OrdenPago.lst_PagoProv

                ' Only payments of a new order, or payments with id 0, are inserted with their
                ' details. The allocations of every payment are still inserted in the loop below.
                If .EstadoFila = "N" Or _pago_prov.id = 0 Then

                    _pago_prov.orden_pago_id = .id

                    _pago_prov.Insert(getConn, gettrn)

                    ' The detail record is chosen by payment form: cheque, then card, otherwise
                    ' account.
                    If _pago_prov.Forma_pago.tipo.Contains("CHEQUE") Then

                        ' The cheque is saved first so that its id can be placed on the movement.
                        _pago_prov.ChequeMovimiento.cheque_id =
                                _pago_prov.ChequeMovimiento.Cheque.InsertUpdate(getConn, gettrn)

                        _pago_prov.ChequeMovimiento.pago_prov_id = _pago_prov.id
                        _pago_prov.ChequeMovimiento.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        _pago_prov.ChequeMovimiento.movimiento_estado_id = movimiento_estado.getIdEstado("EGRESO", "EGRESO")
                        _pago_prov.ChequeMovimiento.fechahora = FechaHora
                        _pago_prov.ChequeMovimiento.Insert(getConn, gettrn)

                    ElseIf _pago_prov.PagoProvTarjeta.tarjeta_plastico_id > 0 Then

                        _pago_prov.PagoProvTarjeta.pago_prov_id = _pago_prov.id
                        _pago_prov.PagoProvTarjeta.Insert(getConn, gettrn)

                    Else
                        _pago_prov.Pago_prov_cuenta.pago_prov_id = _pago_prov.id
                        'PONE LA FORMA PAGO PARA TRANSFERENCIA CRUZADA
                        _pago_prov.Pago_prov_cuenta.pago_cuenta_id = IIf(_pago_prov.Forma_pago.tipo.ToUpper() = "TRANSFERENCIA CRUZADA" AndAlso OrdenPago.npPagoCuentaId > 0, OrdenPago.npPagoCuentaId, 0)
                        'FIN PONE LA FORMA PAGO PARA TRANSFERENCIA CRUZADA

                        'CARGA USUARIO DE LA SESION PARA CUENTAS BANCARIAS
                        If _pago_prov.Pago_prov_cuenta.usuario_id = 0 Then
                            _pago_prov.Pago_prov_cuenta.usuario_id = CType(ClsVariablesSesion.Instancia.Usuario, entidad).id
                        End If
                        'FIN CARGA USUARIO DE LA SESION PARA CUENTAS BANCARIAS

                        _pago_prov.Pago_prov_cuenta.InsertUpdate(getConn, gettrn)

                    End If

                    'Grabar billetes
                    For Each _billete As billete In _pago_prov.v_lst_Billete

                        ' Each banknote is saved and then tied to the order's process through an
                        ' EGRESO movement.
                        _billete.InsertUpdate(getConn, gettrn)

                        Dim ordenBilleMov As New billete_movimiento
                        ordenBilleMov.tipo = "EGRESO"
                        ordenBilleMov.proceso_id = OrdenPago.proceso_id
                        ordenBilleMov.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        ordenBilleMov.billete_id = _billete.id
                        ordenBilleMov.Insert(getConn, gettrn)

                    Next

                    ' Currencies are collected only from payments inserted here, so that
                    ' accounting can cover them.
                    lstMoneda.Add(_pago_prov.Forma_pago.Moneda)

                End If


                For Each _ppp In _pago_prov.lst_PagoProvProceso

                    _ppp.pago_prov_id = _pago_prov.id

                    _ppp.Insert(getConn, gettrn)

                Next

            Next


            'GRABAR RETENCIONES
            For Each _orden_pago_retencion As orden_pago_retencion In lstOrdenPagoRetencion

                ' Retentions follow the same rule as payments: insert only when the order is new
                ' or the retention has no order yet.
                If .EstadoFila = "N" Or _orden_pago_retencion.orden_pago_id = 0 Then

                    _orden_pago_retencion.orden_pago_id = .id

                    _orden_pago_retencion.Insert(getConn, gettrn)

                    .lst_OrdenPagoRetencion.Add(_orden_pago_retencion)

                End If

                For Each _ppp In _orden_pago_retencion.lst_PagoProvProceso

                    ' Retention allocations take the retention's order and retention id before
                    ' they are inserted.
                    _ppp.orden_pago_id = _orden_pago_retencion.orden_pago_id
                    _ppp.retencion_id = _orden_pago_retencion.retencion_id

                    _ppp.Insert(getConn, gettrn)

                Next

            Next

            'CONTABILIAR
            If .EstadoFila = "N" And registrarContabilidadMovimiento Then

                ' Currencies are reduced to distinct base currencies, so ContableLiquidacion runs
                ' once per base. For example, the seeded currency and a payment currency that
                ' share the same base give a single call.
                For Each _mon As moneda In lstMoneda.GroupBy(Function(mon) mon.v_Base_o_Moneda.id, Function(id, a) New With {.id = id, .Group = a}).Select(Function(a) a.Group.First().v_Base_o_Moneda).ToList()
                    ContableLiquidacion(_mon, True, True)
                Next

            End If

        End With

    End Sub

End Class
