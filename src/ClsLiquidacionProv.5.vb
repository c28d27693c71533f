' Turns supplier payments and tax retentions of a payment order into journal entries and links
' them to the debts being paid. The two Vincular methods pass each payment's or retention's amount
' to Vincular. DejarPagosAnticipados then books whatever part of each amount is still unapplied as
' an advance, in lstLibroDiario, and links it back through VincularAnticipo. The AnticiposPesos
' functions total those advances, and ColorAnticipo re-flags them. The link from each
' pago_prov_proceso to its journal entry (v_libroDiario) is what lets these methods find one from
' the other.
Imports modEntities

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Public Sub VincularPagoADedua(pp As pago_prov)
        ' Clearing first lets a payment be relinked without keeping its earlier links.
        pp.lst_PagoProvProceso.Clear()

        ' Nullable: "SI" and "NO" decide it directly, third-party cheques take their cheque's
        ' state, and every other payment leaves it as Nothing.
        Dim conciliado? As Boolean
        If pp.Forma_pago.operacion_conciliada = "SI" Then
            conciliado = True
        ElseIf pp.Forma_pago.operacion_conciliada = "NO" Then
            conciliado = False
        ElseIf pp.Forma_pago.tipo.ToUpper = "CHEQUE TERCERO" OrElse pp.Forma_pago.tipo.ToUpper = "E-CHEQ CHEQUE TERCERO" Then
            conciliado = pp.ChequeMovimiento.Cheque.vConciliado
        Else
            conciliado = Nothing
        End If

        ' A Nothing value counts as false in this If, so unknown payments follow the Else branch
        ' with conciliado still Nothing.
        If conciliado Then
            Dim importeColorVerdeAPagar As Decimal = Vincular(pp.importe, lstPagoProvProceso, pp, Nothing, False, True, False)
            Dim importeColorRojoAPagar As Decimal = Vincular(pp.importe - importeColorVerdeAPagar, lstPagoProvProceso, pp, Nothing, False, False, Nothing)

            ' Takes the smaller of the two results, unless the second is 0. For example, 300 and
            ' 200 give 200; 300 and 0 give 300; 100 and 400 give 100.
            Dim valor = IIf(importeColorVerdeAPagar < importeColorRojoAPagar OrElse (importeColorRojoAPagar = 0), importeColorVerdeAPagar, importeColorRojoAPagar)
            Vincular(CDec(valor), lstPagoProvProceso, pp, Nothing, False, True, True)
        Else
            Vincular(pp.importe, lstPagoProvProceso, pp, Nothing, False, conciliado, Nothing)
        End If
    End Sub
    Public Sub VincularRetencionADeuda(opr As orden_pago_retencion)
        opr.lst_PagoProvProceso.Clear()
        ' Retentions are always linked as reconciled.
        Vincular(opr.importe_retenido, lstPagoProvProceso, Nothing, opr, False, True, Nothing)
    End Sub
    Public Sub DejarPagosAnticipados(conciliado As Boolean)
        ' Puts payments and retentions into one shape. Retentions get an empty pago_prov, count as
        ' reconciled ("SI") and use currency 1.
        Dim lst1 = OrdenPago.lst_PagoProv.Select(Function(pp) New With {.PagoProv = pp, .OrdenPagoRetencion = New orden_pago_retencion, .importe = pp.importe, .operacion_conciliada = pp.Forma_pago.operacion_conciliada, .lst_PagoProvProceso = pp.lst_PagoProvProceso, .Moneda = pp.Forma_pago.Moneda}).ToList.
               Union(lstOrdenPagoRetencion.Select(Function(opr) New With {.PagoProv = New pago_prov, .OrdenPagoRetencion = opr, .importe = opr.importe_retenido, .operacion_conciliada = "SI", .lst_PagoProvProceso = opr.lst_PagoProvProceso, .Moneda = New moneda(1)})).ToList

        For Each ap In lst1
            Dim lstLibroDiarioAnticipo = New libro_diario
            Dim fp = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.id = ap.PagoProv.forma_pago_id)

            ' Without a matching payment method, the entry keeps the account that a new
            ' libro_diario starts with.
            If Not fp Is Nothing Then lstLibroDiarioAnticipo.Cuenta = fp.Cuenta
            lstLibroDiarioAnticipo.cuenta_id = lstLibroDiarioAnticipo.Cuenta.id
            lstLibroDiarioAnticipo.Moneda = lstLibroDiarioAnticipo.Cuenta.Moneda
            lstLibroDiarioAnticipo.moneda_id = lstLibroDiarioAnticipo.Cuenta.moneda_id
            lstLibroDiarioAnticipo.reg_real = True
            lstLibroDiarioAnticipo.vencimiento = FechaHoy

            ' Real links are amounts already applied to debts. The third sum counts reconciled
            ' links that are not real.
            Dim importe_pp_anticipos_aplicados_conciliados As Decimal = ap.lst_PagoProvProceso.FindAll(Function(x) x.reg_real = True And x.conciliado = True).Sum(Function(x) x.apagar)
            Dim importe_pp_anticipos_aplicados_no_conciliados As Decimal = ap.lst_PagoProvProceso.FindAll(Function(x) x.reg_real = True And x.conciliado = False).Sum(Function(x) x.apagar)
            Dim importe_pp_anticipos_no_aplicados_conciliados As Decimal = ap.lst_PagoProvProceso.FindAll(Function(x) x.reg_real = False And x.conciliado = True).Sum(Function(x) x.apagar)

            ' Only amounts not fully applied produce an advance entry.
            If importe_pp_anticipos_aplicados_conciliados + importe_pp_anticipos_aplicados_no_conciliados < ap.importe Then
                If ap.operacion_conciliada = "SI" Then
                    lstLibroDiarioAnticipo.conciliado = True
                    Dim importe_pendiente_aplicar = ap.importe - importe_pp_anticipos_aplicados_conciliados - importe_pp_anticipos_aplicados_no_conciliados

                    ' This is true exactly when the unapplied reconciled sum is larger than the
                    ' applied unreconciled sum. For example, with importe 1000, applied reconciled
                    ' 200, applied unreconciled 100 and unapplied reconciled 300, the pending 700
                    ' is more than 500. That books 500 as reconciled, and the remaining 200 goes
                    ' on the original entry as unreconciled.
                    If importe_pendiente_aplicar > ap.importe - importe_pp_anticipos_no_aplicados_conciliados - importe_pp_anticipos_aplicados_conciliados Then
                        ' A clone, so that the original entry stays free for the rest of the
                        ' amount.
                        Dim ldaux As libro_diario = lstLibroDiarioAnticipo.Clone

                        ldaux.haber = ap.importe - importe_pp_anticipos_no_aplicados_conciliados - importe_pp_anticipos_aplicados_conciliados
                        ldaux.debe = ldaux.haber
                        ldaux.conciliado = True

                        If ldaux.haber > 0 Then
                            lstLibroDiario.Add(ldaux)
                            VincularAnticipo(ldaux, ap.PagoProv, ap.OrdenPagoRetencion, True)

                            importe_pendiente_aplicar -= ldaux.haber
                        End If

                        lstLibroDiarioAnticipo.conciliado = False
                    End If

                    If importe_pendiente_aplicar > 0 Then
                        lstLibroDiarioAnticipo.haber = importe_pendiente_aplicar
                        lstLibroDiarioAnticipo.debe = lstLibroDiarioAnticipo.haber

                        lstLibroDiario.Add(lstLibroDiarioAnticipo)
                        VincularAnticipo(lstLibroDiarioAnticipo, ap.PagoProv, ap.OrdenPagoRetencion, True)
                    End If
                ElseIf ap.operacion_conciliada = "NO" Then
                    Dim importe_pendiente_aplicar = ap.importe - importe_pp_anticipos_aplicados_no_conciliados - importe_pp_anticipos_aplicados_conciliados

                    If importe_pendiente_aplicar > 0 Then
                        lstLibroDiarioAnticipo.haber = importe_pendiente_aplicar
                        lstLibroDiarioAnticipo.debe = lstLibroDiarioAnticipo.haber
                        lstLibroDiarioAnticipo.conciliado = False
                        lstLibroDiario.Add(lstLibroDiarioAnticipo)
                        VincularAnticipo(lstLibroDiarioAnticipo, ap.PagoProv, ap.OrdenPagoRetencion, True)
                    End If
                Else
                    ' For payments with no "SI"/"NO" value, the second amount caps the part whose
                    ' state is not fixed.
                    Dim importe_pendiente_aplicar_verde = ap.importe - importe_pp_anticipos_aplicados_conciliados - importe_pp_anticipos_aplicados_no_conciliados
                    Dim importe_pendiente_aplicar_rojo = ap.importe - importe_pp_anticipos_no_aplicados_conciliados - importe_pp_anticipos_aplicados_conciliados

                    If importe_pendiente_aplicar_rojo > 0 Then
                        Dim ldaux = lstLibroDiarioAnticipo.Clone

                        ' The smaller of the two amounts. For example, with importe 1000, nothing
                        ' applied and unapplied reconciled 600, the first amount is 1000 and the
                        ' second is 400, so 400 takes the parameter's state and 600 goes below as
                        ' unreconciled.
                        ldaux.haber = IIf(importe_pendiente_aplicar_rojo >= importe_pendiente_aplicar_verde, importe_pendiente_aplicar_verde, importe_pendiente_aplicar_rojo)
                        ldaux.debe = ldaux.haber
                        ldaux.conciliado = conciliado

                        lstLibroDiario.Add(ldaux)
                        ' colorFijo False marks this entry as one that AnticiposPesos counts and
                        ' ColorAnticipo may re-flag.
                        VincularAnticipo(ldaux, ap.PagoProv, ap.OrdenPagoRetencion, False)

                        importe_pendiente_aplicar_verde -= ldaux.haber
                    End If

                    If importe_pendiente_aplicar_verde > 0 Then
                        lstLibroDiarioAnticipo.haber = importe_pendiente_aplicar_verde
                        lstLibroDiarioAnticipo.debe = lstLibroDiarioAnticipo.haber
                        lstLibroDiarioAnticipo.conciliado = False

                        lstLibroDiario.Add(lstLibroDiarioAnticipo)
                        VincularAnticipo(lstLibroDiarioAnticipo, ap.PagoProv, ap.OrdenPagoRetencion, True)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds a pago_prov_proceso that copies the entry's amount, state and process. It is attached
    ''' to the payment's list if the payment has a payment method, otherwise to the retention's list
    ''' if it has one, and is always added to lstPagoProvProceso.
    ''' </summary>
    Private Sub VincularAnticipo(ld As libro_diario, pp As pago_prov, opr As orden_pago_retencion, colorFijo As Boolean)
        ' Overwrites the shared PagoProvProceso field on each call.
        PagoProvProceso = New pago_prov_proceso
        With PagoProvProceso
            .importe = ld.haber
            .apagar = .importe
            .conciliado = ld.conciliado
            .reg_real = ld.reg_real
            .Proceso = ld.Proceso
            .Pago_prov = pp
            .OrdenPagoRetencion = opr 'para anticipos de retenciones
            .proceso_id = ld.proceso_id

            If Not pp Is Nothing AndAlso pp.forma_pago_id > 0 Then
                .apagar_moneda_id = pp.Forma_pago.moneda_id
                pp.lst_PagoProvProceso.Add(PagoProvProceso)
            ElseIf Not opr Is Nothing AndAlso opr.retencion_id > 0 Then
                ' Retention advances are set to currency id 1.
                .apagar_moneda_id = 1
                opr.lst_PagoProvProceso.Add(PagoProvProceso)
            End If

            .v_colorFijo = colorFijo
            ' Back-reference that the Anticipos functions and ColorAnticipo match by identity.
            .v_libroDiario = ld
        End With
        lstPagoProvProceso.Add(PagoProvProceso)
    End Sub

    ''' <summary>
    ''' Adds up the converted haber of new (id 0), real, reconciled entries whose first linked
    ''' process has a fixed state.
    ''' </summary>
    Public Function AnticiposPesosVerdes() As Decimal
        Dim AnticiposPesies As Decimal = 0

        For Each ld In lstLibroDiario.FindAll(Function(x) x.id = 0 And x.reg_real And x.conciliado)
            ' Find returns only the first process linked to the entry.
            Dim pp = lstPagoProvProceso.Find(Function(x) x.v_libroDiario Is ld)
            If Not pp Is Nothing AndAlso pp.v_colorFijo Then 'solo anticipos
                AnticiposPesies += ld.Moneda.Cotizar(ld.haber)
            End If
        Next

        Return AnticiposPesies
    End Function
    ''' <summary>
    ''' Same total as AnticiposPesosVerdes, but over unreconciled entries.
    ''' </summary>
    Public Function AnticiposPesosRojos() As Decimal
        Dim AnticiposPesies As Decimal = 0

        For Each ld In lstLibroDiario.FindAll(Function(x) x.id = 0 And x.reg_real And x.conciliado = False)
            Dim pp = lstPagoProvProceso.Find(Function(x) x.v_libroDiario Is ld)
            If Not pp Is Nothing AndAlso pp.v_colorFijo Then 'solo anticipos
                AnticiposPesies += ld.Moneda.Cotizar(ld.haber)
            End If
        Next

        Return AnticiposPesies
    End Function
    ''' <summary>
    ''' Adds up new real entries whose first linked process does not have a fixed state, whether
    ''' reconciled or not.
    ''' </summary>
    Public Function AnticiposPesos() As Decimal
        Dim AnticiposPesies As Decimal = 0

        For Each ld In lstLibroDiario.FindAll(Function(x) x.id = 0 And x.reg_real)
            Dim pp = lstPagoProvProceso.Find(Function(x) x.v_libroDiario Is ld)
            If Not pp Is Nothing AndAlso pp.v_colorFijo = False Then
                AnticiposPesies += ld.Moneda.Cotizar(ld.haber)
            End If
        Next

        Return AnticiposPesies
    End Function
    ''' <summary>
    ''' Sets conciliado on every real process that has no fixed state.
    ''' </summary>
    Public Sub ColorAnticipo(conciliado As Boolean)
        For Each ld In lstLibroDiario.FindAll(Function(x) x.reg_real = True)
            ' Despite its name, this becomes False as soon as any linked process has a fixed
            ' state. The entry itself is changed only when none of its linked processes are fixed,
            ' or when it has none.
            Dim todosFijos As Boolean = True
            For Each pp In lstPagoProvProceso.FindAll(Function(x) x.reg_real = True And x.v_libroDiario Is ld)
                If Not pp.v_colorFijo Then
                    pp.conciliado = conciliado
                Else
                    todosFijos = False
                End If
            Next

            If todosFijos Then ld.conciliado = conciliado
        Next
    End Sub
    ''' <summary>
    ''' Zeroes the order's ids so it can be saved as a new order.
    ''' </summary>
    Public Sub LimpiarOrdenPago()
        With OrdenPago
            .id = 0
            .Comunicacion_linea.id = 0
            .comunicacion_linea_id = 0
            .proceso_id = 0

            ' Drops processes whose id matches a real hidden process, and payments whose id
            ' matches a hidden payment.
            .lst_PagoProvProceso.RemoveAll(Function(x) _lstPagoProvProc_oculta.Exists(Function(y) y.reg_real = True And y.id = x.id))
            .lst_PagoProv.RemoveAll(Function(x) _lstPagoProv_oculta.Exists(Function(y) y.id = x.id))
        End With
    End Sub

    Public Sub MostrarRptPagoProvProceso()
        Dim Frm As New modReportes.FrmConsultaReports
        Dim rptr As New modReportes.rptPagoProvProceso

        ' The report shows visible and hidden processes together, and the form opens without
        ' blocking.
        rptr.CargarDatos(lstPagoProvProceso.Union(_lstPagoProvProc_oculta).ToList)
        Frm.ReportViewer1.Report = rptr
        Frm.ReportViewer1.RefreshReport()
        Frm.Show()
    End Sub
End Class
