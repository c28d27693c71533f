' Manages supplier purchase invoices: it holds a supplier filter, a current invoice and a loaded
' invoice list, and offers loading, voiding, deleting, marking, reconciling, re-posting, editing
' and delivery-note generation over them. Loading fills lstFacturasCompra for the current
' Proveedor, and the grid helpers then turn selected rows back into factura objects for the remito
' checks and marking. Most write methods work on getConn and gettrn without committing, so the
' caller must open the transaction and commit or roll it back. ExcluirControlFactPendientes and
' GenerarRemitoGALLENIA open, commit and roll back their own transaction instead.
Imports modEntities
Imports modFunciones
Imports modPermisos
Imports System.Windows.Forms

Public Class ClsFacturasCompra
    Inherits ClsMain
    ''' <summary>
    ''' Backing field for Proveedor; the getter creates an empty proveedor on first read, so callers
    ''' such as CargarlstFacturasCompra and DevolverChequeRechazado can read Proveedor.entidad_id
    ''' without a null check.
    ''' </summary>
    Private _Proveedor As proveedor
    Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for Factura, the invoice acted on by the void, delete, reconcile, re-post and
    ''' update methods; read through the property, it is never Nothing.
    ''' </summary>
    Private _Factura As factura
    Property Factura As factura
        Get
            If _Factura Is Nothing Then _Factura = New factura
            Return _Factura
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for the loaded list; the getter returns an empty list rather than Nothing
    ''' until CargarlstFacturasCompra assigns one.
    ''' </summary>
    Private _lstFacturasCompra As List(Of factura)
    Property lstFacturasCompra As List(Of factura)
        Get
            If _lstFacturasCompra Is Nothing Then _lstFacturasCompra = New List(Of factura)
            Return _lstFacturasCompra
        End Get
        Set(value As List(Of factura))
            _lstFacturasCompra = value
        End Set
    End Property
    ''' <summary>
    ''' Loads purchase invoices of the current Proveedor into lstFacturasCompra; the two calls
    ''' differ only in the sixth argument, which is True when sucursal_id is 0 and False for a
    ''' specific branch.
    ''' </summary>
    Public Sub CargarlstFacturasCompra(desde As Date, hasta As Date, sucursal_id As Integer, Optional cuenta_id As Integer = 0, Optional numero As String = "")
        ' A non-blank invoice number overrides the date range: assigning Nothing to a Date gives
        ' its default value, so both bounds are reset before the query.
        If Not String.IsNullOrWhiteSpace(numero) Then
            desde = Nothing
            hasta = Nothing
        End If
        If sucursal_id = 0 Then
            lstFacturasCompra = factura.FillListByParameters(getConn, numero, desde, hasta, Proveedor.entidad_id, True, "PROVEEDOR", 0, "AMBOS", True, sucursal_id, Nothing, Nothing, cuenta_id)
        Else
            lstFacturasCompra = factura.FillListByParameters(getConn, numero, desde, hasta, Proveedor.entidad_id, False, "PROVEEDOR", 0, "AMBOS", True, sucursal_id, Nothing, Nothing, cuenta_id)
        End If
        ' Related data is loaded in one pass over the whole list, and only when the query returned
        ' at least one invoice.
        If Not lstFacturasCompra.Count = 0 Then factura.CargarRelaciones(lstFacturasCompra)

    End Sub


    ''' <summary>
    ''' Sets the excluir_control_remito flag of the given invoice in its own transaction; returns
    ''' True after commit, False when factura is Nothing, and on any failure rolls back and throws a
    ''' new exception prefixed with a generic message.
    ''' </summary>
    Public Function ExcluirControlFactPendientes(factura As factura, excluir As Boolean)
        Dim resultado As Boolean = False
        If factura IsNot Nothing Then
            With factura
                IniciarTrn()
                Try
                    .excluir_control_remito = excluir
                    .Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                    gettrn.Commit()
                    resultado = True
                Catch ex As Exception
                    gettrn.Rollback()
                    Throw New Exception("La operación no pudo realizarse." + vbCrLf + ex.Message)
                End Try
            End With
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Voids the current invoice inside the caller's transaction: logs it, creates a void process
    ''' with a reversing journal entry, saves the invoice, releases or returns cheques tied to its
    ''' lines, and drops the delivery-note links of its lines.
    ''' </summary>
    Public Sub AnularFactura()
        With Factura
            'entrada de log
            Dim cadena As String = ""
            cadena = "ANULACION FACTURA COMPRA " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura
            Dim l As New log("ANULACION FACTURA COMPRA", GetType(factura).Name, cadena)
            l.setAdicional("id", .id)
            l.Insert(getConn, gettrn)

            'asiento contable
            Dim proc As New proceso("ANULACION FACTURA COMPRA", .nro_factura, .fecha, "")
            proc.observacion = cadena
            ' The invoice's anulado field takes the value returned by inserting the void process;
            ' it must be set before the invoice Update further down so that value is saved.
            .anulado = proc.Insert(getConn, gettrn)

            ' The journal lines are read from the invoice's original proceso_id, not from the new
            ' void process, so they are the entry being reversed.
            proc.lst_libro_diario = libro_diario.FillListByProceso(.proceso_id, getConn)
            'anula todo el asiento
            Dim lstLibroDiario As New List(Of libro_diario)
            For Each ld As libro_diario In proc.lst_libro_diario
                ' Each original line is cloned and negated, e.g. a line with debe 1000 and haber 0
                ' becomes debe -1000 and haber 0, so the original and the clone sum to zero.
                Dim nuevoLd As libro_diario = ld.Clone
                'rebobino haber y debe para que luego pueda hacerse el insert y los importes queden en negativo
                With nuevoLd
                    .haber *= -1
                    .debe *= -1
                    ' Clearing the id and pointing proceso_id at the new process makes each clone
                    ' a separate line of the void entry instead of a change to the original line.
                    .id = 0
                    .proceso_id = proc.id
                End With
                lstLibroDiario.Add(nuevoLd)
            Next
            libro_diario.AsientoContableTodo(lstLibroDiario, getConn, gettrn)

            'marco la factura de compra como anulada
            .Update(getConn, gettrn)
            For Each FacturaLinea In .lst_FacturaLinea
                ' Only lines that carry a cheque movement (id > 0) take part in the cheque
                ' handling.
                If FacturaLinea.Cheque_Movimiento.id > 0 Then
                    ' The cheque is handed back only if it is in cartera or its last movement is
                    ' the one this line created; any other state makes the whole void fail.
                    If FacturaLinea.Cheque_Movimiento.Cheque.vEnCartera Or FacturaLinea.Cheque_Movimiento.Cheque.vUltimoMovimiento.id = FacturaLinea.Cheque_Movimiento.id Then
                        'Se encuentra en cartera, o la última acción fue la de generar este cheque, así que se toma y se cambia el número y se pone a disposición
                        'del cliente
                        'si tenia cheque rechazado se vuelve a poner como vacio x setear el valor por defecto del campo
                        If FacturaLinea.Cheque_Movimiento.Cheque.vRechazado Then
                            ' A rejected cheque has its rechazado value reset to the default for
                            ' that field's type before the new movement is recorded.
                            FacturaLinea.Cheque_Movimiento.Cheque.rechazado = dbCOLUMNS.getDefaultValue(FacturaLinea.Cheque_Movimiento.Cheque.rechazado.GetType)
                            FacturaLinea.Cheque_Movimiento.Cheque.Update(getConn, gettrn)
                        End If
                        Dim cheque_movimiento As New cheque_movimiento
                        ' The new movement records the void as an outgoing move in the session's
                        ' branch, linked to the invoice line that produced the original movement.
                        cheque_movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("ANULACION ND PROVEEDOR", "EGRESO")
                        cheque_movimiento.cheque_id = FacturaLinea.Cheque_Movimiento.cheque_id
                        cheque_movimiento.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        cheque_movimiento.factura_linea_id = FacturaLinea.id
                        cheque_movimiento.Insert(getConn, gettrn)

                    Else
                        ' Throwing here stops the loop part way; writes already made stay in the
                        ' caller's transaction, which must be rolled back.
                        Throw New Exception("No se pudo devolver el cheque al proveedor.")
                    End If
                End If
            Next

            'desasocio los remitos si corresponde
            If .lst_FacturaLinea.Exists(Function(x) x.lst_factura_Linea_Remito_Linea.Count <> 0) Then
                For Each linea In .lst_FacturaLinea
                    For Each remito_linea In linea.lst_factura_Linea_Remito_Linea
                        remito_linea.Delete(getConn, gettrn)
                    Next
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes the current invoice and everything tied to it inside the caller's transaction,
    ''' removing child records before their parents: line dependents, lines, invoice children, the
    ''' invoice, then its journal lines, communication and process.
    ''' </summary>
    Public Sub EliminarFactura()
        With Factura
            Dim cadena As String = ""
            cadena = "ELIMINACION FACTURA COMPRA " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura
            ' Unlike the void log, this log overload takes the invoice id directly instead of via
            ' setAdicional.
            Dim l As New log("ELIMINACION FACTURA COMPRA", GetType(factura).Name, .id, cadena)
            l.Insert(getConn, gettrn)

            ' Each invoice line is cleared of its debit or credit notes, order links,
            ' delivery-note links, cheque movement, price records and purchase-order links before
            ' the line itself is deleted.
            For Each FacturaLinea In .lst_FacturaLinea
                'elimino notas credito asociadas a la linea
                FacturaLinea.CredDeb.Delete(getConn, gettrn)

                'elimino y/o deassocio notas de credito asociadas
                For Each ndc In FacturaLinea.lst_CredDeb
                    ndc.Delete(getConn, gettrn)
                Next


                For Each lfo As factura_linea_orden In FacturaLinea.lst_Factura_Linea_Orden
                    lfo.Delete(getConn, gettrn)
                Next

                ' Delivery-note lines are not deleted, only unlinked by setting factura_linea_id
                ' to 0, so the delivery notes survive the invoice.
                If FacturaLinea.lst_Remito_Linea.Count > 0 Then
                    For Each Remito_Linea In FacturaLinea.lst_Remito_Linea
                        'los Remito_Linea quedan desvinculados de la línea de factura.
                        Remito_Linea.factura_linea_id = 0
                        Remito_Linea.Update(getConn, gettrn)
                    Next
                End If

                ' Cheque handling here keys on cheque_id > 0, unlike AnularFactura, which tests
                ' the movement id.
                If FacturaLinea.Cheque_Movimiento.cheque_id > 0 Then
                    FacturaLinea.Cheque_Movimiento.Delete(getConn, gettrn)
                    ' The equality test relies on the rejection time and the movement time being
                    ' written with the same value, as DevolverChequeRechazado does.
                    If FacturaLinea.Cheque_Movimiento.Cheque.rechazado = FacturaLinea.Cheque_Movimiento.fechahora Then
                        'significa que la factura fue la que lo rechazo, ya que la fecha hora de rechazo coincide con la del movimiento
                        'que genera la factura
                        'hay que eliminar la rechazo del cheque, poniendole la fecha por default que en el caso de null es el año 1900
                        FacturaLinea.Cheque_Movimiento.Cheque.rechazado = CType("1900-01-01 00:00:00", Date)
                        FacturaLinea.Cheque_Movimiento.Cheque.Update(getConn, gettrn)
                    End If
                End If

                For Each factura_linea_precio In FacturaLinea.lst_Factura_Linea_Precio
                    factura_linea_precio.Delete(getConn, gettrn)
                Next

                For Each factura_linea_remito_linea In FacturaLinea.lst_factura_Linea_Remito_Linea
                    factura_linea_remito_linea.Delete(getConn, gettrn)
                Next

                For Each ordencompra_linea_comprobante_linea In FacturaLinea.lst_ordencompra_linea_comprobante_linea
                    ordencompra_linea_comprobante_linea.Delete(getConn, gettrn)
                Next

                FacturaLinea.Delete(getConn, gettrn)
            Next

            For Each Factura_Extra In .lst_FacturaExtra
                Factura_Extra.Delete(getConn, gettrn)
            Next

            For Each PagoDetalle In .lst_PagoDetalle
                PagoDetalle.Delete(getConn, gettrn)
            Next

            For Each Factura_Impuesto In .lst_FacturaImpuesto
                Factura_Impuesto.Delete(getConn, gettrn)
            Next

            For Each mesa_entrada_seguimiento In .lst_MesaEntradaSeguimiento
                mesa_entrada_seguimiento.Delete(getConn, gettrn)
            Next

            ' A linked purchase order is released: its invoice id is cleared and its state set
            ' back to APROBADO.
            If .OrdenCompra.id > 0 Then
                .OrdenCompra.factura_id = 0
                .OrdenCompra.estado = "APROBADO"
                .OrdenCompra.Update(getConn, gettrn)
            End If

            ' The invoice row is removed after all its children and before the accounting records
            ' below.
            .Delete(getConn, gettrn)

            'Eliminar registros contables
            For Each ld As libro_diario In .Proceso.lst_libro_diario
                ' An IVA book line is removed only when it points to a journal line
                ' (libro_diario_id > 0), and before that journal line is deleted.
                If ld.Libro_Iva_Linea.libro_diario_id > 0 Then
                    ld.Libro_Iva_Linea.Delete(getConn, gettrn)
                End If
                ld.Delete(getConn, gettrn)
            Next

            .Comunicacion_linea.Delete(getConn, gettrn)
            ' The parent communication is deleted only when its list of communication lines is
            ' empty.
            If .Comunicacion_linea.Comunicacion.lst_ComunicacionLinea.Count = 0 Then
                .Comunicacion_linea.Comunicacion.Delete(getConn, gettrn)
            End If
            .Proceso.Delete(getConn, gettrn)

        End With
    End Sub
    ''' <summary>
    ''' Returns a cheque that was used on a supplier debit note of the current Proveedor: the newest
    ''' matching movement is rewritten in place as a return to cartera, and the cheque's rejection
    ''' time moves to now if this movement had set it.
    ''' </summary>
    Public Sub DevolverChequeRechazado(c As cheque)

        ' Only movements tied to an invoice line whose invoice belongs to the current Proveedor
        ' count, newest first; the query is deferred, so Count and First each run it.
        Dim movimientos = From mov As cheque_movimiento In c.lstChequeMovimiento Where mov.factura_linea_id > 0 AndAlso mov.Factura_linea.Factura.entidad_id = Proveedor.entidad_id Order By mov.fechahora Descending
        If movimientos.Count > 0 Then
            ' One timestamp is taken and used for both the rejection time and the movement time,
            ' so the two stay equal for later equality checks.
            Dim fecha As Date = FechaHora
            Dim ul As cheque_movimiento = movimientos.First
            With ul
                'primero actualizamos la fecha de rechazo
                If .Cheque.rechazado = .fechahora Then
                    .Cheque.rechazado = fecha
                    .Cheque.Update(getConn, gettrn)
                End If
                .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                'actualizo ultima sucursal
                .Cheque.v_UltimoMovimientoSuc = .Cheque.lstChequeMovimiento.OrderByDescending(Function(x) x.fechahora).ToList.Find(Function(x) x.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id)
                'Devolvemos el cheque al cliente y lo ponemos en cartera nuevamente
                If .Cheque.v_UltimoMovimientoSuc.movimiento_estado_id = movimiento_estado.getIdEstado("EN PROVEEDOR - RECHAZADO A CLIENTE", "NEUTRO") Then
                    'Si el cheque estaba en disposición del cliente, por haber sido rechazado sin fondos, la devolución del cheque al cliente, arrojó dicho resultado
                    'Entonces se va con ese estado de cartera con cobertura en la mano 
                    .movimiento_estado_id = movimiento_estado.getIdEstado("EN CARTERA - A DEVOLVER", "INGRESO")
                Else
                    'Sino era así, el estado que contemplaba la situación anterior era el de rechazado en cartera
                    .movimiento_estado_id = movimiento_estado.getIdEstado("EN CARTERA - RECHAZADO", "INGRESO")
                End If
                .fechahora = fecha
                .Update(getConn, gettrn)
            End With
            ' The cheque's movement list is cleared after the edit, so the list read before the
            ' change is not kept on the object.
            c.lstChequeMovimiento = Nothing
        Else
            ' Thrown when no movement of this cheque links to an invoice of the current supplier.
            Throw New Exception("No se encontró la nota de débito asociada")
        End If

    End Sub
    ''' <summary>
    ''' Maps selected grid rows to their bound invoices in selection order; each DataBoundItem must
    ''' be a factura or the cast throws.
    ''' </summary>
    Function FacturasSeleccionadas(filasSeleccionadas As DataGridViewSelectedRowCollection) As List(Of factura)
        'Arma las facturas seleccionadas
        Dim lstFacturas As New List(Of factura)
        For Each fv As DataGridViewRow In filasSeleccionadas
            lstFacturas.Add(CType(fv.DataBoundItem, factura))
        Next
        Return lstFacturas
    End Function
    Public Function GenerarLstNrosRemitos(lstFacturas As List(Of factura)) As List(Of String)
        Dim lstNrosRemitosAux As New List(Of String)
        Dim lstRetorno As New List(Of String)
        Dim lstFacturaLineaEliminada As New List(Of factura_linea)
        For Each f As factura In lstFacturas
            ' The same line filter is used twice: once to collect the lines, once to collect each
            ' invoice's distinct delivery-note numbers.
            lstFacturaLineaEliminada.AddRange(f.lst_FacturaLinea.Where(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)))
            lstNrosRemitosAux.AddRange(f.lst_FacturaLinea.Where(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)).Select(Function(x) x.nro_remito).Distinct.ToList)
        Next

        ' Lines whose pending quantity differs from their full quantity are partly delivered; e.g.
        ' cantidad 5 with 2 pending stays, while 5 with 5 pending is dropped.
        lstFacturaLineaEliminada = lstFacturaLineaEliminada.FindAll(Function(x) x.cantidad <> x.v_CantidadPendienteRemitoLinea).ToList
        Dim todos As Boolean = False
        If lstFacturaLineaEliminada.Any Then
            For Each FacturaLinea In lstFacturaLineaEliminada
                If Not String.IsNullOrWhiteSpace(FacturaLinea.nro_remito) Then
                    Dim nro = lstNrosRemitosAux.Find(Function(x) x = FacturaLinea.nro_remito)
                    If nro IsNot Nothing Then
                        lstNrosRemitosAux.Remove(nro)
                        todos = True
                    End If
                End If
            Next
        End If

        For Each nro In lstNrosRemitosAux.Distinct.ToList
            ' Blank or whitespace numbers are shown as "SIN NRO." instead of an empty entry.
            If String.IsNullOrWhiteSpace(nro) Then nro = "SIN NRO."
            lstRetorno.Add(nro)
        Next

        If (lstRetorno.Count > 1) OrElse (lstRetorno.Count = 1 And todos) Then lstRetorno.Add("TODOS")

        Return lstRetorno.OrderBy(Function(x) x).ToList
    End Function
    ''' <summary>
    ''' Decides whether one delivery note can be built from the selected invoices: none may have
    ''' vFacturaParcialAdic = 1 or vRealAdic False, at least one line must have a pending quantity
    ''' and a product, and none may be voided (-1) or of a type other than COMPRA.
    ''' </summary>
    Public Function PodemosGenerarRemitoDeVariasFacturas(filasSeleccionadas As DataGridViewSelectedRowCollection) As Boolean
        Dim resultado As Boolean
        Dim lstFacturas As New List(Of factura)
        lstFacturas = FacturasSeleccionadas(filasSeleccionadas)
        If lstFacturas.Exists(Function(f) f.vFacturaParcialAdic = 1) OrElse lstFacturas.Exists(Function(x) Not x.vRealAdic) Then
            Return False
        Else
            'analizo si hay alguna de otra sucursal y si tiene el permiso habilitado
            If lstFacturas.Exists(Function(x) x.sucursal_id <> ClsVariablesSesion.Instancia.Sucursal.id) Then
                'controlamos que el usuario tenga el permiso de generar remitos de otra sucursal
                clsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "GENERAR FACTURA-REMITO PROVEEDOR DESDE OTRA SUCURSAL", False, "", "Autorizar la generación de factura-remito proveedor desde otra sucursal.")
            End If
            resultado = False

            Dim lstFacturaLineaEliminada As New List(Of factura_linea)

            For Each f As factura In lstFacturas
                ' Each invoice adds its lines that still have a pending quantity and a stock or
                ' regular product.
                If f.lst_FacturaLinea.Exists(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)) Then
                    lstFacturaLineaEliminada.AddRange(f.lst_FacturaLinea.FindAll(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)))
                End If
            Next

            resultado = (lstFacturaLineaEliminada.Count > 0)
            ' Checking anulado and tipo_factura after the line count means an empty selection or
            ' no pending lines already gives False.
            If resultado And Not lstFacturas.Exists(Function(x) x.anulado = -1 Or x.tipo_factura <> "COMPRA") Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Toggles the marcado flag of each selected invoice and saves it in the caller's transaction;
    ''' when marking, the user's name and the current time are stored in the marcado additional
    ''' value, and unmarking stores an empty string.
    ''' </summary>
    Public Sub MarcarFactura(filasSeleccionadas As DataGridViewSelectedRowCollection)
        Try
            For Each factura As factura In FacturasSeleccionadas(filasSeleccionadas)
                factura.marcado = Not factura.marcado
                If factura.marcado Then
                    factura.setAdicional("marcado", ClsVariablesSesion.Instancia.Usuario.nombre + " (" & FechaHora & ")")
                Else
                    factura.setAdicional("marcado", "")
                End If
                factura.Update(getConn, gettrn)
            Next
        Catch ex As Exception
            ' The exception is rethrown with only its message, so the original type and stack
            ' trace are not kept.
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reconciles the current invoice: sets conciliado, recomputes each line's IVA from its
    ''' product, saves the invoice, the process number and the lines, rebuilds the journal entry and
    ''' logs the old and new numbers.
    ''' </summary>
    Public Sub ConciliarPrueba(nroAnterior As String)
        Try
            With Factura
                .conciliado = True
                For Each facturaLinea In .lst_FacturaLinea
                    facturaLinea.iva = facturaLinea.Producto.ObtenerIVA(facturaLinea.Producto.lstProductoCalculo)
                    ' A line whose computed IVA is 0 gets 21 instead.
                    If facturaLinea.iva = 0 Then
                        facturaLinea.iva = 21
                    End If
                Next

                'Actualizamos la tabla "factura" (..., conciliado, ...)
                .Update(getConn, gettrn)

                ' The process's comprobante is set to the current invoice number so the rebuilt
                ' entry carries it.
                .Proceso.comprobante = Factura.nro_factura
                .Proceso.Update(getConn, gettrn)

                For Each fl As factura_linea In Factura.lst_FacturaLinea
                    'Actualizamos el campo iva en la tabla factura_linea de cada línea del detalle
                    fl.Update(getConn, gettrn)
                    ' Each saved line gets a back reference to the current invoice before the
                    ' entry is rebuilt from it.
                    fl.Factura = Factura
                Next

                ' The old journal lines are deleted before CompraContable_nueva builds the new
                ' entry, so the two entries never coexist.
                For Each ld As libro_diario In .Proceso.lst_libro_diario
                    ld.Delete(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                Next

                Dim moneda As New moneda
                ' The first currency in the list is used; First throws if that list is empty.
                moneda = ClsEnumerados.Instancia.lst_Moneda.First
                ClsCompraContable.CompraContable_nueva(Factura, moneda, ClsVariablesSesion.Instancia)

                ' The log text pairs the number passed in with the current one, e.g. "Concilio
                ' Factura: 0001-5 -> 0001-7".
                Dim cadena As String = "Concilio Factura: " & nroAnterior & " -> " & Factura.nro_factura
                Dim l As New log("CONCILIAR COMPRA PRUEBA", GetType(factura).Name, cadena)
                l.setAdicional("id", Factura.id)
                l.Insert(getConn, gettrn)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the current invoice's journal entry in the caller's transaction: each old line is
    ''' detached from its cheque movement, has its IVA book line removed when linked, and is
    ''' deleted, then CompraContable_nueva posts a new entry.
    ''' </summary>
    Public Sub ReAsiento()
        'Rehace el asiento de la factura. Sin los cambios muchas veces anómalos
        Dim moneda As New moneda
        moneda = ClsEnumerados.Instancia.lst_Moneda.First
        For Each ld In Factura.Proceso.lst_libro_diario
            ' The cheque movement is detached (libro_diario_id = 0) and saved before its journal
            ' line is deleted, so it no longer points at that line.
            ld.ChequeMovimiento.libro_diario_id = 0
            ld.ChequeMovimiento.Update(getConn, gettrn)
            If ld.Libro_Iva_Linea.libro_diario_id > 0 Then ld.Libro_Iva_Linea.Delete(getConn, gettrn)
            ld.Delete(getConn, gettrn)
        Next
        ClsCompraContable.CompraContable_nueva(Factura, moneda, ClsVariablesSesion.Instancia)
    End Sub
    ''' <summary>
    ''' Saves edits to the current invoice and logs which header fields changed compared with
    ''' facturaAnterior; the journal entry is rebuilt unless vFacturaParcialAdic is 1.
    ''' </summary>
    Public Sub ActualizarFactura(facturaAnterior As factura)
        Dim d As New List(Of String)
        Dim descripcion As String = ""

        If facturaAnterior.nro_factura <> Factura.nro_factura Then
            d.Add(New String("Nro. Factura Anterior: " & facturaAnterior.nro_factura))
        End If

        ' Date and due date are compared by calendar day only, so a change of time of day alone is
        ' not logged.
        If facturaAnterior.fecha.Date <> Factura.fecha.Date Then
            d.Add(New String("Fecha Anterior: " & facturaAnterior.fecha.Date))
        End If

        If facturaAnterior.vencimiento.Date <> Factura.vencimiento.Date Then
            d.Add(New String("Vto. Anterior: " & facturaAnterior.vencimiento.Date))
        End If

        ' Observations are compared ignoring case and surrounding spaces, but the old text is
        ' logged as it was.
        If facturaAnterior.observacion.Trim.ToLower <> Factura.observacion.Trim.ToLower Then
            d.Add(New String("Observaciones Anterior: " & facturaAnterior.observacion))
        End If

        ' Changes are joined with " / ", e.g. "Nro. Factura Anterior: 0001-5 / Vto. Anterior:
        ' ..."; with no changes the description is empty and the log is still written.
        descripcion = String.Join(" / ", d.Select(Function(x) x.ToString))

        Try
            Factura.Update(getConn, gettrn)

            ' When the accounting rebuild runs, every old journal line is first detached from its
            ' cheque movement, its IVA book line deleted and the line itself deleted, then a new
            ' entry is posted.
            If Factura.vFacturaParcialAdic <> 1 Then
                For Each ld In Factura.Proceso.lst_libro_diario
                    ld.ChequeMovimiento.libro_diario_id = 0
                    ld.ChequeMovimiento.Update(getConn, gettrn)

                    ld.Libro_Iva_Linea.Delete(getConn, gettrn)

                    ld.Delete(getConn, gettrn)
                Next

                Dim moneda As New moneda
                moneda = ClsEnumerados.Instancia.lst_Moneda.First
                ClsCompraContable.CompraContable_nueva(Factura, moneda, ClsVariablesSesion.Instancia)
            End If
            'agrego la entrada en el log
            Dim l As New log("MODIFICAR FACTURA PROVEEDOR", GetType(factura).Name, descripcion.Trim)
            l.setAdicional("id", Factura.id)
            l.Insert(getConn, gettrn)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a delivery note for the configured depot branch from an invoice, copying each
    ''' invoice line, in its own transaction; it returns True on commit and False when the invoice
    ''' is Nothing or any step fails.
    ''' </summary>
    Public Function GenerarRemitoGALLENIA(facturaParaGALLENIA As factura, Optional ClienteSucursal As cliente_sucursal = Nothing) As Boolean
        'genera un remito a partir de la factura para enviarla al depósito GALLENIA
        If facturaParaGALLENIA IsNot Nothing Then
            Dim Remito As New remito
            IniciarTrn()
            Try
                With Remito
                    ' The origin branch is the active branch whose id matches the configured
                    ' parameter; a missing match or id 0 aborts with a configuration error.
                    Dim sucursalActiva As sucursal = ClsEnumerados.Instancia.lst_SucursalActivas.Find(Function(s) s.id = cfg_Configuracion.Param_ID_SUCURSAL_GALLENIA)
                    If sucursalActiva IsNot Nothing AndAlso sucursalActiva.id <> 0 Then
                        'afectamos stock del deposito de la sucursal GALLENIA
                        .sucursal_origen_id = sucursalActiva.id
                    Else
                        Throw New Exception("Falta configurar el parámetro ID SUCURSAL GALLENIA")
                    End If

                    ' The point of sale is the first one whose additional COMPROBANTE value marks
                    ' it for this delivery-note type; without one the note cannot be numbered.
                    Dim ptoVtaRemito As pto_vta = ClsEnumerados.Instancia.lstPtoVtaSucursal.Find(Function(pt) pt.hasAdicional("COMPROBANTE", "REMITO GALLENIA"))
                    If ptoVtaRemito IsNot Nothing AndAlso ptoVtaRemito.id <> 0 Then
                        .pto_vta_id = ptoVtaRemito.id
                    Else
                        Throw New Exception("Falta configurar un Pto Vta para el tipo REMITO GALLENIA.")
                    End If

                    ' The number is the session branch's nro padded to 4, then the value from
                    ' ReturnLastNroRemitoGALLENIA padded to 8, joined by "-".
                    .num_remito = FuncUtiles.CerosAIzq(ClsVariablesSesion.Instancia.Sucursal.nro, 4, "0", True) & "-" & FuncUtiles.CerosAIzq(Remito.ReturnLastNroRemitoGALLENIA(ptoVtaRemito.id), 8, "0", True)
                    .fechahora = ClsVariablesSesion.Instancia.FechaHora
                    .pertenece = "GALLENIA"
                    ' The destination entity is the invoice's entity, and cliente_sucursal_id is 0
                    ' when no client branch is passed.
                    .entidad_destino_id = facturaParaGALLENIA.entidad_id

                    If ClienteSucursal IsNot Nothing Then
                        .cliente_sucursal_id = ClienteSucursal.id
                    Else
                        .cliente_sucursal_id = 0
                    End If

                    .observaciones = String.Format("Asociado a la Factura Nro. {0}", facturaParaGALLENIA.vNroComprobanteContable)
                    .usuario_id = ClsVariablesSesion.Instancia.Usuario.id

                    ' The header is inserted before the loop so its id is available to each line.
                    .Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)

                    For Each fl As factura_linea In facturaParaGALLENIA.lst_FacturaLinea

                        Dim rl As New remito_linea
                        rl.descripcion = fl.descripcion
                        rl.cantidad = fl.cantidad
                        rl.remito_id = Remito.id
                        rl.producto_stk_id = fl.producto_stk_id
                        ' Each delivery-note line keeps the id of the invoice line it was copied
                        ' from, along with its product, service and price links.
                        rl.factura_linea_id = fl.id
                        rl.producto_id = fl.producto_id
                        rl.cod_bar = fl.cod_bar
                        rl.servicio_id = fl.servicio_id
                        rl.trabajo_precio_id = fl.trabajo_precio_id

                        rl.Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                    Next
                End With
                gettrn.Commit()
                Return True
            Catch ex As Exception
                ' On failure the transaction is rolled back and the error shown in a message box;
                ' the exception is not rethrown, so callers only see False.
                gettrn.Rollback()
                MessageBox.Show("Error al intentar generar el Remito GALLENIA" & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Else
            Return False
        End If
    End Function

End Class
