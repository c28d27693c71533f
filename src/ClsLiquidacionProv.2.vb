' Builds a provider payment order from the provider's pending ledger entries and saves it.
' CargarComprobantesDisponibles fills the shared lists lstLibroDiarioDisp (open entries) and
' lstLibroDiarioSel (entries already in the current OrdenPago). It nets out amounts held by other
' unliquidated orders and attaches process, invoice and card data for display.
' SeleccionarComprobantes spreads a payment amount over those entries by due date, and
' CrearOrdenPagoSeleccion turns the selected entries into order lines. PresistirOrdenPago then
' writes the order, its lines and its payments through the class connection and transaction from
' getConn and gettrn.
Imports modEntities
Imports MySql.Data.MySqlClient
Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    ''' <summary>
    ''' The date range, the reg_real and conciliado flags and the account id go to the ledger
    ''' loader; cuentaAFiltrarId is also passed when loading the unliquidated orders.
    ''' </summary>
    Sub CargarComprobantesDisponibles(desde As Date, hasta As Date, Optional reg_real As Boolean? = Nothing, Optional conciliado As Boolean? = Nothing, Optional cuentaAFiltrarId As Integer = 0)
        lstLibroDiarioDisp = libro_diario.FillListDeudaPendienteProv(Proveedor.entidad_id, desde, hasta, reg_real, conciliado, cuentaAFiltrarId)
        Dim ordenPagos = orden_pago.FillListSinLiquidar(getConn, Proveedor.id, cuentaAFiltrarId)
        Dim ordenPagoIds = ordenPagos.Select(Function(x) x.id).Distinct.ToList
        ' Lines for all orders are fetched in one call by order id and then split per order in
        ' memory.
        Dim ordenPagoLineas = orden_pago_linea.FillListByOrdenPagoIds(ordenPagoIds, getConn)
        For Each ordPago In ordenPagos
            ordPago.lst_OrdenPagoLinea = ordenPagoLineas.FindAll(Function(x) x.orden_pago_id = ordPago.id)
            For Each liq In ordPago.lst_OrdenPagoLinea
                Dim ld = lstLibroDiarioDisp.Find(Function(li) li.id = liq.libro_diario_id)
                If ld IsNot Nothing Then
                    ' For the order being edited, a clone of the entry is selected with the line
                    ' amount as its selected amount and as haber. The original entry still gets
                    ' the amount added to debe.
                    If ordPago.id = OrdenPago.id Then
                        Dim ldClon = ld.Clone
                        ldClon.vImporteModificado = liq.importe
                        ldClon.debe = 0
                        ldClon.haber = liq.importe
                        ld.debe += liq.importe
                        If lstLibroDiarioSel.Exists(Function(li) li.id = liq.libro_diario_id) = False Then lstLibroDiarioSel.Add(ldClon)
                    Else
                        ' Lines of other orders add their amount to the entry's debe, and an entry
                        ' whose v_Importe reaches 0 leaves the open list.
                        ld.debe += liq.importe
                        If ld.v_Importe = 0 Then lstLibroDiarioDisp.Remove(ld)
                    End If
                Else
                    ' An entry missing from the open list but referenced by the current order is
                    ' rebuilt from the order line, so it still shows as selected.
                    If ordPago.id = OrdenPago.id Then
                        If lstLibroDiarioSel.Exists(Function(li) li.id = liq.libro_diario_id) = False Then lstLibroDiarioSel.Add(liq.crearLibroDiario)
                    End If
                End If
            Next
        Next
        ' Entries whose creditor amount rounds to zero cents, or that are already selected, are
        ' dropped, so no entry sits in both lists.
        lstLibroDiarioDisp.RemoveAll(Function(x) Math.Round(x.v_ImporteAcreedor, 2) = 0 OrElse lstLibroDiarioSel.Exists(Function(l) l.id = x.id))
        Dim lstLibroDiario = lstLibroDiarioDisp.Union(lstLibroDiarioSel).ToList
        Dim procesoIds = lstLibroDiario.Select(Function(x) x.proceso_id).Distinct.ToList
        Dim procesos = modEntities.proceso.FillListByProcesoIds(procesoIds, getConn)
        Dim facturas = modEntities.factura.FillListByProcesoIds(procesoIds, getConn)
        Dim ordenesPago = orden_pago.FillListByProcesoIds(procesoIds, getConn)
        ' Only non-zero card payment ids are queried.
        Dim ppt_ids = lstLibroDiario.Select(Function(x) x.vAdiPagoProvID).ToList.FindAll(Function(x) x <> 0).Distinct.ToList
        Dim ppts = pago_prov_tarjeta.FillListByPagoProvIds(ppt_ids, getConn)
        For Each r In lstLibroDiario
            r.Proceso = procesos.Find(Function(x) x.id = r.proceso_id)
            ' With an invoice, the label is its prefix, type and number. Otherwise an empty
            ' factura is attached, because CrearOrdenPagoSeleccion reads Proceso.Factura.id. The
            ' label then comes from another payment order on the same process, never the current
            ' one.
            Dim fac = facturas.Find(Function(x) x.proceso_id = r.proceso_id)
            If fac IsNot Nothing Then
                r.Proceso.Factura = fac
                r.vComprobante = r.Proceso.Factura.v_PrefijoTipoNro
            Else
                r.Proceso.Factura = New factura

                Dim op = ordenesPago.Find(Function(x) x.proceso_id = r.proceso_id AndAlso x.id <> OrdenPago.id)
                If op IsNot Nothing Then
                    r.vComprobante = "OP Nro: " & op.vNroOrden & " " & op.ProvRazonSocial
                End If
            End If
            If r.vAdiPagoProvID > 0 Then
                Dim ppt = ppts.Find(Function(x) x.id = r.vAdiPagoProvID)
                If ppt IsNot Nothing Then
                    r.vDetalle = ppt.TarjetaPlastico.vNroDescripcion
                End If
            End If
            ' When neither source gave a label, the entry's own comprobante text is used.
            If r.vComprobante.Trim.Length = 0 Then r.vComprobante = r.comprobante
            r.Proceso.Gasto = New gasto
        Next

    End Sub
    ''' <summary>
    ''' Re-selects from scratch: every selected entry returns to the open list. Entries are then
    ''' taken by earliest due date, with ties broken by cuota, and each receives the smaller of its
    ''' open amount and what remains. Example: montoAPagar 150 over entries with 100 and 80 open
    ''' gives 100, then 50, leaving 0 and stopping the loop.
    ''' </summary>
    Sub SeleccionarComprobantes(montoAPagar As Decimal)
        lstLibroDiarioDisp.AddRange(lstLibroDiarioSel)
        lstLibroDiarioSel.Clear()
        Dim importe_acum = lstLibroDiarioDisp.Where(Function(l) l.v_ImporteAcreedor > 0).Select(Function(l) l.v_ImporteAcreedor).Sum
        ' The loop runs over a ToList copy because entries are removed from lstLibroDiarioDisp
        ' inside it.
        For Each l In lstLibroDiarioDisp.OrderBy(Function(l1) l1.vencimiento).ThenBy(Function(l1) l1.cuota).ToList
            If l.v_ImporteAcreedor <= montoAPagar Then
                l.vImporteModificado = l.v_ImporteAcreedor
            Else
                l.vImporteModificado = montoAPagar
            End If
            montoAPagar -= l.vImporteModificado
            lstLibroDiarioSel.Add(l)
            lstLibroDiarioDisp.Remove(l)
            If montoAPagar = 0 Then Exit For
        Next
    End Sub
    ''' <summary>
    ''' For a saved order (id &gt; 0), lines are matched by the entry's lineaid and updated in
    ''' place, and unmatched entries are appended. For a new order, every selected entry appends a
    ''' new line.
    ''' </summary>
    Sub CrearOrdenPagoSeleccion()
        If OrdenPago.id = 0 Then OrdenPago.lst_OrdenPagoLinea = Nothing
        For Each l In lstLibroDiarioSel
            Dim linea As New orden_pago_linea
            If OrdenPago.id > 0 Then
                linea = OrdenPago.lst_OrdenPagoLinea.Find(Function(x) x.id = l.lineaid)
                If linea Is Nothing Then
                    linea = New orden_pago_linea
                    OrdenPago.lst_OrdenPagoLinea.Add(linea)
                End If
            Else
                OrdenPago.lst_OrdenPagoLinea.Add(linea)
            End If
            linea.importe = l.vImporteModificado
            ' For installment entries, the description is the display label plus " Cuota " and
            ' cuota_cuotas. A blank result falls back to the raw comprobante.
            linea.descripcion = l.vComprobante & IIf(l.cuota > 0, " Cuota " & l.cuota_cuotas, "")
            If linea.descripcion.Trim.Length = 0 Then
                linea.descripcion = l.comprobante
            Else
                ' For an entry without a process, the description becomes the process's
                ' comprobante. This happens when provider-applicable ANTICIPO payment forms exist
                ' and the entry's payment form is not one of them.
                If l.proceso_id = 0 Then
                    Dim lstFpAplicables = ClsEnumerados.Instancia.Formas_Pago.FindAll(Function(x) x.tipo = "ANTICIPO" And x.aplicable.ToUpper.Contains("PROVEEDOR"))
                    If lstFpAplicables IsNot Nothing AndAlso lstFpAplicables.Count > 0 Then
                        If lstFpAplicables.Exists(Function(x) x.id = l.Forma_pago.id) = False Then
                            linea.descripcion = l.Proceso.comprobante
                        End If
                    End If
                End If
            End If
            linea.factura_id = l.Proceso.Factura.id
            ' An existing ledger link is kept; only unlinked lines take the entry's id.
            If linea.libro_diario_id = 0 Then linea.libro_diario_id = l.id
            ' The remaining entry fields are stored as extra attributes on the line.
            linea.setAdicional("cuenta_id", l.cuenta_id)
            linea.setAdicional("comprobante", l.comprobante)
            linea.setAdicional("cuota", l.cuota)
            linea.setAdicional("cuotas", l.cuotas)
            linea.setAdicional("proceso_id", l.proceso_id)
            linea.setAdicional("pago_prov_id", l.vAdiPagoProvID)
            linea.setAdicional("vencimiento", l.vencimiento)
            linea.setAdicional("moneda_id", l.moneda_id)
            linea.setAdicional("conciliado", l.conciliado)
            linea.setAdicional("sucursal_id", l.sucursal_id)
        Next
    End Sub

    ''' <summary>
    ''' A "PAGO PROVEEDOR" process is created only when the order has provider payments or
    ''' retentions. Its id and the confirmation time FechaHora are then stamped on the order.
    ''' </summary>
    Sub PresistirOrdenPago()
        With OrdenPago
            Dim getProceso = (.lst_PagoProv.Count > 0 Or .lst_OrdenPagoRetencion.Count > 0)
            .empresa_id = ClsVariablesSesion.Instancia.Empresa.id
            If getProceso Then
                .Proceso = New proceso("PAGO PROVEEDOR", "", Nothing, "")
                .Proceso.fecha_operacion = .fechahora
                .proceso_id = .Proceso.Insert(getConn, gettrn)
                .confirmado = FechaHora
            End If
            ' The order is saved before its lines so that .id is available for each line's
            ' orden_pago_id.
            .InsertUpdate(getConn, gettrn)
            For Each l In .lst_OrdenPagoLinea
                l.orden_pago_id = .id
                l.InsertUpdate(getConn, gettrn)
            Next
            If getProceso Then
                Dim lstMonedas As New List(Of moneda)
                lstMonedas.Add(New moneda(1))
                ' Only payments not yet tied to a process (proceso_id 0) are linked to the new
                ' process and dated with the confirmation time.
                For Each ppv In .lst_PagoProv.FindAll(Function(x) x.proceso_id = 0)
                    ppv.proceso_id = .proceso_id
                    ppv.fecha = .confirmado
                    ppv.Update(getConn, gettrn)
                    lstMonedas.Add(ppv.Forma_pago.Moneda)
                Next
                ' Retentions are taken from lstOrdenPagoRetencion and are linked and dated in the
                ' same way as the payments.
                For Each ppv In lstOrdenPagoRetencion.FindAll(Function(x) x.proceso_id = 0)
                    ppv.proceso_id = .proceso_id
                    ppv.fecha = .confirmado
                    ppv.Update(getConn, gettrn)
                Next
                For Each mon In (From mo In lstMonedas Group By mo.id Into Group Select Group.First).ToList
                Next
            End If
        End With
    End Sub

End Class
