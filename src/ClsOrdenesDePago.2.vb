' Loads, cancels and deletes supplier payment orders and their linked accounting records, using
' the connection and transaction supplied by the base class (getConn, gettrn). The lazy properties
' hold the current supplier, order and payment, and callers set OrdenPago (or Proveedor, for
' queries) before calling any operation. Cancelling records a cancellation process and detaches
' the order lines from their journal entries. Deleting first undoes the settlement in
' EliminarLiquidacion, which can refuse, and only then removes lines, accrual links and the order
' itself. Each destructive step writes a log row through the same transaction.
Imports modEntities

Public Class ClsOrdenesDePago
    Inherits ClsMain
    Private _Proveedor As proveedor
    Private _OrdenPago As orden_pago
    Private _PagoProv As pago_prov

    ''' <summary>
    ''' Created on first read, so the getter never returns Nothing; if never assigned, callers get a
    ''' new, unsaved entity whose id is used as is by the query below.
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

    ''' <summary>
    ''' Filters orders by the current Proveedor.id and the given date range, passing cuenta_id
    ''' through unchanged; the other filter arguments are fixed as empty, zero or Nothing.
    ''' </summary>
    Function getOrdenesDePago(ByVal Desde As Date, ByVal Hasta As Date, Optional ByVal cuenta_id As Integer = 0) As List(Of orden_pago)
        Dim ordenes As List(Of orden_pago)
        ordenes = orden_pago.FillListByFilter(getConn, "", 0, Proveedor.id, Desde, Hasta, cuenta_id, Nothing, Nothing)
        Return ordenes
    End Function

    ''' <summary>
    ''' Cancels with 0 as the cash operation id.
    ''' </summary>
    Sub AnularOrdenDePago()
        AnularOrdenDePago(0)
    End Sub

    Sub AnularOrdenDePago(ByVal cajaOpId As Integer)
        ' The date given here is overwritten on the next line, so the cancellation process carries
        ' the order's own date and time.
        Dim ProcesoAnulado As New proceso("ANULACION ORDEN PAGO", "", Date.MinValue, "")
        ProcesoAnulado.fecha_operacion = OrdenPago.fechahora
        ProcesoAnulado.caja_operacion_id = cajaOpId  'Caja del usuario que anula
        ' Inserted before the order is updated so that ProcesoAnulado.id can be stored in
        ' OrdenPago.anulado below.
        ProcesoAnulado.Insert(getConn, gettrn)
        'Anulo los libro diarios
        For Each LineaOP In OrdenPago.lst_OrdenPagoLinea
            ' Marks each line for update and clears both the id and the object reference, so the
            ' saved line no longer points to its journal entry; the journal entry rows are not
            ' deleted here.
            LineaOP.EstadoFila = "U"c
            LineaOP.libro_diario_id = 0
            LineaOP.libro_diario = Nothing
            LineaOP.Update(getConn, gettrn)
        Next

        'Anulo la orden de pago
        OrdenPago.anulado = ProcesoAnulado.id
        OrdenPago.Update(getConn, gettrn)

        ' Reads the supplier name from the order's own Proveedor, not from this class's Proveedor
        ' property.
        Dim logDetalle As String = "Anulacion de orden de pago nro: " & OrdenPago.nro_orden & " del Proveedor " & OrdenPago.Proveedor.razon_social
        Dim llog As New log("ANULA ORDEN DE PAGO", "orden_pago", OrdenPago.id, logDetalle)
        llog.Insert(getConn, gettrn)
    End Sub
    Public Function EliminarOrdenDePago()
        Dim logDetalle As String
        Dim log As log

        ' Nothing is deleted when EliminarLiquidacion returns False, because its only False path
        ' runs before any of its deletions.
        If EliminarLiquidacion() Then
            For Each Linea In OrdenPago.lst_OrdenPagoLinea
                Linea.Delete(getConn, gettrn)
            Next

            ' The accrual link is removed only when it exists with a positive proceso_id, and the
            ' accrual itself only when no other process still refers to it.
            If Not OrdenPago.DevengamientoProceso Is Nothing AndAlso OrdenPago.DevengamientoProceso.proceso_id > 0 Then
                OrdenPago.DevengamientoProceso.Delete(getConn, gettrn)

                'Elimino el devengamiento si no tiene otros procesos asociados
                If Not OrdenPago.DevengamientoProceso.Devengamiento.lst_DevengamientoProceso.Any Then
                    OrdenPago.DevengamientoProceso.Devengamiento.Delete(getConn, gettrn)
                End If

            End If

            'Elimino el proceso de la Anulacion de la orden de Pago
            If Not OrdenPago.ProcesoAnulado Is Nothing AndAlso Not OrdenPago.ProcesoAnulado.id = 0 Then
                For Each Linea In OrdenPago.ProcesoAnulado.lst_libro_diario
                    Linea.Delete(getConn, gettrn)
                Next
            End If

            ' Built before the order is deleted so its supplier and number are still readable.
            logDetalle = "Eliminacion de Orden de Pago: " & OrdenPago.Proveedor.razon_social & " - Nro. " & OrdenPago.vNroOrden
            log = New log("ELIMINA ORDEN PAGO", "orden_pago", OrdenPago.id, logDetalle)
            log.Insert(getConn, gettrn)

            OrdenPago.Delete(getConn, gettrn)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The anticipo check runs over all payments before any change, then deletions follow this
    ''' order: cheque movements, each payment's journal entries, account, process links and row,
    ''' retentions, banknote movements, and finally the reset of the order number.
    ''' </summary>
    Function EliminarLiquidacion() As Boolean

        'Verifico que no exista un LD de otra OP asociado a algun anticipo usado en esta OP
        For Each pago_prov In OrdenPago.lst_PagoProv
            If pago_prov.Proceso.lstLibroDiario.Exists(Function(ld) Not ld.vOrdenPagoAsociadaPorAnticipo Is Nothing AndAlso Not ld.vOrdenPagoAsociadaPorAnticipo.id = 0) Then

                ' Uses the same predicate as Exists above, so Find returns an entry; the message
                ' shows the first matching order's number.
                Dim strNroOrden As Integer = pago_prov.Proceso.lstLibroDiario.Find(Function(x) Not x.vOrdenPagoAsociadaPorAnticipo Is Nothing AndAlso Not x.vOrdenPagoAsociadaPorAnticipo.id = 0).vOrdenPagoAsociadaPorAnticipo.nro_orden
                MessageBox.Show("La Orden de Pago tiene Pagos asociados a Anticipos ya utilizados en otra Orden de Pago Nro. " & strNroOrden & "." & vbNewLine & "Primero debe eliminar la Orden Nro. " & strNroOrden & " para poder continuar.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        Next

        'Elimino la relacion que hay con los Cheques
        For Each pago_prov In OrdenPago.lst_PagoProv
            pago_prov.ChequeMovimiento.Delete(getConn, gettrn)

            ' The list is reset and then read, relying on its getter to supply the remaining
            ' movements, so the cheque is deleted only when none remain after the delete above.
            pago_prov.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pago_prov.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pago_prov.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If
        Next

        For Each pago_prov In OrdenPago.lst_PagoProv

            'Elimino los Libros Diarios relacionados al Pago Proveedor
            For Each LibroDiario In pago_prov.Proceso.lst_libro_diario
                LibroDiario.Delete(getConn, gettrn)
            Next

            pago_prov.Pago_prov_cuenta.Delete(getConn, gettrn)

            For Each pagoProvProceso In pago_prov.lst_PagoProvProceso
                pagoProvProceso.Delete(getConn, gettrn)
            Next

            pago_prov.Delete(getConn, gettrn)

            'Log
            Dim LogDetalle As String = "Eliminacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pago_prov.ImportePeso
            Dim log As New log("ELIMINA PAGO PROVEEDOR", "pago_prov", pago_prov.id, LogDetalle)
            log.Insert(getConn, gettrn)
        Next

        'Elimino las retenciones si existieran 
        For Each OpRetencion In OrdenPago.lst_OrdenPagoRetencion
            For Each pagoProvProceso In OpRetencion.lst_PagoProvProceso
                pagoProvProceso.Delete(getConn, gettrn)
            Next
            OpRetencion.Delete(getConn, gettrn)
            'Log
            Dim LogDetalle As String = "Eliminacion de retención " & OpRetencion.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & OpRetencion.importe_retenido
            Dim log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", OpRetencion.orden_pago_id, LogDetalle)
            log.Insert(getConn, gettrn)
        Next
        ' Clearing the list stops the order from still holding the retention objects just deleted.
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        'Elimino los movimientos de Billetes si existieran
        For Each mov In OrdenPago.Proceso.lstBilleteMovimiento
            mov.Delete(getConn, gettrn)

            'Log
            Dim LogDetalle As String = "Eliminacion de movimiento de billete: " & mov.Billete.nro_serie & " " & mov.Billete.v_monedaBaseSimbolo & mov.Billete.denominacion & " por eliminación del pago."
            Dim log As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", mov.id, LogDetalle)
            log.Insert(getConn, gettrn)
        Next

        ' The order row survives this method with its number and point of sale zeroed;
        ' EliminarOrdenDePago deletes it afterwards.
        OrdenPago.nro_orden = 0
        OrdenPago.pto_vta_id = 0
        OrdenPago.Update(getConn, gettrn)

        Return True
    End Function

    ''' <summary>
    ''' Reverses the payments' accounting instead of deleting it: cheque links, retentions and
    ''' banknote movements are removed as in EliminarLiquidacion, but journal entries are copied
    ''' into NuevoProceso with sides swapped, and the payment rows stay.
    ''' </summary>
    Private Sub AnularPagoProveedor(ByVal NuevoProceso As proceso)

        For Each pago_prov In OrdenPago.lst_PagoProv
            pago_prov.ChequeMovimiento.Delete(getConn, gettrn)

            pago_prov.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pago_prov.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pago_prov.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If
        Next

        For Each pago_prov In OrdenPago.lst_PagoProv

            'Mando los Libros Diarios relacionados al Pago Proveedor para revertirlos
            For Each LibroDiario In pago_prov.Proceso.lst_libro_diario
                Dim nLibroDiario = New libro_diario()
                nLibroDiario = LibroDiario.Clone
                ' NuevoProceso must already be inserted, since its id is copied onto each
                ' reversing entry.
                nLibroDiario.Proceso = NuevoProceso
                nLibroDiario.proceso_id = NuevoProceso.id
                ' Swapping debe and haber produces the offsetting entry; for example, debe 150 and
                ' haber 0 becomes debe 0 and haber 150, so the pair nets to zero.
                nLibroDiario.debe = LibroDiario.haber
                nLibroDiario.haber = LibroDiario.debe
                nLibroDiario.Insert(getConn, gettrn)
            Next

            'Log de Anulacion
            Dim LogDetalle As String = "Anulacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pago_prov.ImportePeso
            Dim log As New log("ANULA PAGO PROVEEDOR", "pago_prov", pago_prov.id, LogDetalle)
            log.Insert(getConn, gettrn)
        Next

        ' The retentions are deleted outright rather than reversed, each with its process links
        ' and a log row.
        For Each OpRetencion In OrdenPago.lst_OrdenPagoRetencion
            For Each pagoProvProceso In OpRetencion.lst_PagoProvProceso
                pagoProvProceso.Delete(getConn, gettrn)
            Next
            OpRetencion.Delete(getConn, gettrn)
            'Log
            Dim LogDetalle As String = "Eliminacion de retención " & OpRetencion.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & OpRetencion.importe_retenido
            Dim log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", OpRetencion.orden_pago_id, LogDetalle)
            log.Insert(getConn, gettrn)
        Next
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        ' The banknote movements of the order's process are deleted and logged one by one, with
        ' the same log text as when a payment is deleted.
        For Each mov In OrdenPago.Proceso.lstBilleteMovimiento
            mov.Delete(getConn, gettrn)

            'Log
            Dim LogDetalle As String = "Eliminacion de movimiento de billete: " & mov.Billete.nro_serie & " " & mov.Billete.v_monedaBaseSimbolo & mov.Billete.denominacion & " por eliminación del pago."
            Dim log As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", mov.id, LogDetalle)
            log.Insert(getConn, gettrn)
        Next
    End Sub
End Class
