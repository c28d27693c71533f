' Builds a supplier payment order from the supplier's open ledger entries and saves it.
' CargarComprobantesDisponibles loads the pending entries and subtracts what unsettled payment
' orders already cover. It then splits them into lstLibroDiarioDisp (available) and
' lstLibroDiarioSel (already on OrdenPago), and attaches process, invoice, order and card data
' through batch lookups. SeleccionarComprobantes spreads an amount over the entries,
' CrearOrdenPagoSeleccion turns the selection into order lines, and PresistirOrdenPago writes
' everything through the base class connection and transaction. The three after loading work on
' the same two lists and OrdenPago, so they are meant to run in that order.
Imports System.Windows.Forms
Imports modEntities
Imports MySql.Data.MySqlClient

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Public Sub CargarComprobantesDisponibles(ByVal desde As Date, ByVal hasta As Date, Optional reg_real As Boolean? = Nothing, Optional conciliado? As Boolean = Nothing, Optional cuentaAFiltrarId As Integer = 0)
        ' Replaces the available list with the supplier's pending entries between the dates,
        ' passing the optional filters straight through.
        lstLibroDiarioDisp = libro_diario.FillListDeudaPendienteProv(Proveedor.entidad_id, desde, hasta, reg_real, conciliado, cuentaAFiltrarId)

        '//ordenes de pago
        Dim lstOrdenPago As List(Of orden_pago) = orden_pago.FillListSinLiquidar(MyBase.getConn, Proveedor.id, cuentaAFiltrarId)
        ' Gathers the order ids so the lines of all these orders come back in one query instead of
        ' one per order.
        Dim lstOrdenPagoIds As List(Of Integer) = lstOrdenPago.Select(Function(x) x.id).Distinct.ToList
        Dim lstOrdenPagoLinea As List(Of orden_pago_linea) = orden_pago_linea.FillListByOrdenPagoIds(lstOrdenPagoIds, MyBase.getConn)

        For Each liq As orden_pago In lstOrdenPago
            liq.lst_OrdenPagoLinea = lstOrdenPagoLinea.FindAll(Function(x) x.orden_pago_id = liq.id)
            For Each lin As orden_pago_linea In liq.lst_OrdenPagoLinea
                ' A line points at its ledger entry through liquidado_id, which is matched against
                ' the entry's id.
                Dim ldisp As libro_diario = lstLibroDiarioDisp.Find(Function(x) x.getID = lin.liquidado_id)
                If ldisp IsNot Nothing Then
                    ' For a line of the order being edited, a copy goes into the selection
                    ' carrying the line amount as haber. The original's debe grows by the same
                    ' amount so its open balance leaves this order out. Example: a line of 400
                    ' gives a selected copy of 400 and adds 400 to the original's debe.
                    If liq.id = OrdenPago.id Then
                        Dim lSel As libro_diario = ldisp.Clone
                        lSel.vImporteModificado = lin.importe
                        lSel.debe = 0
                        lSel.haber = lin.importe
                        ldisp.debe += lin.importe
                        If Not lstLibroDiarioSel.Exists(Function(x) x.getID = lSel.getID) Then
                            lstLibroDiarioSel.Add(lSel)
                        End If
                    Else
                        ' A line from another unsettled order only reduces what is available, and
                        ' the entry drops out once v_Importe reaches zero.
                        ldisp.debe += lin.importe
                        If ldisp.v_Importe = 0 Then lstLibroDiarioDisp.Remove(ldisp)
                    End If
                Else
                    ' The entry is no longer pending but belongs to this order, so it is rebuilt
                    ' from the line and the order still shows it while being edited.
                    If liq.id = OrdenPago.id Then
                        If Not lstLibroDiarioSel.Exists(Function(x) x.getID = lin.liquidado_id) Then
                            lstLibroDiarioSel.Add(lin.crearLibroDiario)
                        End If
                    End If
                End If
            Next
        Next


        ' Drops entries whose creditor balance rounds to zero at two decimals, and any entry
        ' already selected, so no id appears in both lists.
        lstLibroDiarioDisp.RemoveAll(Function(x) Math.Round(x.v_ImporteAcreedor, 2) = 0 OrElse lstLibroDiarioSel.Exists(Function(y) y.getID = x.getID))
        Dim lstComUnion1 As List(Of libro_diario) = lstLibroDiarioDisp.Union(lstLibroDiarioSel).ToList
        ' Related data is fetched once per distinct proceso_id for the combined list rather than
        ' per entry.
        Dim lstComUnionProcesoIds As List(Of Integer) = lstComUnion1.Select(Function(x) x.proceso_id).Distinct.ToList
        Dim lstProc As List(Of proceso) = proceso.FillListByProcesoIds(lstComUnionProcesoIds, MyBase.getConn)
        Dim lstFact As List(Of factura) = factura.FillListByProcesoIds(lstComUnionProcesoIds, MyBase.getConn)
        Dim lstOrdPagCajero As List(Of orden_pago) = orden_pago.FillListByProcesoIds(lstComUnionProcesoIds, MyBase.getConn)
        Dim lstPagProvIds As List(Of Integer) = lstComUnion1.Select(Function(x) x.vAdiPagoProvID).ToList
        ' Zero means the entry has no supplier payment, so it is left out of the card lookup.
        lstPagProvIds = lstPagProvIds.FindAll(Function(x) x <> 0).Distinct.ToList
        Dim lstPagoProvTarj As List(Of pago_prov_tarjeta) = pago_prov_tarjeta.FillListByPagoProvIds(lstPagProvIds, MyBase.getConn)

        For Each ld As libro_diario In lstComUnion1
            ld.Proceso = lstProc.Find(Function(x) x.id = ld.proceso_id)
            Dim fact As factura = lstFact.Find(Function(x) x.proceso_id = ld.proceso_id)
            If fact IsNot Nothing Then
                ld.Proceso.Factura = fact
                ' The voucher text comes from the invoice when one exists; otherwise it comes from
                ' a payment order on the same process.
                ld.vComprobante = ld.Proceso.Factura.v_PrefijoTipoNro
            Else
                ld.Proceso.Factura = New factura
                Dim ordp As orden_pago = lstOrdPagCajero.Find(Function(x) x.proceso_id = ld.proceso_id)
                If ordp IsNot Nothing Then
                    ld.vComprobante = "OP Nro: " & ordp.vNroOrden & " " & ordp.ProvRazonSocial
                End If
            End If

            If ld.vAdiPagoProvID > 0 Then
                Dim pp As pago_prov_tarjeta = lstPagoProvTarj.Find(Function(x) x.pago_prov_id = ld.vAdiPagoProvID)
                If pp IsNot Nothing Then
                    ld.vDetalle = pp.TarjetaPlastico.vNroDescripcion
                End If
            End If

            ' Falls back to the entry's own comprobante when no lookup produced a voucher text.
            If ld.vComprobante.Trim.Length = 0 Then
                ld.vComprobante = ld.comprobante
            End If

            ld.Proceso.Gasto = New gasto
        Next

    End Sub

    ''' <summary>
    ''' Puts every selected entry back into the available list, then refills the selection greedily
    ''' by earliest vencimiento and then cuota. Example: with 1500 to pay and entries of 1000 and
    ''' 800, the first takes 1000, the second 500, and the loop stops.
    ''' </summary>
    Public Sub SeleccionarComprobantes(montoAPagar As Decimal)
        lstLibroDiarioDisp.AddRange(lstLibroDiarioSel)
        lstLibroDiarioSel.Clear()
        ' Iterates over a ToList copy, so removing entries from lstLibroDiarioDisp inside the loop
        ' is allowed.
        For Each ld As libro_diario In lstLibroDiarioDisp.OrderBy(Function(l) l.vencimiento).ThenBy(Function(l) l.cuota).ToList
            If ld.v_ImporteAcreedor <= montoAPagar Then
                ld.vImporteModificado = ld.v_ImporteAcreedor
            Else
                ld.vImporteModificado = montoAPagar
            End If
            montoAPagar -= ld.vImporteModificado
            lstLibroDiarioSel.Add(ld)
            lstLibroDiarioDisp.Remove(ld)
            If montoAPagar = 0 Then Exit For
        Next
    End Sub

    Public Sub CrearOrdenPagoSeleccion()
        ' For an unsaved order (id 0) the existing line list is dropped, and each selected entry
        ' is appended as a fresh line.
        If OrdenPago.id = 0 Then OrdenPago.lst_OrdenPagoLinea = Nothing
        For Each ld As libro_diario In lstLibroDiarioSel
            Dim lin As New orden_pago_linea
            ' A saved order reuses the line already pointing at the same entry, so saving updates
            ' that row instead of duplicating it.
            If OrdenPago.id > 0 Then
                lin = OrdenPago.lst_OrdenPagoLinea.Find(Function(x) x.liquidado_id = ld.getID)
                If lin Is Nothing Then
                    lin = New orden_pago_linea
                    OrdenPago.lst_OrdenPagoLinea.Add(lin)
                End If
            Else
                OrdenPago.lst_OrdenPagoLinea.Add(lin)
            End If
            lin.importe = ld.vImporteModificado
            ' Appends the installment text only when cuota is above zero.
            lin.descripcion = ld.vComprobante & IIf(ld.cuota > 0, " Cuota " & ld.cuota_cuotas, "")
            If lin.descripcion.Trim.Length = 0 Then
                lin.descripcion = ld.comprobante
            ElseIf ld.proceso_id = 0 Then
                '//si es un anticipo no hay proceso disponible
                Dim antFormaPago As List(Of forma_pago) = ClsEnumerados.Instancia.Formas_Pago.FindAll(Function(x) x.tipo = "ANTICIPO" And x.aplicable.ToUpper.Contains("PROVEEDOR"))
                ' Advances have no process. Their description is swapped for the process
                ' comprobante unless the entry's comprobante begins a supplier ANTICIPO payment
                ' method description.
                If antFormaPago IsNot Nothing AndAlso antFormaPago.Count > 0 Then
                    If Not antFormaPago.Exists(Function(x) x.tipo = "ANTICIPO" And x.aplicable.ToUpper.Contains("PROVEEDOR") And x.descripcion.ToUpper.StartsWith(ld.comprobante.ToUpper)) Then
                        lin.descripcion = ld.Proceso.comprobante
                    End If
                End If
            End If
            lin.factura_id = ld.Proceso.Factura.id
            ' Copies the ledger context onto the line as additional values, with vencimiento
            ' stored as a string and conciliado as an integer.
            lin.setAdicional("cuenta_id", ld.cuenta_id)
            lin.setAdicional("comprobante", ld.comprobante)
            lin.setAdicional("cuota", ld.cuota)
            lin.setAdicional("cuotas", ld.cuotas)
            lin.setAdicional("proceso_id", ld.proceso_id)
            lin.setAdicional("pago_prov_id", ld.vAdiPagoProvID)
            lin.setAdicional("vencimiento", CStr(ld.vencimiento))
            lin.setAdicional("moneda_id", ld.moneda_id)
            lin.setAdicional("conciliado", CInt(ld.conciliado))
            lin.setAdicional("sucursal_id", ld.sucursal_id)
        Next
    End Sub

    Public Sub PresistirOrdenPago()
        With OrdenPago
            ' A new PAGO PROVEEDOR process is created only when payments or retentions exist. It
            ' is inserted first so its id is available to the order, the payments and the
            ' retentions, and confirmado records the confirmation time.
            Dim aFiltrarMon As Boolean = .lst_PagoProv.Count > 0 Or .lst_OrdenPagoRetencion.Count > 0
            .empresa_id = ClsVariablesSesion.Instancia.Empresa.id

            If aFiltrarMon Then
                .Proceso = New proceso("PAGO PROVEEDOR", "", Date.MinValue, "")
                .Proceso.fecha_operacion = .fechahora
                .proceso_id = .Proceso.Insert(MyBase.getConn, MyBase.gettrn)
                .confirmado = ClsMain.FechaHora
            End If

            ' The order is saved before its lines because each line needs the order id.
            .InsertUpdate(MyBase.getConn, MyBase.gettrn)
            For Each lin As orden_pago_linea In .lst_OrdenPagoLinea
                lin.orden_pago_id = .id
                lin.InsertUpdate(MyBase.getConn, MyBase.gettrn)
            Next
            If aFiltrarMon Then
                Dim mnCole As New List(Of moneda)
                mnCole.Add(New moneda(1)) 'peso
                ' Only payments not yet tied to a process are linked to the new one and dated with
                ' confirmado.
                For Each pp As pago_prov In .lst_PagoProv.FindAll(Function(x) x.proceso_id = 0)
                    pp.proceso_id = .proceso_id
                    pp.fecha = .confirmado
                    pp.Update(MyBase.getConn, MyBase.gettrn)
                    mnCole.Add(pp.Forma_pago.Moneda)
                Next
                ' Retentions in lstOrdenPagoRetencion without a process get the same process id
                ' and date.
                For Each op As orden_pago_retencion In lstOrdenPagoRetencion.FindAll(Function(x) x.proceso_id = 0)
                    op.proceso_id = .proceso_id
                    op.fecha = .confirmado
                    op.Update(MyBase.getConn, MyBase.gettrn)
                Next
                For Each mon As moneda In mnCole.GroupBy(Function(m) m.id, Function(id, b) New With {.id = id, .Group = b}).Select(Function(b) b.Group.First).ToList
                Next

            End If
        End With
    End Sub
End Class
