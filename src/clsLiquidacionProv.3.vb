' Builds and reconciles what a payment order to one supplier owes and pays. CargarComprobantes
' loads the supplier's pending ledger entries, nets off saved pending payments, and adds
' balance-only processes. It keeps only processes backed by an invoice, an expense or a payment
' allocation, then applies each allocation against the grouped debit and credit. lstLibroDiario,
' lstFacturas, lstGastos, lstPagoProvProceso and lstLDnuevos are shared state across the class.
' lstPagoProvProceso must already be filled, for example by InicializarModifPagoPendiente, before
' CargarComprobantes runs. Other members rebuild allocations from ledger rows, add or remove
' surcharge entries, decode grid column names and take credit in favor.
Imports modEntities
Imports modFunciones
Imports MySql.Data.MySqlClient

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Public Sub CargarComprobantes(desde As Date, hasta As Date)
        ' Replaces lstLibroDiario with the supplier entity's pending debt entries for the date
        ' range.
        lstLibroDiario = libro_diario.FillListDeudaPendienteProv(Proveedor.entidad_id, desde, hasta, Nothing, Nothing, 0)
        Dim lstEntidadId = lstLibroDiario.Select(Function(x) x.entidad_id).Distinct.ToList
        ' Fetches all distinct entities in one call; the loop below then attaches each entry's
        ' entity by id.
        Dim lstEntidad = entidad.FillListByEntidadIds(lstEntidadId, getConn)

        For Each item As libro_diario In lstLibroDiario
            item.Entidad = lstEntidad.Find(Function(x) x.id = item.entidad_id)
        Next
        'Obtengo las OP guardadas para asignarles lo pagado a las transferencias o cheques
        Dim lstPagos = pago_prov_proceso.FillListPendientes(Proveedor.id, getConn)
        ' Each saved pending payment increases the debit of the first entry with the same process,
        ' and that entry is dropped once its v_Importe reaches zero.
        For Each item As pago_prov_proceso In lstPagos
            Dim itemNew = lstLibroDiario.Find(Function(x) x.proceso_id = item.proceso_id)
            If Not itemNew Is Nothing Then
                With itemNew
                    .debe += item.apagar
                End With
                If itemNew.v_Importe = 0 Then
                    lstLibroDiario.Remove(itemNew)
                End If
            End If
        Next
        ' Adds processes that current allocations reference but that have no pending debt, such as
        ' an amount paid from balance.
        If lstPagoProvProceso.Count > 0 Then
            'Obtengo las OP guardadas para asignarles lo abonado de SALDO 
            Dim lstProcesoId = lstPagoProvProceso.Select(Function(x) x.proceso_id).ToList
            Dim lstLDProcesos = libro_diario.FillListByProcesoIds(lstProcesoId, getConn)
            Dim cuentaMadre = parametro.GetValor("CUENTA MADRE PROVEEDOR", 21100000, "Cuenta madre de deuda con el proveedor (pasivo)")
            ' Keeps only rows whose account starts with the parent account; with the default
            ' 21100000, account 2110000012 matches, while 21100010 does not.
            lstLDProcesos = lstLDProcesos.FindAll(Function(x) Mid(x.cuenta_id, 1, cuentaMadre.Length) = cuentaMadre).ToList
            For Each item As libro_diario In lstLDProcesos
                ' Debit and credit are zeroed so these rows carry only what the allocation step
                ' below assigns; a process already in the list is not added twice.
                item.debe = 0
                item.haber = 0
                If Not lstLibroDiario.Exists(Function(x) x.proceso_id = item.proceso_id) Then
                    lstLibroDiario.Add(item)
                End If
            Next
        End If

        ' Invoices and expenses are looked up for every process now in the list; they drive both
        ' the filter below and Setear_v_Comprobante.
        lstFacturas = factura.FillListByProcesoIds(lstLibroDiario.Select(Function(x) x.proceso_id).ToList, getConn)
        lstGastos = gasto.FillListByProcesoIds(lstLibroDiario.Select(Function(x) x.proceso_id).ToList, getConn)

        ' Whitelist of processes that survive: those with an invoice or expense, plus the
        ' allocation-only processes added below.
        Dim lstProcesoNoRepetidosId As New List(Of Integer)
        lstProcesoNoRepetidosId.AddRange(lstFacturas.Select(Function(x) x.proceso_id).ToList)
        lstProcesoNoRepetidosId.AddRange(lstGastos.Select(Function(x) x.proceso_id).ToList)

        'Agrego los pagos que NO estan dentro de un comprobante, ej: SALDO A FAVOR o PAGO DIRECTO
        For Each item In lstPagoProvProceso.Where(Function(p) Not lstLibroDiario.Exists(Function(r) r.proceso_id = p.proceso_id)).ToList
            ' A synthetic entry for an allocation whose process has no ledger row, carrying its
            ' grouping keys so the allocation loop can match it.
            Dim newItem As New libro_diario
            newItem.proceso_id = item.proceso_id
            newItem.cuota = item.cuota
            newItem.reg_real = item.reg_real
            newItem.conciliado = item.conciliado
            newItem.moneda_id = item.apagar_moneda_id
            newItem.comprobante = item.Proceso.comprobante
            newItem.vencimiento = item.Proceso.fechahora
            newItem.cuenta_id = item.cuenta_id
            lstLibroDiario.Add(newItem)
            lstProcesoNoRepetidosId.Add(item.proceso_id)
        Next

        ' Drops every entry whose process is not in the whitelist, including balance rows loaded
        ' above that have no invoice or expense.
        lstLibroDiario.RemoveAll(
            Function(x)
                Return Not lstProcesoNoRepetidosId.Contains(x.proceso_id)
            End Function)


        ''colocar el Comprobante del pago
        For Each item As pago_prov_proceso In lstPagoProvProceso
            Setear_v_Comprobante(item)

            'Comparar el importe a asignar con el debe del libro_diario por grupo de comprobante
            Dim lstLDSumarizada = From ld In lstLibroDiario
                                  Group By ld.proceso_id, ld.conciliado, ld.reg_real, ld.moneda_id, ld.cuota Into Group
                                  Where proceso_id = item.proceso_id And conciliado = item.conciliado And reg_real = item.reg_real And cuota = item.cuota And moneda_id = item.cuenta.moneda_id
                                  Select debe = Group.Sum(Function(x) x.debe), haber = Group.Sum(Function(x) x.haber), Group.First
            ' Groups match on process, conciliado, reg_real, cuota and the currency of the
            ' allocation's account. The test uses group sums but only the group's first row is
            ' changed. For example, with debit 100 and a payment of 30, the first row's debit
            ' becomes 70. With a payment of 120 against a debit of 100, credit gains 20 and debit
            ' becomes 0.
            For Each PagoProcesoNew In lstLDSumarizada.ToList
                If PagoProcesoNew.debe > PagoProcesoNew.haber Then
                    If (PagoProcesoNew.debe - item.apagar) > 0 Then
                        PagoProcesoNew.First.debe -= item.apagar
                    Else
                        PagoProcesoNew.First.haber += item.apagar - PagoProcesoNew.First.debe
                        PagoProcesoNew.First.debe = 0
                    End If
                Else
                    PagoProcesoNew.First.haber += item.apagar
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds allocations from the ledger, one per account, reg_real and conciliado group. The
    ''' amount is the sum of v_ImporteAcreedor, and the currency and proceso_id come from the
    ''' group's first row. Each allocation is linked to the current PagoProv.
    ''' </summary>
    Public Sub CargarPagosFromProceso()
        lstPagoProvProceso.Clear()

        Dim lstLibroDiarioGrouped = From ld In lstLibroDiario
                                    Group By ld.cuenta_id, ld.reg_real, ld.conciliado Into Group
                                    Select Group.First, v_ImporteAcreedor = Group.ToList.Sum(Function(x) x.v_ImporteAcreedor)

        For Each item In lstLibroDiarioGrouped.ToList
            Dim newItem As New pago_prov_proceso
            newItem.apagar = item.v_ImporteAcreedor
            newItem.apagar_moneda_id = item.First.Cuenta.moneda_id
            newItem.reg_real = item.First.reg_real
            newItem.conciliado = item.First.conciliado
            newItem.Pago_prov = PagoProv
            newItem.proceso_id = item.First.proceso_id
            lstPagoProvProceso.Add(newItem)
        Next
    End Sub


    ''' <summary>
    ''' Never returns Nothing; an empty factura stands for a process with no loaded invoice.
    ''' </summary>
    Public Function getFactura(proceso_id As Integer) As factura
        Dim miFactura = lstFacturas.Find(Function(x) x.proceso_id = proceso_id)
        If Not miFactura Is Nothing Then
            Return miFactura
        End If
        Return New factura
    End Function

    ''' <summary>
    ''' Appends the taxes to the current invoice and adds one debit entry per tax in that tax's
    ''' account, dated at the invoice date. A single credit entry for their total is then added on
    ''' LibroDiario's account. Taxes of 10 and 5 yield debits of 10 and 5 and a credit of 15. Each
    ''' row is a clone with id 0, so added rows are independent. An empty list still adds a zero
    ''' credit.
    ''' </summary>
    Public Function AgregarRecargo(lstFacturaImpuestos As List(Of factura_impuesto)) As libro_diario
        Factura.lst_FacturaImpuesto.AddRange(lstFacturaImpuestos)
        Dim ldrecargo As libro_diario
        ldrecargo = LibroDiario.Clone
        ldrecargo.id = 0
        ldrecargo.debe = 0
        ldrecargo.haber = 0

        Dim total As Decimal = 0
        For Each item As factura_impuesto In lstFacturaImpuestos
            ldrecargo.cuenta_id = item.Impuesto.cuenta_id
            ldrecargo.debe = item.importe
            ldrecargo.vencimiento = Factura.fecha
            lstLDnuevos.Add(ldrecargo.Clone)
            total += item.importe
        Next
        Dim ldRecargoHaber As libro_diario
        ldRecargoHaber = ldrecargo.Clone
        ldRecargoHaber.debe = 0
        ldRecargoHaber.haber = total
        ldRecargoHaber.cuenta_id = LibroDiario.cuenta_id

        lstLDnuevos.Add(ldRecargoHaber)
        lstLibroDiario.Add(ldRecargoHaber)
        Return ldRecargoHaber
    End Function
    ''' <summary>
    ''' Removes unsaved taxes (factura_id 0) and every new entry for the invoice's process. An entry
    ''' is also removed from lstLibroDiario when an entry with its account exists there. The result
    ''' is the last such entry, or a blank one. The loop iterates a FindAll copy, so removing from
    ''' lstLDnuevos inside it is allowed.
    ''' </summary>
    Public Function QuitarRecargo() As libro_diario
        Dim ldrecargo As New libro_diario
        Factura.lst_FacturaImpuesto.RemoveAll(Function(x) x.factura_id = 0)

        For Each item As libro_diario In lstLDnuevos.FindAll(Function(x) x.proceso_id = Factura.proceso_id)
            lstLDnuevos.Remove(item)
            If lstLibroDiario.Exists(Function(x) x.cuenta_id = item.cuenta_id) Then
                lstLibroDiario.Remove(item)
                ldrecargo = item
            End If
        Next
        Return ldrecargo
    End Function

    ''' <summary>
    ''' Loads an existing order for editing by sharing its retention list, and collects the
    ''' allocations of all its payments and retentions. Each allocation is relinked to its owner by
    ''' id, and the order is then flagged "U".
    ''' </summary>
    Public Sub InicializarModifPagoPendiente()
        'Como 'clone' el objeto modificado, para pasarsela al FrmOP y asignarle los objetos originales
        lstOrdenPagoRetencion = OrdenPago.lst_OrdenPagoRetencion

        For Each itemPP As pago_prov In OrdenPago.lst_PagoProv
            lstPagoProvProceso.AddRange(itemPP.lst_PagoProvProceso)
        Next
        For Each itemOPR As orden_pago_retencion In OrdenPago.lst_OrdenPagoRetencion
            lstPagoProvProceso.AddRange(itemOPR.lst_PagoProvProceso)
        Next

        'Para cada PagoProcesoProceso, le coloco Pago_prov o OrdenPagoRetencion
        For Each ppp In lstPagoProvProceso
            If ppp.pago_prov_id > 0 Then
                ppp.Pago_prov = OrdenPago.lst_PagoProv.Find(Function(x)
                                                                Return x.id = ppp.pago_prov_id
                                                            End Function)
            End If
            If ppp.retencion_id > 0 Then
                ppp.OrdenPagoRetencion = lstOrdenPagoRetencion.Find(Function(x)
                                                                        Return x.id = ppp.retencion_id
                                                                    End Function)
            End If
        Next
        OrdenPago.EstadoFila = "U"c
    End Sub

    'Setea el Comprobante del proceso, segun su orden de Importancia
    Protected Sub Setear_v_Comprobante(ByVal ppp As pago_prov_proceso)
        Dim itemFac = lstFacturas.Find(Function(x) x.proceso_id = ppp.proceso_id)
        If Not itemFac Is Nothing Then
            ppp.v_Comprobante = itemFac.v_PrefijoTipo & " " & itemFac.nro_factura
        Else
            Dim itemGasto = lstGastos.Find(Function(x) x.proceso_id = ppp.proceso_id)
            If Not itemGasto Is Nothing Then
                ppp.v_Comprobante = "Fc " & itemGasto.tipo & " " & itemGasto.comprobante
            Else
                ppp.v_Comprobante = ppp.Proceso.comprobante
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column names containing "__" encode flags by position: "C" at index 2 means conciliado, "R"
    ''' at index 1 means reg_real, and index 3 up to "__" holds the currency id. For "aRC3__x", both
    ''' flags are true and the currency is 3.
    ''' </summary>
    Public Function ColumnaConciliada(nombreColumna As String) As Boolean
        Return nombreColumna.Contains("__") And nombreColumna.Substring(2, 1) = "C"
    End Function
    Public Function ColumnaRegReal(nombreColumna As String) As Boolean
        Return (nombreColumna.Contains("__") And nombreColumna.Substring(1, 1) = "R")
    End Function
    Public Function ColumnaMoneda(nombreColumna As String) As moneda
        If Not nombreColumna.Contains("__") Then Return New moneda
        ' A non-numeric or unknown currency id yields an empty moneda rather than Nothing.
        Dim monedaID = nombreColumna.Substring(3, nombreColumna.IndexOf("__") - 3)
        If Not IsNumeric(monedaID) Then Return New moneda
        Dim moneda = ClsEnumerados.Instancia.lst_Moneda.Find(Function(x) x.id = monedaID)
        If Not moneda Is Nothing Then
            Return moneda
        End If
        Return New moneda
    End Function

    Public Function getPagosRetenciones()
        Return orden_pago.getPagosRetenciones(OrdenPago.lst_PagoProv, lstOrdenPagoRetencion)
    End Function

    ''' <summary>
    ''' Offers the negated pending amount (debt minus paid) as the default. On OK, it starts a new
    ''' credit-in-favor PagoProv dated today with importe 0 and the allocation's conciliado, and
    ''' returns the entered value from frm.Tag. On cancel it returns 0.
    ''' </summary>
    Public Function TomarCreditoAFavor() As Decimal
        Dim pendiente = PagoProvProceso.v_deuda - PagoProvProceso.v_pagado
        Dim miMonto = -pendiente

        Using frm As New FrmIngresar("Indique el monto a tomar a favor", "Crédito a favor", miMonto, "D"c, -pendiente, True, True)
            If frm.ShowDialog = DialogResult.OK Then
                PagoProv = New pago_prov
                PagoProv.Forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = modEnumerados.FORMASPAGO.CREDITO_A_FAVOR)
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
    ''' Sums pre-IVA line subtotals of the invoices (nonzero id) behind the selected entries. If
    ''' that gives 0, it falls back to the sum of their modified amounts.
    ''' </summary>
    Private Function CalcularTotalSinIVA() As Decimal
        Dim suma As Decimal = 0
        For Each itemNC In lstLibroDiarioSel
            If Not itemNC.Proceso.Factura Is Nothing Then
                If itemNC.Proceso.Factura.id <> 0 Then
                    suma += itemNC.Proceso.Factura.lst_FacturaLinea.Sum(Function(x) x.vSubtotalSinIva)

                End If
            End If
        Next
        If suma = 0 Then
            suma = lstLibroDiarioSel.Sum(Function(x) x.vImporteModificado)
        End If
        Return suma
    End Function


End Class
