' Reverses or removes a supplier payment order and everything hung off it, working on the order
' held in OrdenPago and writing through the shared getConn/gettrn pair on every call.
' AnularOrdenDePago keeps the order but stamps it with a new cancellation process, detaches its
' lines from their journal entries and logs the change. EliminarOrdenDePago first runs
' EliminarLiquidacion, which undoes payments, cheques, journal entries, withholdings and cash-note
' movements; the order's own rows are deleted only when that step reports success. Each deletion
' or cancellation writes its own log row.
Imports modEntities

Public Class ClsOrdenesDePago
    Inherits ClsMain

    Private _Proveedor As proveedor
    ''' <summary>
    ''' Like OrdenPago and PagoProv, the getter creates an empty entity on first read, so callers
    ''' never get Nothing and may set fields without creating one first.
    ''' </summary>
    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _OrdenPago As orden_pago
    Public Property OrdenPago As orden_pago
        Get
            If _OrdenPago Is Nothing Then
                _OrdenPago = New orden_pago
            End If
            Return _OrdenPago
        End Get
        Set(value As orden_pago)
            _OrdenPago = value
        End Set
    End Property

    Private _PagoProv As pago_prov
    Public Property PagoProv As pago_prov
        Get
            If _PagoProv Is Nothing Then
                _PagoProv = New pago_prov
            End If
            Return _PagoProv
        End Get
        Set(value As pago_prov)
            _PagoProv = value
        End Set
    End Property

    Public Function getOrdenesDePago(Desde As Date, Hasta As Date, Optional cuenta_id As Integer = 0) As List(Of orden_pago)
        ' Filters by the current Proveedor's id and the date range; cuenta_id 0 is the default
        ' passed when the caller gives no account.
        Return orden_pago.FillListByFilter(getConn, "", 0, Proveedor.id, Desde, Hasta, cuenta_id, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Convenience overload that records no cash operation, passing 0 as the caja operation id.
    ''' </summary>
    Sub AnularOrdenDePago()
        AnularOrdenDePago(0)
    End Sub

    Sub AnularOrdenDePago(cajaOpId As Integer)
        Dim Titulo As String
        ' A new process row is inserted first because its generated id is what marks the order as
        ' cancelled further down.
        Dim Proceso As New proceso("ANULACION ORDEN PAGO")
        Proceso.fecha_operacion = OrdenPago.fechahora
        Proceso.caja_operacion_id = cajaOpId
        Proceso.Insert(getConn, gettrn)
        ' Each line is flagged "U" with its journal link cleared, so once updated it no longer
        ' points to a libro_diario entry.
        For Each f As orden_pago_linea In OrdenPago.lst_OrdenPagoLinea
            f.EstadoFila = "U"c
            f.libro_diario_id = 0
            f.libro_diario = Nothing
            f.Update(getConn, gettrn)
        Next
        ' anulado holds the cancellation process id rather than a flag, so a non-zero value ties
        ' the order to the process inserted above.
        OrdenPago.anulado = Proceso.id
        OrdenPago.Update(getConn, gettrn)
        Titulo = "Anulacion de orden de pago nro: " & OrdenPago.nro_orden & " del Proveedor " & OrdenPago.Proveedor.razon_social
        Dim Log As New log("ANULA ORDEN DE PAGO", "orden_pago", OrdenPago.id, Titulo)
        Log.Insert(getConn, gettrn)
    End Sub

    Function EliminarOrdenDePago()
        Dim Titulo As String
        ' Nothing is deleted here unless EliminarLiquidacion succeeds; when it refuses, the order
        ' stays untouched and False is returned.
        If EliminarLiquidacion() Then
            ' Lines go before the order row itself, since the order is deleted last.
            For Each opl As orden_pago_linea In OrdenPago.lst_OrdenPagoLinea
                opl.Delete(getConn, gettrn)
            Next

            If OrdenPago.DevengamientoProceso IsNot Nothing AndAlso OrdenPago.DevengamientoProceso.proceso_id > 0 Then
                OrdenPago.DevengamientoProceso.Delete(getConn, gettrn)
                ' The parent accrual is deleted only when no accrual-process links remain after
                ' removing this one, so an accrual shared with other orders survives.
                If Not OrdenPago.DevengamientoProceso.Devengamiento.lst_DevengamientoProceso.Any Then
                    OrdenPago.DevengamientoProceso.Devengamiento.Delete(getConn, gettrn)
                End If
            End If

            ' Journal entries from an earlier cancellation are removed too, so a cancelled order
            ' can still be deleted fully.
            If OrdenPago.ProcesoAnulado IsNot Nothing AndAlso OrdenPago.ProcesoAnulado.id <> 0 Then
                For Each ld In OrdenPago.ProcesoAnulado.lst_libro_diario
                    ld.Delete(getConn, gettrn)
                Next
            End If
            Titulo = "Eliminacion de Orden de Pago: " & OrdenPago.Proveedor.razon_social & " - Nro. " & OrdenPago.vNroOrden
            ' The log is written before the delete while OrdenPago.id and the supplier name are
            ' still at hand.
            Dim Log As New log("ELIMINA ORDEN PAGO", "orden_pago", OrdenPago.id, Titulo)
            Log.Insert(getConn, gettrn)
            OrdenPago.Delete(getConn, gettrn)
            Return True
        Else
            Return False
        End If
    End Function

    Function EliminarLiquidacion() As Boolean

        ' Guard pass: if any journal entry of any payment is tied to an advance already used by
        ' another order, the method stops before any write and names that order.
        For Each pp1 As pago_prov In OrdenPago.lst_PagoProv
            If pp1.Proceso.lstLibroDiario.Exists(Function(ld) ld.vOrdenPagoAsociadaPorAnticipo IsNot Nothing AndAlso ld.vOrdenPagoAsociadaPorAnticipo.id <> 0) Then
                ' Find uses the same predicate as Exists, so it returns the first matching entry
                ' and its order number goes into the message.
                Dim nOp As Integer = pp1.Proceso.lstLibroDiario.Find(Function(x) x.vOrdenPagoAsociadaPorAnticipo IsNot Nothing AndAlso x.vOrdenPagoAsociadaPorAnticipo.id <> 0).vOrdenPagoAsociadaPorAnticipo.nro_orden
                MessageBox.Show(String.Format("La Orden de Pago tiene Pagos asociados a Anticipos ya utilizados en otra Orden de Pago Nro. {0}.", nOp) & ControlChars.NewLine &
                                String.Format("Primero debe eliminar la Orden Nro. {0} para poder continuar.", nOp),
                                "Atención",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                Return False
            End If
        Next

        'elimino el cheque
        For Each pp In OrdenPago.lst_PagoProv
            ' The movement is deleted first; the cheque itself is deleted only when its movement
            ' list, reset right after, reports no entries left.
            pp.ChequeMovimiento.Delete(getConn, gettrn)
            pp.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pp.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pp.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If
        Next

        For Each opp As pago_prov In OrdenPago.lst_PagoProv
            ' For each payment the journal entries, account link and process links are deleted
            ' before the payment row that they reference.
            For Each ld In opp.Proceso.lst_libro_diario
                ld.Delete(getConn, gettrn)
            Next
            opp.Pago_prov_cuenta.Delete(getConn, gettrn)
            For Each ppp In opp.lst_PagoProvProceso
                ppp.Delete(getConn, gettrn)
            Next
            opp.Delete(getConn, gettrn)
            Dim Titulo As String = "Eliminacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & opp.ImportePeso
            Dim Log As New log("ELIMINA PAGO PROVEEDOR", "pago_prov", opp.id, Titulo)
            Log.Insert(getConn, gettrn)
        Next


        ' Withholdings are deleted with their process links; the log keys on orden_pago_id, so
        ' every row points to the order, not the withholding.
        For Each ropr In OrdenPago.lst_OrdenPagoRetencion
            For Each pppr In ropr.lst_PagoProvProceso
                pppr.Delete(getConn, gettrn)
            Next
            ropr.Delete(getConn, gettrn)
            Dim Titulo As String = "Eliminacion de retención " & ropr.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & ropr.importe_retenido
            Dim Log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", ropr.orden_pago_id, Titulo)
            Log.Insert(getConn, gettrn)
        Next
        ' Cleared once the loop ends so the in-memory order no longer holds the deleted
        ' withholdings.
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        ' Cash-note movements of the order's process are deleted one by one; bm and bdel are the
        ' same object, so bm.id and bm.Billete still give the log text.
        For Each bm In OrdenPago.Proceso.lstBilleteMovimiento
            Dim bdel As billete_movimiento = bm
            bdel.Delete(getConn, gettrn)
            Dim Titulo As String = "Eliminacion de movimiento de billete: " & bm.Billete.nro_serie & " " & bm.Billete.v_monedaBaseSimbolo & bm.Billete.denominacion & " por eliminación del pago."
            Dim Log As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", bm.id, Titulo)
            Log.Insert(getConn, gettrn)
        Next

        'actualizo el nro de orden pago a 0 para poder reutilizarlo, y el pto_vta_id
        OrdenPago.nro_orden = 0
        OrdenPago.pto_vta_id = 0
        OrdenPago.Update(getConn, gettrn)
        Return True
    End Function

    ''' <summary>
    ''' Unlike EliminarLiquidacion, payments and journal entries are kept; each entry gets a mirror
    ''' entry under NuevoProceso instead.
    ''' </summary>
    Private Sub AnularPagoProveedor(NuevoProceso As proceso)

        For Each pp In OrdenPago.lst_PagoProv
            pp.ChequeMovimiento.Delete(getConn, gettrn)
            pp.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pp.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pp.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If
        Next
        For Each opp As pago_prov In OrdenPago.lst_PagoProv
            For Each ld In opp.Proceso.lst_libro_diario
                Dim nLD As New libro_diario
                ' The clone is moved to the new process and has debe and haber swapped, so an
                ' entry with debe 100 and haber 0 gets a counter-entry with debe 0 and haber 100
                ' and the two net to zero.
                nLD = ld.Clone
                nLD.Proceso = NuevoProceso
                nLD.proceso_id = NuevoProceso.id
                nLD.debe = ld.haber
                nLD.haber = ld.debe
                nLD.Insert(getConn, gettrn)
            Next
            Dim Titulo As String = "Anulacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & opp.ImportePeso
            Dim Log As New log("ANULA PAGO PROVEEDOR", "pago_prov", opp.id, Titulo)
            Log.Insert(getConn, gettrn)
        Next

        ' Withholdings and cash-note movements are still deleted outright here, following the same
        ' steps as EliminarLiquidacion.
        For Each ropr In OrdenPago.lst_OrdenPagoRetencion
            For Each pppr In ropr.lst_PagoProvProceso
                pppr.Delete(getConn, gettrn)
            Next
            ropr.Delete(getConn, gettrn)
            Dim Titulo As String = "Eliminacion de retención " & ropr.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & ropr.importe_retenido
            Dim Log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", ropr.orden_pago_id, Titulo)
            Log.Insert(getConn, gettrn)
        Next
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        For Each bm In OrdenPago.Proceso.lstBilleteMovimiento
            Dim bdel As billete_movimiento = bm
            bdel.Delete(getConn, gettrn)
            Dim Titulo As String = "Eliminacion de movimiento de billete: " & bm.Billete.nro_serie & " " & bm.Billete.v_monedaBaseSimbolo & bm.Billete.denominacion & " por eliminación del pago."
            Dim Log As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", bm.id, Titulo)
            Log.Insert(getConn, gettrn)
        Next

    End Sub

End Class
