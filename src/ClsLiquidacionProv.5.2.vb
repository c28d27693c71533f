' Works out and books supplier advances for a payment order, by comparing what each payment and
' each retention covers with the amount it carries. DejarPagosAnticipados adds the uncovered part
' as journal entries in lstLibroDiario. VincularAnticipo ties each such entry to a
' pago_prov_proceso record through v_libroDiario, and that record goes into the shared
' lstPagoProvProceso. The Anticipos* totals and ColorAnticipo later find entries through this
' reference link. The v_colorFijo flag decides which advances keep their conciliado state and
' which follow the caller's choice.
Imports modEntities
Imports modServicios
Imports Telerik.WinControls
Imports modRecursos
Imports modReportes
Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Public Sub VincularRetencionADeuda(opr As orden_pago_retencion)
        ' Links already on this retention are dropped first, so linking again does not count its
        ' retained amount twice.
        opr.lst_PagoProvProceso.Clear()
        Vincular(opr.importe_retenido, lstPagoProvProceso, Nothing, opr, False, True, Nothing)
    End Sub

    Public Sub DejarPagosAnticipados(conciliado As Boolean)

        ' Payments and retentions are put into one shape so the loop treats them alike. Retentions
        ' always count as conciliated ("SI"), use currency 1, and get an empty pago_prov.
        Dim t = (From pp In OrdenPago.lst_PagoProv Select New With {.PagoProv = pp, .OrdenPagoRetencion = New orden_pago_retencion, .importe = pp.importe, .operacion_conciliada = pp.Forma_pago.operacion_conciliada, .lst_PagoProvProceso = pp.lst_PagoProvProceso, .mda = pp.Forma_pago.Moneda}).ToList.Union(From opr In lstOrdenPagoRetencion Select New With {.PagoProv = New pago_prov, .OrdenPagoRetencion = opr, .importe = opr.importe_retenido, .operacion_conciliada = "SI", .lst_PagoProvProceso = opr.lst_PagoProvProceso, .mda = New moneda(1)}).ToList

        For Each itm In t
            Dim ld As New libro_diario
            ' If no payment form matches the id, as for a retention's empty pago_prov, Cuenta
            ' keeps whatever the new entry starts with.
            Dim fp = ClsEnumerados.Instancia.Formas_Pago.Find(Function(c) c.id = itm.PagoProv.forma_pago_id)
            If fp IsNot Nothing Then
                ld.Cuenta = fp.Cuenta
            End If
            ld.cuenta_id = ld.Cuenta.id
            ld.Moneda = ld.Cuenta.Moneda
            ld.moneda_id = ld.Cuenta.moneda_id
            ld.reg_real = True
            ld.vencimiento = FechaHoy

            ' Splits the linked records three ways: real and conciliated (paid), real and not
            ' conciliated (pending), and not real but conciliated (room that is conciliated but
            ' not yet booked).
            Dim pagos = itm.lst_PagoProvProceso.FindAll(Function(x) x.reg_real And x.conciliado)
            Dim total_pagos = pagos.Sum(Function(x) x.apagar)

            Dim pendientes_conciliado = itm.lst_PagoProvProceso.FindAll(Function(x) x.reg_real And Not x.conciliado)
            Dim total_pendientes = pendientes_conciliado.Sum(Function(x) x.apagar)

            Dim pendientes_conciliados = itm.lst_PagoProvProceso.FindAll(Function(x) Not x.reg_real And x.conciliado)
            Dim total_anticipos = pendientes_conciliados.Sum(Function(x) x.apagar)


            ' If paid plus pending already covers the amount, no advance is needed.
            If total_pagos + total_pendientes >= itm.importe Then
            Else
                ''anticipar
                If itm.operacion_conciliada = "SI" Then
                    ld.conciliado = True
                    Dim total_anticipo = itm.importe - total_pagos - total_pendientes

                    ' The conciliated part is capped at importe - anticipos - pagos. Example:
                    ' importe 100, pagos 20, pendientes 10, anticipos 50 gives a shortfall of 70
                    ' and a cap of 30, so 30 is booked conciliated and 40 goes to ld.
                    If total_anticipo > (itm.importe - total_anticipos - total_pagos) Then
                        Dim new_anticipo = ld.Clone
                        new_anticipo.haber = itm.importe - total_anticipos - total_pagos
                        new_anticipo.debe = new_anticipo.haber
                        new_anticipo.conciliado = True
                        If new_anticipo.haber > 0 Then
                            lstLibroDiario.Add(new_anticipo)
                            ''vincular cota
                            VincularAnticipo(new_anticipo, itm.PagoProv, itm.OrdenPagoRetencion, True)

                            total_anticipo = total_anticipo - new_anticipo.haber
                        End If
                        ' ld keeps conciliado True only when the shortfall fits under the cap.
                        ld.conciliado = False
                    End If

                    If total_anticipo > 0 Then
                        ld.haber = total_anticipo
                        ld.debe = ld.haber

                        lstLibroDiario.Add(ld)
                        ''vincular anticipo
                        VincularAnticipo(ld, itm.PagoProv, itm.OrdenPagoRetencion, True)
                    End If

                ElseIf itm.operacion_conciliada = "NO" Then
                    ' With a non-conciliated payment form, the whole shortfall becomes one
                    ' non-conciliated advance.
                    Dim total_anticipo = itm.importe - total_pendientes - total_pagos

                    If total_anticipo > 0 Then
                        ld.haber = total_anticipo
                        ld.debe = ld.haber
                        ld.conciliado = False

                        lstLibroDiario.Add(ld)
                        ''vincular anticipo
                        VincularAnticipo(ld, itm.PagoProv, itm.OrdenPagoRetencion, True)
                    End If

                Else
                    Dim total_anticipo = itm.importe - total_pagos - total_pendientes
                    Dim total_anticipo_conciliada = itm.importe - total_anticipos - total_pagos


                    If total_anticipo_conciliada > 0 Then
                        Dim new_anticipo = ld.Clone
                        ' The conciliated part takes the smaller of shortfall and cap. Its state
                        ' comes from the parameter, and it is not fixed, so ColorAnticipo can
                        ' change it later.
                        new_anticipo.haber = If(total_anticipo_conciliada >= total_anticipo, total_anticipo, total_anticipo_conciliada)
                        new_anticipo.debe = new_anticipo.haber
                        new_anticipo.conciliado = conciliado
                        lstLibroDiario.Add(new_anticipo)
                        ''vincular cota
                        VincularAnticipo(new_anticipo, itm.PagoProv, itm.OrdenPagoRetencion, False)

                        total_anticipo = total_anticipo - new_anticipo.haber

                    End If

                    If total_anticipo > 0 Then
                        ld.haber = total_anticipo
                        ld.debe = ld.haber
                        ld.conciliado = False

                        lstLibroDiario.Add(ld)
                        ''vincular anticipo
                        VincularAnticipo(ld, itm.PagoProv, itm.OrdenPagoRetencion, True)
                    End If

                End If

            End If
        Next
    End Sub

    Private Sub VincularAnticipo(ld As libro_diario, pp As pago_prov, opr As orden_pago_retencion, colorFijo As Boolean)
        ' Fills the class field PagoProvProceso, so after the call that field holds the last
        ' record created.
        PagoProvProceso = New pago_prov_proceso
        With PagoProvProceso
            .importe = ld.haber
            .apagar = .importe
            .conciliado = ld.conciliado
            .reg_real = ld.reg_real
            .Proceso = ld.Proceso
            .Pago_prov = pp
            .OrdenPagoRetencion = opr
            .proceso_id = ld.proceso_id
            ' A real payment form owns the record in that form's currency. Otherwise a retention
            ' with a positive id owns it in currency 1. If neither applies, the record is only in
            ' lstPagoProvProceso.
            If pp IsNot Nothing AndAlso pp.forma_pago_id > 0 Then
                .apagar_moneda_id = pp.Forma_pago.moneda_id
                pp.lst_PagoProvProceso.Add(PagoProvProceso)
            ElseIf opr IsNot Nothing AndAlso opr.retencion_id > 0 Then
                .apagar_moneda_id = 1
                opr.lst_PagoProvProceso.Add(PagoProvProceso)
            End If

            .v_colorFijo = colorFijo
            ' This reference is what the Anticipos* functions and ColorAnticipo match on with Is.
            .v_libroDiario = ld
        End With
        lstPagoProvProceso.Add(PagoProvProceso)
    End Sub

    Public Function AnticiposPesosVerdes() As Decimal
        AnticiposPesosVerdes = 0
        ' Only new (id 0), real entries count. Find takes the first linked record, and its fixed
        ' flag decides whether the entry is counted. Amounts are converted with Cotizar.
        For Each itm In lstLibroDiario.FindAll(Function(x) x.id = 0 And x.reg_real And x.conciliado)
            Dim ppp = lstPagoProvProceso.Find(Function(x) x.v_libroDiario Is itm)
            If ppp IsNot Nothing AndAlso ppp.v_colorFijo Then
                AnticiposPesosVerdes += itm.Moneda.Cotizar(itm.haber)
            End If
        Next
    End Function


    Public Function AnticiposPesosRojos() As Decimal
        AnticiposPesosRojos = 0
        ' Same as AnticiposPesosVerdes, but for fixed, non-conciliated advances.
        For Each itm In lstLibroDiario.FindAll(Function(x) x.id = 0 And x.reg_real And Not x.conciliado)
            Dim ppp = lstPagoProvProceso.Find(Function(x) x.v_libroDiario Is itm)
            If ppp IsNot Nothing AndAlso ppp.v_colorFijo Then
                AnticiposPesosRojos += itm.Moneda.Cotizar(itm.haber)
            End If
        Next
    End Function


    Public Function AnticiposPesos() As Decimal
        AnticiposPesos = 0
        ' Counts new real entries whose first linked record is not fixed, whatever their
        ' conciliado state.
        For Each itm In lstLibroDiario.FindAll(Function(x) x.id = 0 And x.reg_real)
            Dim ppp = lstPagoProvProceso.Find(Function(x) x.v_libroDiario Is itm)
            If ppp IsNot Nothing AndAlso Not ppp.v_colorFijo Then
                AnticiposPesos += itm.Moneda.Cotizar(itm.haber)
            End If
        Next
    End Function

    Public Sub ColorAnticipo(conciliado As Boolean)

        ' Non-fixed records follow the new state. The entry itself changes only if none of its
        ' linked records is fixed, and an entry with no links is always updated.
        For Each itm In lstLibroDiario.FindAll(Function(x) x.id = 0 And x.reg_real)
            Dim flag As Boolean = True
            For Each ppp In lstPagoProvProceso.FindAll(Function(x) x.v_libroDiario Is itm)
                If Not ppp.v_colorFijo Then
                    ppp.conciliado = conciliado
                Else
                    flag = False
                End If
            Next
            If flag Then itm.conciliado = conciliado
        Next
    End Sub

    Public Sub LimpiarOrdenPago()
        With OrdenPago
            .id = 0
            .Comunicacion_linea.id = 0
            .comunicacion_linea_id = 0
            .proceso_id = 0

            ' Drops records and payments whose id also appears in the hidden lists, after the
            ' order's ids are set back to 0.
            .lst_PagoProvProceso.RemoveAll(Function(x) _lstPagoProvProc_oculta.Exists(Function(y) y.id = x.id))
            .lst_PagoProv.RemoveAll(Function(x) _lstPagoProv_oculta.Exists(Function(y) y.id = x.id))
        End With

    End Sub

    Public Sub MostrarRptPagoProvProceso()
        Dim frm = New FrmConsultaReports
        Dim rpt = New rptPagoProvProceso
        ' The report shows both the visible and the hidden process records together. The form
        ' opens without blocking.
        rpt.CargarDatos((lstPagoProvProceso.Union(_lstPagoProvProc_oculta)).ToList)
        frm.ReportViewer1.Report = rpt
        frm.ReportViewer1.RefreshReport()
        frm.Show()
    End Sub

End Class
