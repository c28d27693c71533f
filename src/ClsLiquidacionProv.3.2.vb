' Builds the list of outstanding supplier ledger entries for a settlement and reconciles it with
' the payment allocations held in lstPagoProvProceso. CargarComprobantes loads the entries, nets
' out other pending payments, adds entries for allocations already in this payment, keeps only
' entries tied to an invoice, expense or allocation, and applies each allocation's amount to the
' matching balances. CargarPagosFromProceso rebuilds allocations from the ledger lines, while
' InicializarModifPagoPendiente fills them from an existing payment order. AgregarRecargo and
' QuitarRecargo add and remove tax lines that are tracked in lstLDnuevos. The methods share
' lstLibroDiario, lstPagoProvProceso, lstFacturas and lstGastos.
Imports modEntities
Imports modFunciones
Imports modRecursos
Imports MySql.Data.MySqlClient

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Public Sub CargarComprobantes(desde As Date, hasta As Date)

        lstLibroDiario = libro_diario.FillListDeudaPendienteProv(Proveedor.entidad_id, desde, hasta)

        ' Entity ids are made distinct so all entities load in one query; an entry whose entity is
        ' not found gets Nothing.
        Dim LstEntidadIds = lstLibroDiario.Select(Function(x) x.entidad_id).Distinct.ToList
        Dim LstEntidad = entidad.FillListByEntidadIds(LstEntidadIds, getConn)

        For Each ld In lstLibroDiario
            ld.Entidad = LstEntidad.Find(Function(x) x.entidad_id = ld.entidad_id)
        Next

        ' Amounts already committed by other pending payments raise debe on the first entry with
        ' the same process; an entry whose v_Importe becomes zero then leaves the list.
        Dim LstPPP = pago_prov_proceso.FillListPendientes(Proveedor.id, getConn)

        For Each ppp In LstPPP
            Dim ld As libro_diario = lstLibroDiario.Find(Function(x) x.proceso_id = ppp.proceso_id)

            If Not ld Is Nothing Then
                ld.debe += ppp.apagar
                If ld.v_Importe = 0 Then
                    lstLibroDiario.Remove(ld)
                End If

            End If

        Next
        ' Ledger lines for processes already allocated in this payment are loaded, limited to the
        ' supplier parent account, and zeroed so that the loop at the end rebuilds their balance
        ' only from the allocations.
        If lstPagoProvProceso.Count > 0 Then

            Dim lstProcesoId = lstPagoProvProceso.Select(Function(x) x.proceso_id).ToList
            Dim lstLD = libro_diario.FillListByProcesoIds(lstProcesoId, getConn)

            Dim codigoCuentaMadre = parametro.GetValor("CUENTA MADRE PROVEEDOR", 21100000, "Cuenta madre de deuda con el proveedor (pasivo)")
            lstLD = lstLD.FindAll(Function(x) x.Cuenta.SoloCodigos(codigoCuentaMadre)).ToList

            For Each ld In lstLD
                ld.debe = 0
                ld.haber = 0
                If Not lstLibroDiario.Exists(Function(x) x.proceso_id = ld.proceso_id) Then
                    lstLibroDiario.Add(ld)
                End If
            Next

        End If
        ' These lookups feed the filter below and Setear_v_Comprobante.
        lstFacturas = modEntities.factura.FillListByProcesoIds(lstLibroDiario.Select(Function(x) x.proceso_id).ToList, getConn)
        lstGastos = gasto.FillListByProcesoIds(lstLibroDiario.Select(Function(x) x.proceso_id).ToList, getConn)

        Dim lstProcesoIds As New List(Of Integer)
        lstProcesoIds.AddRange(lstFacturas.Select(Function(x) x.proceso_id).ToList)
        lstProcesoIds.AddRange(lstGastos.Select(Function(x) x.proceso_id).ToList)

        ' An allocation with no ledger entry gets a synthetic one whose grouping keys match the
        ' allocation, so the balance query below still finds it.
        For Each ppp In lstPagoProvProceso.Where(Function(p) Not lstLibroDiario.Exists(Function(ld) ld.proceso_id = p.proceso_id)).ToList
            Dim ld As New libro_diario
            ld.proceso_id = ppp.proceso_id
            ld.cuota = ppp.cuota
            ld.reg_real = ppp.reg_real
            ld.conciliado = ppp.conciliado
            ld.moneda_id = ppp.apagar_moneda_id
            ld.comprobante = ppp.Proceso.comprobante
            ld.vencimiento = ppp.Proceso.fechahora
            ld.cuenta_id = ppp.cuenta_id
            lstLibroDiario.Add(ld)
            lstProcesoIds.Add(ppp.proceso_id)
        Next
        ' An entry survives only if an invoice or expense exists for its process, or if it was
        ' just built from an allocation.
        lstLibroDiario.RemoveAll(Function(ld) Not lstProcesoIds.Contains(ld.proceso_id))

        For Each ppp In lstPagoProvProceso
            Setear_v_Comprobante(ppp)

            ' Entries are grouped by process, conciliado, reg_real, currency and instalment, and
            ' only the group matching the allocation is kept; adjustments go to the group's first
            ' entry.
            Dim query =
                From ld In lstLibroDiario
                Group ld By ld.proceso_id, ld.conciliado, ld.reg_real, ld.moneda_id, ld.cuota Into Group
                Where proceso_id = ppp.proceso_id AndAlso conciliado = ppp.conciliado AndAlso reg_real = ppp.reg_real AndAlso moneda_id = ppp.apagar_moneda_id AndAlso cuota = ppp.cuota
                Select New With {.debe = Group.Sum(Function(x) x.debe), .haber = Group.Sum(Function(x) x.haber), .ld = Group.First}


            Dim lstSaldos = query.ToList
            For Each saldos In lstSaldos
                ' Example with debe 100, haber 0: apagar 30 leaves debe 70; apagar 120 gives haber
                ' 120 minus that entry's debe and debe 0. When haber is at least debe, apagar
                ' simply adds to haber.
                If saldos.debe > saldos.haber Then
                    If saldos.debe - ppp.apagar > 0 Then
                        saldos.ld.debe -= ppp.apagar

                    Else
                        saldos.ld.haber += ppp.apagar - saldos.ld.debe
                        saldos.ld.debe = 0
                    End If
                Else
                    saldos.ld.haber += ppp.apagar
                End If

            Next

        Next
    End Sub

    Public Sub CargarPagosFromProceso()
        ' Allocations are rebuilt by grouping on account, reg_real and conciliado; the amount is
        ' the summed v_ImporteAcreedor, but the process and currency come from the group's first
        ' entry. All are tied to the current PagoProv.
        lstPagoProvProceso.Clear()
        For Each saldos In (From ld In lstLibroDiario
                            Group ld By ld.cuenta_id, ld.reg_real, ld.conciliado Into Group
                            Select New With {.ld = Group.First, .v_ImporteAcreedor = Group.ToList.Sum(Function(x) x.v_ImporteAcreedor)}).ToList
            Dim ppp As New pago_prov_proceso
            ppp.apagar = saldos.v_ImporteAcreedor
            ppp.apagar_moneda_id = saldos.ld.Cuenta.moneda_id
            ppp.reg_real = saldos.ld.reg_real
            ppp.conciliado = saldos.ld.conciliado
            ppp.Pago_prov = PagoProv
            ppp.proceso_id = saldos.ld.proceso_id
            lstPagoProvProceso.Add(ppp)
        Next
    End Sub

    ''' <summary>
    ''' Returns an empty factura instead of Nothing when the process has no invoice.
    ''' </summary>
    Public Function getFactura(proceso_id As Integer) As factura
        Dim f As factura = lstFacturas.Find(Function(x) x.proceso_id = proceso_id)
        If Not f Is Nothing Then
            Return f
        Else
            Return New factura
        End If
    End Function

    ''' <summary>
    ''' The current LibroDiario is cloned as a template. Each tax adds a debit line to the tax's
    ''' account, dated at the invoice date, and a credit line for the total goes back to the
    ''' original account. Example: taxes 10 and 5 give debits of 10 and 5 and a credit of 15. The
    ''' credit line is also added to lstLibroDiario and returned.
    ''' </summary>
    Public Function AgregarRecargo(lstFacturaImpuestos As List(Of factura_impuesto)) As libro_diario

        Factura.lst_FacturaImpuesto.AddRange(lstFacturaImpuestos)

        Dim ldNeto As libro_diario = LibroDiario.Clone
        ldNeto.id = 0
        ldNeto.debe = 0
        ldNeto.haber = 0
        Dim TotalImpuestos As Decimal = 0
        For Each fi In lstFacturaImpuestos
            ldNeto.cuenta_id = fi.Impuesto.cuenta_id
            ldNeto.debe = fi.importe
            ldNeto.vencimiento = Factura.fecha
            ' ldNeto is reused on each pass, so a clone must be stored.
            lstLDnuevos.Add(ldNeto.Clone)
            TotalImpuestos += fi.importe
        Next
        Dim LDtotal As libro_diario = ldNeto.Clone
        LDtotal.debe = 0
        LDtotal.haber = TotalImpuestos
        LDtotal.cuenta_id = LibroDiario.cuenta_id

        lstLDnuevos.Add(LDtotal)

        lstLibroDiario.Add(LDtotal)

        Return LDtotal

    End Function
    ''' <summary>
    ''' Unsaved taxes, those with factura_id 0, are removed. Every tracked line of the current
    ''' invoice's process is dropped, and the last one also found in lstLibroDiario is returned;
    ''' with none, an empty libro_diario is returned.
    ''' </summary>
    Public Function QuitarRecargo() As libro_diario
        Dim ld As New libro_diario
        Factura.lst_FacturaImpuesto.RemoveAll(Function(x) x.factura_id = 0)

        ' FindAll returns a separate list, so removing from lstLDnuevos inside the loop is
        ' allowed.
        For Each ldr In lstLDnuevos.FindAll(Function(x) x.proceso_id = Factura.proceso_id)
            lstLDnuevos.Remove(ldr)
            If lstLibroDiario.Exists(Function(x) x.sigIgual(ldr)) Then
                lstLibroDiario.Remove(ldr)
                ld = ldr
            End If
        Next
        Return ld
    End Function

    ''' <summary>
    ''' Collects allocations from every payment and retention of the existing order, links each back
    ''' to its parent by id, and marks the order for update with "U".
    ''' </summary>
    Public Sub InicializarModifPagoPendiente()
        lstOrdenPagoRetencion = OrdenPago.lst_OrdenPagoRetencion

        For Each pp In OrdenPago.lst_PagoProv
            lstPagoProvProceso.AddRange(pp.lst_PagoProvProceso)
        Next

        For Each orp In OrdenPago.lst_OrdenPagoRetencion
            lstPagoProvProceso.AddRange(orp.lst_PagoProvProceso)
        Next

        For Each ppp In lstPagoProvProceso
            If ppp.pago_prov_id > 0 Then
                ppp.Pago_prov = OrdenPago.lst_PagoProv.Find(Function(x) x.id = ppp.pago_prov_id)
            End If

            If ppp.retencion_id > 0 Then
                ppp.OrdenPagoRetencion = lstOrdenPagoRetencion.Find(Function(x) x.id = ppp.retencion_id)
            End If
        Next
        OrdenPago.EstadoFila = "U"c
    End Sub


    ''' <summary>
    ''' Display text comes from the invoice if there is one, otherwise from the expense, otherwise
    ''' from the process comprobante.
    ''' </summary>
    Protected Sub Setear_v_Comprobante(ByRef ppp As pago_prov_proceso)
        Dim f = lstFacturas.Find(Function(x) x.proceso_id = ppp.proceso_id)
        If Not f Is Nothing Then
            ppp.v_Comprobante = f.v_PrefijoTipo & " " & f.nro_factura
        Else
            Dim g = lstGastos.Find(Function(x) x.proceso_id = ppp.proceso_id)
            If Not g Is Nothing Then
                ppp.v_Comprobante = "Fc " & g.tipo & " " & g.comprobante
            Else
                ppp.v_Comprobante = ppp.Proceso.comprobante
            End If


        End If
    End Sub


    ''' <summary>
    ''' Column names carry flags by position: index 1 is R for reg_real, index 2 is C for
    ''' conciliado, and the digits from index 3 up to "__" give the currency id; "_RC2__x" yields
    ''' both flags and currency 2.
    ''' </summary>
    Public Function ColumnaConciliada(nombreColumna As String) As Boolean
        Return (nombreColumna.Contains("__") AndAlso nombreColumna.Substring(2, 1) = "C")
    End Function

    Public Function ColumnaRegReal(nombreColumna As String) As Boolean
        Return (nombreColumna.Contains("__") AndAlso nombreColumna.Substring(1, 1) = "R")
    End Function

    ''' <summary>
    ''' An empty moneda is returned when the id is not numeric or is not in the currency list.
    ''' </summary>
    Public Function ColumnaMoneda(nombreColumna As String) As moneda
        If nombreColumna.Contains("__") Then
            Dim moneda_id = nombreColumna.Substring(3, nombreColumna.IndexOf("__") - 3)
            If IsNumeric(moneda_id) Then
                Dim m = ClsEnumerados.Instancia.lst_Moneda.Find(Function(x) x.id = moneda_id)
                If Not m Is Nothing Then
                    Return m
                End If
            End If
        End If
        Return New moneda
    End Function

    Public Function getPagosRetenciones()
        Return orden_pago.getPagosRetenciones(OrdenPago.lst_PagoProv, lstOrdenPagoRetencion)
    End Function

    Public Function TomarCreditoAFavor() As Decimal
        ' p is debt minus paid, which is negative on overpayment, so the dialog proposes the
        ' surplus as a positive default.
        Dim p = PagoProvProceso.v_deuda - PagoProvProceso.v_pagado
        Dim np = p * -1
        Dim Text As String = np
        Using frm As New FrmIngresar("Indique el monto a tomar a favor", "Crédito a favor", Text, "D", p * -1)
        ' On OK a new PagoProv using the credit-in-favour payment form is created with amount
        ' zero, and the entered value held in frm.Tag is returned; cancelling returns 0.
        If (frm.ShowDialog() = DialogResult.OK) Then
            PagoProv = New pago_prov
            PagoProv.Forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.SoloCodigos(Cuentas.CREDITO_FAVOR_PROV))
            PagoProv.forma_pago_id = PagoProv.Forma_pago.id
            PagoProv.fecha = FechaHoy
            PagoProv.importe = 0
            PagoProv.conciliado = PagoProvProceso.conciliado
            Return frm.Tag
        End If
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' Adds up pre-VAT line subtotals from the saved invoices of the selected entries; when that
    ''' total is zero, the modified amounts of those entries are used instead.
    ''' </summary>
    Private Function CalcularTotalSinIVA() As Decimal
        Dim TotalSinIva As Decimal = 0
        For Each ld In lstLibroDiarioSel
            If Not ld.Proceso.Factura Is Nothing AndAlso ld.Proceso.Factura.id <> 0 Then
                TotalSinIva += ld.Proceso.Factura.lst_FacturaLinea.Sum(Function(x) x.vSubtotalSinIva)
            End If
        Next
        If TotalSinIva = 0 Then
            TotalSinIva = lstLibroDiarioSel.Sum(Function(x) x.vImporteModificado)
        End If
        Return TotalSinIva
    End Function

End Class
