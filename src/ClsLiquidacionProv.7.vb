Imports modEntities
Imports modReportes

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

#Region "Propiedades Privadas"

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Genera e imprime los comprobantes de retención (OPIIBB) no automáticos
    ''' de acuerdo a la jurisdicción local.
    ''' </summary>
    ''' <remarks></remarks>
    Sub GenerarComprobantesRetencion()
        For Each OrdenPagoRetencion As orden_pago_retencion In OrdenPago.lst_OrdenPagoRetencion
            ' Only withholdings flagged for an additional certificate are printed, each in its own
            ' viewer.
            If OrdenPagoRetencion.Retencion.vImprimirComprobanteAdic Then GenerarComprobanteRetencion(OrdenPagoRetencion)
        Next
    End Sub

    ''' <summary>
    ''' Genera e imprime el comprobantes de retención (OPIIBB) no automático indicado
    ''' de acuerdo a la jurisdicción local.
    ''' </summary>
    ''' <remarks></remarks>
    Sub GenerarComprobanteRetencion(opr As orden_pago_retencion)
        Dim rptView As New FrmConsultaReports
        Dim rptFactura As New rptComprobanteRetencionesChaco

        rptFactura.CargarDatos(opr, OrdenPago)
        rptView.ReportViewer1.Report = rptFactura
        rptView.ReportViewer1.RefreshReport()

        ' Show does not block, so the loop opens every certificate without waiting.
        rptView.Show()
    End Sub

    Protected Sub PreservarAnticipos()
        'Si hay un pago a proveedor que no se conbino en la linea con una factura se deja en un proceso de tipo pago a proveedor de la fecha de confirmacion de pago
        If lstPagoProvProceso.Count > 0 Then
            Dim lstLibroDiarioAgrupado = lstLibroDiario.
                GroupBy(Function(ld) New With {Key ld.proceso_id, Key ld.reg_real, Key ld.conciliado, Key ld.comprobante, Key ld.cuenta_id},
                    Function(a, b) New With {a.proceso_id, a.reg_real, a.conciliado, a.comprobante, a.cuenta_id, .Group = b}).
                Where(Function(a) a.Group.First.proceso_id = 0 And lstPagoProvProceso.Exists(Function(p) p.proceso_id = 0 And a.Group.Contains(p.v_libroDiario))).ToList

            For Each ld In lstLibroDiarioAgrupado
                Dim LD_Calc = ld.Group.First
                LD_Calc.Proceso = New proceso("ANTICIPO A PROVEEDORES", ld.comprobante, LD_Calc.fechahora, "")
                LD_Calc.proceso_id = LD_Calc.Proceso.Insert(getConn, gettrn)
                ' Each group's process takes the pending advances booked on the group's entries.
                For Each PPP In lstPagoProvProceso.Where(Function(p) p.proceso_id = 0 And ld.Group.Contains(p.v_libroDiario)).ToList
                    PPP.proceso_id = LD_Calc.proceso_id
                    PPP.Proceso = LD_Calc.Proceso
                    PPP.cuenta_id = LD_Calc.cuenta_id
                Next
            Next
        End If
    End Sub

    Protected Sub PreservarRecargos()
        ' lstFacturas may be unset here, and an empty list makes the invoice step do nothing.
        If Me.lstFacturas Is Nothing Then Me.lstFacturas = New List(Of factura)

        'Inserta los Recargos por Cancelación Anticipada de la Facturas que 
        'fueron impactados en el Libro Diario proveniente desde las DDJJ, ya que solo aquí
        'se crean las Facturas.
        For Each FacturaCalc In Me.lstFacturas.FindAll(Function(x) Me.lstLDnuevos.Exists(Function(y) y.factura_id = x.id))
            'Sección Impuestos
            For Each xVI In FacturaCalc.lst_FacturaImpuesto.FindAll(Function(x) x.factura_id = 0)
                xVI.factura_id = FacturaCalc.id
                xVI.Insert(getConn, gettrn)
            Next
            FacturaCalc.lst_FacturaImpuesto = Nothing
        Next

        For Each procesoRecargo In (From ld In lstLDnuevos
                                    Group By ld.proceso_id
                                    Into Group
                                    Select Group.First.Proceso).ToList
            procesoRecargo.lst_libro_diario = Nothing
            Dim LD = lstLDnuevos.FindAll(Function(l) l.proceso_id = procesoRecargo.id)
            procesoRecargo.lst_libro_diario.AddRange(LD)
            ' A process's lines are inserted only if it balances. An unbalanced one throws after
            ' earlier processes' lines are already inserted in the same transaction.
            If procesoRecargo.vBalanceado Then
                For Each ldi In LD
                    ldi.Insert(getConn, gettrn)
                Next
            Else
                Throw New Exception("El asiento de Recargo no está balanceado.")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Confirma primero los pagos a proveedor de la orden de pago (si no han sido confirmados), 
    ''' Luego las Retenciones de OPs. Crea un Reg. Real en el Libro Diario por cada Moneda.
    ''' </summary>
    ''' <remarks></remarks>
    Sub ConfirmarLiquidacion(Optional lstPagoProv As List(Of pago_prov) = Nothing, Optional lstOrdenPagoRetencion As List(Of orden_pago_retencion) = Nothing, Optional fechaAcred As Date = Nothing, Optional ByVal usarCuentaMovimiento As Boolean = True, Optional ByVal fechaConfirmacion As Date = Nothing)
        ' A Date parameter left out equals Nothing. A confirmation date overrides both the credit
        ' date and the order date.
        If fechaAcred = Nothing Then fechaAcred = FechaHoy
        If fechaConfirmacion <> Nothing Then
            fechaAcred = fechaConfirmacion
            OrdenPago.fechahora = fechaConfirmacion
        End If
        ' The currency with id 1 is always added, so an entry is posted for it even when no
        ' payment lists a currency.
        Dim lstMonedas As New List(Of moneda)
        Dim Mon_PesoPeso As New moneda(1)
        lstMonedas.Add(Mon_PesoPeso)
        With OrdenPago
            ' When either list is passed, it replaces the order's list, and a missing one becomes
            ' empty so that only the other is processed. With neither passed, only the unconfirmed
            ' items are kept.
            If lstPagoProv IsNot Nothing Or lstOrdenPagoRetencion IsNot Nothing Then
                If lstPagoProv IsNot Nothing Then
                    .lst_PagoProv = lstPagoProv
                Else
                    .lst_PagoProv = New List(Of pago_prov)
                End If
                If lstOrdenPagoRetencion IsNot Nothing Then
                    .lst_OrdenPagoRetencion = lstOrdenPagoRetencion
                Else
                    .lst_OrdenPagoRetencion = New List(Of orden_pago_retencion)
                End If
            Else
                .lst_PagoProv = .lst_PagoProv.FindAll(Function(x) x.proceso_id = 0)
                .lst_OrdenPagoRetencion = .lst_OrdenPagoRetencion.FindAll(Function(x) x.proceso_id = 0)
            End If

            ' The pending-process list is loaded only once. If it is already filled, the lists
            ' passed in are not used to reload it.
            If lstPagoProvProceso.Count = 0 Then
                ' An empty withholding list keeps the instance's previous withholdings, and those
                ' are used for the lookup and the loop below.
                If .lst_OrdenPagoRetencion.Count > 0 Then
                    Me.lstOrdenPagoRetencion = .lst_OrdenPagoRetencion
                End If
                lstPagoProvProceso.AddRange(pago_prov_proceso.FillListByPagoProvIds(
                                    (From p In .lst_PagoProv
                                    Select p.id).ToList, getConn))
                lstPagoProvProceso.AddRange(pago_prov_proceso.FillListByRetencionIds(
                                                (From o In Me.lstOrdenPagoRetencion
                                                 Select o.orden_pago_id).ToList,
                                                (From o In Me.lstOrdenPagoRetencion
                                                 Select o.retencion_id).ToList, getConn))
            End If

            'Se confirma la acreditación de los pagos a proveedor realizados
            For Each PPPx In OrdenPago.lst_PagoProv.FindAll(Function(x) x.proceso_id = 0)
                ' With this flag each payment gets its own process. Without it, every payment
                ' reuses the order's process.
                If usarCuentaMovimiento Then
                    Proceso = New proceso("PAGO PROVEEDOR", OrdenPago.nro_orden, OrdenPago.fechahora, "")
                    PPPx.proceso_id = Proceso.Insert(getConn, gettrn)
                Else
                    PPPx.proceso_id = OrdenPago.proceso_id
                End If
                PPPx.fecha = fechaAcred
                PPPx.Update(getConn, gettrn)
                lstMonedas.Add(PPPx.Forma_pago.Moneda)
                For Each pprovx In PPPx.lst_PagoProvProceso
                    lstMonedas.Add(pprovx.APagarMoneda)
                Next
            Next

            For Each OPRx In Me.lstOrdenPagoRetencion.FindAll(Function(x) x.proceso_id = 0)
                If usarCuentaMovimiento Then
                    Proceso = New proceso("PAGO PROVEEDOR", OrdenPago.nro_orden, OrdenPago.fechahora, "")
                    OPRx.proceso_id = Proceso.Insert(getConn, gettrn)
                Else
                    OPRx.proceso_id = OrdenPago.proceso_id
                End If
                OPRx.fecha = fechaAcred
                OPRx.Update(getConn, gettrn)
                For Each pprovx In OPRx.lst_PagoProvProceso
                    lstMonedas.Add(pprovx.APagarMoneda)
                Next
            Next
            ' Grouping by id leaves one entry per currency, even though the same currency is added
            ' once per payment.
            For Each Mon In (From m In lstMonedas
                             Group By m.id
                              Into Group
                              Select Group.First).ToList
                ContableLiquidacion(Mon, False, usarCuentaMovimiento)
            Next
            .lst_PagoProv = Nothing
            .lst_OrdenPagoRetencion = Nothing
            Me.lstPagoProvProceso = Nothing

            ' These checks read the lists right after they are cleared, so they rely on the
            ' properties giving back a current list. The order is marked confirmed only when no
            ' payment or withholding is left with proceso_id 0. Otherwise it stays open for a
            ' later partial confirmation.
            If Not .lst_PagoProv.Exists(Function(x) x.proceso_id = 0) And Not .lst_OrdenPagoRetencion.Exists(Function(x) x.proceso_id = 0) Then
                .confirmado = If(fechaConfirmacion = Nothing, FechaHora, fechaConfirmacion)
                .Update(getConn, gettrn)
            End If
        End With
    End Sub

    Sub EliminarOrdenPagoProv(ByRef OrdenPago As orden_pago)
        Dim CP As New ClsPagosProveedores
        CP.OrdenPago = OrdenPago
        CP.EliminarOrdenPago()
    End Sub
    ''' <summary>
    ''' Crea un nuevo proceso de anulación en el cual se incluirá la anulación del reg. real
    ''' y seteará a null los proceso id de los pagos acreditados.
    ''' </summary>
    ''' <remarks></remarks>
    Sub AnularOrdenDePago()
        Dim Anulacion As New proceso("ANULACION ORDEN PAGO", "", Nothing, "")
        Anulacion.fecha_operacion = OrdenPago.fechahora
        Anulacion.caja_operacion_id = 0
        ' The cancellation process is inserted first, so its id is available to mark the order as
        ' cancelled.
        Anulacion.Insert(getConn, gettrn)

        ' Each line is unlinked from its journal entry before the liquidation is deleted.
        For Each opl In OrdenPago.lst_OrdenPagoLinea
            opl.EstadoFila = "U"c
            opl.libro_diario_id = 0
            opl.libro_diario = Nothing
            opl.Update(getConn, gettrn)
        Next

        EliminarLiquidacion()

        OrdenPago.anulado = Anulacion.id
        OrdenPago.Update(getConn, gettrn)

        Dim Detalle = "Anulacion de orden de pago nro: " & OrdenPago.nro_orden & _
                      " del Proveedor " & OrdenPago.Proveedor.razon_social
        Dim log As New log("ANULA ORDEN DE PAGO", "orden_pago", OrdenPago.id, Detalle)
        log.Insert(getConn, gettrn)
    End Sub

#End Region

End Class
