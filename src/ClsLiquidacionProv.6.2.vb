Imports modEntities

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

#Region "Metodos"
    Public Sub CrearLineasOrden(ByVal detallado As Boolean)
        OrdenPago.lst_OrdenPagoLinea.Clear()

        ' Hidden process rows are merged in so the lines cover everything being paid, not only the
        ' rows on screen.
        Dim listaPPP As List(Of pago_prov_proceso) = (lstPagoProvProceso.Union(_lstPagoProvProc_oculta)).ToList
        Dim listaPPPActiva = (From ppp In listaPPP
                              Where ppp.reg_real = True).ToList

        If detallado Then
            ' One query loads the invoices for all active processes, instead of one query per
            ' group.
            Dim facturasProceso As List(Of factura) = factura.FillListByProcesoIds((From x In listaPPPActiva Select x.proceso_id Distinct).ToList(), getConn)

            Dim gruposProcesos As List(Of List(Of pago_prov_proceso)) = (From pp In listaPPPActiva
                                                                         Group pp By proceso_id = pp.proceso_id Into Group).Select(Function(b) b.Group.ToList()).ToList()

            For Each grupoProceso In gruposProcesos
                OrdenPagoLinea = New orden_pago_linea()

                With OrdenPagoLinea
                    'si el proceso es distinto de cero entonces el grupo es de procesos
                    'de lo contrario es anticipo....seteo el texto de descripcion
                    If (grupoProceso.First.proceso_id = 0) Then
                        .descripcion = "Anticipo "
                    Else
                        ' The invoice comes from the group's first row. If it is not loaded, the
                        ' process voucher is used as the description.
                        Dim facturaPago As factura = facturasProceso.Find(Function(f) f.id = grupoProceso.First.factura_id)

                        If Not facturaPago Is Nothing Then
                            .descripcion = facturaPago.v_PrefijoTipoNro
                            .factura_id = facturaPago.id
                        Else
                            .descripcion = grupoProceso.First.Proceso.comprobante
                        End If
                    End If

                    For Each lineaPP In (From ppp In grupoProceso
                                         Where ppp.reg_real = True
                                         Group ppp By apagar_moneda_id = ppp.apagar_moneda_id Into Group).ToList()

                        ' Each currency adds its raw sum; rows of 100 and 50 in one currency
                        ' append that currency's name and 150.
                        .descripcion &= " | " & lineaPP.Group.First().APagarMoneda.v_Base_o_Moneda.nombre & " " & lineaPP.Group.ToList().Sum(Function(x) x.apagar)
                    Next

                    'Sumarizacion por grupoProceso
                    .importe = grupoProceso.FindAll(Function(x) x.reg_real = True).Sum(Function(x) x.APagarMoneda.Cotizar(x.apagar))

                    'Si la linea de orden de pago no es cero la agrego
                    If (.importe <> 0) Then
                        ' Lines that come to zero are left out.
                        OrdenPago.lst_OrdenPagoLinea.Add(OrdenPagoLinea)
                    End If
                End With
            Next
        Else
            ' Summary mode makes one line per currency and advance flag. Amounts stay in their own
            ' currency here, while detailed mode converts each row with Cotizar.
            Dim AntisProceso = (From ppp In listaPPPActiva
                                Select ppp, esAnti = (ppp.proceso_id = 0))

            Dim grupoAntis = (From b In AntisProceso
                              Group b By apagar_moneda_id = b.ppp.apagar_moneda_id, esAnti = b.esAnti Into Group)

            Dim fin = (From b In grupoAntis
                       Select esAnti = b.esAnti, Moneda = b.Group.First().ppp.APagarMoneda, importe = b.Group.Sum(Function(x) x.ppp.apagar))

            For Each x In fin.ToList()
                Dim cursorOrdenLinea As orden_pago_linea = New orden_pago_linea()
                If (x.esAnti) Then
                    ' Rounding applies only to the text; importe keeps the full amount.
                    cursorOrdenLinea.descripcion = "Anticipo " & x.Moneda.nombre & " " & x.Moneda.v_Base_o_Moneda.simbolo & Math.Round(x.importe, 2)
                Else
                    cursorOrdenLinea.descripcion = "Cancelación " & x.Moneda.nombre & " " & x.Moneda.v_Base_o_Moneda.simbolo & Math.Round(x.importe, 2)
                End If
                cursorOrdenLinea.importe = x.importe
                'Si la linea de orden de pago no es cero la agrego
                If (cursorOrdenLinea.importe <> 0) Then
                    OrdenPago.lst_OrdenPagoLinea.Add(cursorOrdenLinea)
                End If
            Next
        End If
    End Sub

    Public Sub PreservarOrdenPagoPendiente(Optional registrarContabilidadMovimiento As Boolean = True)
        Dim lstMoneda As New List(Of moneda)
        ' Currency 1 is always in the list, so accounting runs for it even when no new payment
        ' adds a currency.
        lstMoneda.Add(New moneda(1)) 'Agrego la moneda por defecto guaraní

        With OrdenPago

            If .EstadoFila = "N" Then .fechahora = FechaHora

            ' The process is created once, and only when there is a payment or withholding to hang
            ' on it.
            If .proceso_id = 0 AndAlso (.lst_PagoProv.Count > 0 Or lstOrdenPagoRetencion.Count > 0) Then
                .Proceso = New proceso("PAGO PROVEEDOR", IIf(.pto_vta_id > 0, .vNroOrden, .nro_orden), .fechahora, "")
                .Proceso.observacion = .observaciones
                .proceso_id = .Proceso.Insert(getConn, gettrn)
            End If

            ' A new order gets its company. For an existing order, its lines and process rows
            ' are deleted so the rebuilt ones can be inserted without duplicates.
            If .EstadoFila = "N" Then
                .empresa_id = ClsVariablesSesion.Instancia.Empresa.id
            Else
                'Cada linea de la orden de pago
                Dim lstOpLineaEliminar As List(Of orden_pago_linea) = orden_pago_linea.FillListByOrden_pago(.id, getConn)

                For Each oplElim As orden_pago_linea In lstOpLineaEliminar
                    oplElim.Delete(getConn, gettrn)
                Next

                'cada proceso de cada pago proveedor
                For Each ppp In .lst_PagoProvProceso
                    ppp.Delete(getConn, gettrn)
                Next

            End If

            'Grabo la orden de pago pendiente
            .InsertUpdate(getConn, gettrn)

            ' Lines go in after the order is saved, so they get its id.
            For Each opl As orden_pago_linea In .lst_OrdenPagoLinea
                opl.orden_pago_id = .id
                opl.Insert(getConn, gettrn)
            Next

            'Despues de persistir en BBDD el pago prov, los vuelvo a meter a la lista original
            OrdenPago.lst_PagoProv.AddRange(_lstPagoProv_oculta)

            'Despues de persistir en BBDD el pago prov proc, los vuelvo a meter a la lista original
            lstPagoProvProceso.AddRange(_lstPagoProvProc_oculta)

            'Si se pide que registre en la contabilidad movimiento
            If registrarContabilidadMovimiento Then
                ' Advances are posted only when accounting is requested, but surcharges always
                ' are.
                PreservarAnticipos()
            End If
            PreservarRecargos()

            For Each pp As pago_prov In OrdenPago.lst_PagoProv

                'Persisto el pago 
                If .EstadoFila = "N" Or pp.id = 0 Then
                    pp.orden_pago_id = .id

                    pp.Insert(getConn, gettrn)

                    If pp.Forma_pago.tipo.Contains("CHEQUE") Then
                        ' The cheque is saved first, so its id can go on the movement.
                        pp.ChequeMovimiento.cheque_id = pp.ChequeMovimiento.Cheque.InsertUpdate(getConn, gettrn)
                        pp.ChequeMovimiento.pago_prov_id = pp.id
                        pp.ChequeMovimiento.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        pp.ChequeMovimiento.movimiento_estado_id = movimiento_estado.getIdEstado("EGRESO", "EGRESO")
                        pp.ChequeMovimiento.fechahora = FechaHora
                        pp.ChequeMovimiento.Insert(getConn, gettrn)
                    Else
                        ' A card payment needs a plastic id above zero; anything else is stored as
                        ' an account payment.
                        If pp.PagoProvTarjeta.tarjeta_plastico_id > 0 Then
                            pp.PagoProvTarjeta.pago_prov_id = pp.id
                            pp.PagoProvTarjeta.Insert(getConn, gettrn)
                        Else
                            pp.Pago_prov_cuenta.pago_prov_id = pp.id
                            ' The account link is set only for a cross transfer that has an
                            ' account id; otherwise it is zero.
                            pp.Pago_prov_cuenta.pago_cuenta_id = IIf(pp.Forma_pago.tipo.ToUpper = "TRANSFERENCIA CRUZADA" AndAlso OrdenPago.npPagoCuentaId > 0, OrdenPago.npPagoCuentaId, 0)
                            If pp.Pago_prov_cuenta.usuario_id = 0 Then
                                pp.Pago_prov_cuenta.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                            End If
                            pp.Pago_prov_cuenta.InsertUpdate(getConn, gettrn)
                        End If
                    End If

                    For Each bi In pp.v_lst_Billete
                        bi.InsertUpdate(getConn, gettrn)
                        'Estoy guardando para grafica el movimiento
                        Dim bim As New billete_movimiento()

                        bim.tipo = "EGRESO"
                        bim.proceso_id = .proceso_id
                        bim.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        bim.billete_id = bi.id
                        bim.Insert(getConn, gettrn)
                    Next
                    ' Only currencies of newly inserted payments are collected for accounting.
                    lstMoneda.Add(pp.Forma_pago.Moneda)
                End If

                'GUARDO CADA PROCESO DE CADA PAGO PROV
                For Each det In pp.lst_PagoProvProceso
                    det.pago_prov_id = pp.id
                    det.Insert(getConn, gettrn)
                Next

            Next

            'inserto las retenciones hechas
            For Each por In lstOrdenPagoRetencion
                ' Only withholdings inserted here join the order's list, and that list is what
                ' receipt printing reads.
                If .EstadoFila = "N" Or por.orden_pago_id = 0 Then
                    por.orden_pago_id = .id
                    por.Insert(getConn, gettrn)
                    .lst_OrdenPagoRetencion.Add(por)
                End If

                'guardo los procesos de la retencion
                For Each _ppp As pago_prov_proceso In por.lst_PagoProvProceso
                    ' Withholding process rows take the withholding's order and retention ids and
                    ' are always inserted.
                    _ppp.orden_pago_id = por.orden_pago_id
                    _ppp.retencion_id = por.retencion_id
                    _ppp.Insert(getConn, gettrn)
                Next
            Next

            ' Entries are posted only for new orders. Currencies are grouped by base currency, so
            ' the default plus two payments in one currency gives two calls, not three.
            If .EstadoFila = "N" And registrarContabilidadMovimiento Then
                'bucle para los tres tipos de moneda
                'esto es en el momento del pago....como el aumento o disminucion del proceso hay que hacerlo con la misma moneda del proceso
                '(en la compra), aqui que es al cancelarlo entonces toca hacer por cada moneda por si es que se paga con muchas monedas distintas
                For Each mon As moneda In (From mon1 In lstMoneda
                                           Group mon1 By mon1.v_Base_o_Moneda.id Into Group
                                           Select Group.First.v_Base_o_Moneda).ToList

                    ContableLiquidacion(mon, True, True)

                Next

            End If

        End With
    End Sub

    Public Sub GenerarComprobantesRetencion()
        With OrdenPago
            For Each por In .lst_OrdenPagoRetencion
                ' A receipt is printed only when the withholding type asks for one.
                If por.Retencion.vImprimirComprobanteAdic Then
                    GenerarComprobanteRetencion(por)
                End If
            Next
        End With
    End Sub

    Public Sub GenerarComprobanteRetencion(opr As orden_pago_retencion)

        Dim frm = New modReportes.FrmConsultaReports()
        Dim rpt = New modReportes.rptComprobanteRetencionesChaco()

        rpt.CargarDatos(opr, OrdenPago)

        frm.ReportViewer1.Report = rpt
        frm.ReportViewer1.RefreshReport()
        ' The window is not modal, so several receipts can be open at once.
        frm.Show()

    End Sub

#End Region

End Class
