' Loads, cancels, deletes, edits and reconciles a supplier's purchase invoices, and handles their
' ledger entries, cheques and delivery notes (remitos). Proveedor, Factura and lstFacturasCompra
' are shared state: most routines act on Factura, and list loading filters by
' Proveedor.entidad_id. Most write routines use getConn and gettrn but never begin or commit a
' transaction, so the caller must open one first and finish it afterwards.
' ExcluirControlFactPendientes and GenerarRemitoVNL are the exceptions: they call IniciarTrn
' themselves and commit or roll back. Routines that rebuild a ledger delete the entries of
' Factura.Proceso and then call ClsCompraContable.CompraContable_nueva with the first enumerated
' currency.
Imports modEntities
Imports modFunciones
Imports MySql.Data.MySqlClient
Imports Telerik.WinControls.UI

Public Class ClsFacturasCompra
    Inherits ClsMain

#Region "Propiedades"

    Private _Proveedor As proveedor
    ''' <summary>
    ''' The getter never returns Nothing. Reading it creates an empty proveedor when none is set,
    ''' and assigning Nothing only lasts until the next read. The Factura and lstFacturasCompra
    ''' properties below follow the same rule.
    ''' </summary>
    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _Factura As factura
    Public Property Factura() As factura
        Get
            If _Factura Is Nothing Then _Factura = New factura
            Return _Factura
        End Get
        Set(ByVal value As factura)
            _Factura = value
        End Set
    End Property

    Private _lstFacturasCompra As List(Of factura)
    Public Property lstFacturasCompra() As List(Of factura)
        Get
            If (_lstFacturasCompra Is Nothing) Then _lstFacturasCompra = New List(Of factura)
            Return _lstFacturasCompra
        End Get
        Set(ByVal value As List(Of factura))
            _lstFacturasCompra = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Searching by number takes priority over the date range. Any non-blank numero clears desde
    ''' and hasta before the query runs.
    ''' </summary>
    Sub CargarlstFacturasCompra(ByVal desde As Date, ByVal hasta As Date, ByVal sucursal_id As Integer, Optional ByVal cuenta_id As Integer = 0, Optional ByVal numero As String = "")
        If Not String.IsNullOrWhiteSpace(numero) Then
            desde = Nothing
            hasta = Nothing
        End If
        ' The two queries differ only in their sixth argument, which is True when sucursal_id is 0
        ' and False otherwise. Both filter by the current Proveedor's entidad_id.
        If sucursal_id = 0 Then
            lstFacturasCompra = factura.FillListByParameters(getConn, numero, desde, hasta, Proveedor.entidad_id, True, "PROVEEDOR", 0, "AMBOS", True, sucursal_id, 0, Nothing, cuenta_id, 0, False, 0, 0, Nothing, 0, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            lstFacturasCompra = factura.FillListByParameters(getConn, numero, desde, hasta, Proveedor.entidad_id, False, "PROVEEDOR", 0, "AMBOS", True, sucursal_id, 0, Nothing, cuenta_id, 0, False, 0, 0, Nothing, 0, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        ' Relations are loaded only for a non-empty result, so an empty search does no further
        ' work.
        If lstFacturasCompra.Count <> 0 Then
            factura.CargarRelaciones(lstFacturasCompra, Nothing, True)
        End If
    End Sub

    ''' <summary>
    ''' Inside this function the name factura means the parameter, not the class's Factura property,
    ''' because VB names are case-insensitive. Passing Nothing returns False without opening a
    ''' transaction.
    ''' </summary>
    Function ExcluirControlFactPendientes(ByVal factura As factura, ByVal excluir As Boolean)
        Dim x As Boolean = False
        If Not factura Is Nothing Then
            With factura
                ' Unlike most routines here, this one owns its transaction. A failed update rolls
                ' back and rethrows with a Spanish prefix added to the original message.
                IniciarTrn()
                Try
                    .excluir_control_remito = excluir
                    .Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                    gettrn.Commit()
                    x = True
                Catch ex As Exception
                    gettrn.Rollback()
                    Throw New Exception("La operación no pudo realizarse." & vbCrLf & ex.Message)
                End Try
            End With
        End If
        Return x
    End Function

    ''' <summary>
    ''' Requires an open gettrn. The steps run in order: write the log, insert a cancellation
    ''' proceso, post reversing entries, save the factura, return any cheques, then unlink remitos.
    ''' </summary>
    Sub AnularFactura()
        With Factura

            'LOG CLIENTE
            Dim observaciones As String = ""
            observaciones = "ANULACION FACTURA COMPRA" & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura
            Dim log As New log("ANULACION FACTURA COMPRA", "factura", observaciones)
            log.setAdicional("id", .id)
            log.Insert(getConn, gettrn)

            'anulo la factura
            Dim Proceso As New proceso("ANULACION FACTURA COMPRA", .nro_factura, .fecha, "")
            Proceso.observacion = observaciones
            ' The factura's anulado field takes whatever the proceso insert returns. The factura
            ' itself is saved only after the reversing entries are posted.
            .anulado = Proceso.Insert(getConn, gettrn)

            'Asiento contable inverso
            Proceso.lst_libro_diario = libro_diario.FillListByProceso(.proceso_id, getConn)
            Dim lstInverso As New List(Of libro_diario)
            For Each ld As libro_diario In Proceso.lst_libro_diario
                ' Each line is cloned and negated rather than deleted. For example, debe 100 and
                ' haber 0 become debe -100 and haber 0. Setting id to 0 and pointing the clone at
                ' the new proceso makes it insert as a new row.
                Dim inverso As libro_diario = ld.Clone
                With inverso
                    .haber = .haber * (-1)
                    .debe = .debe * (-1)
                    .id = 0
                    .proceso_id = Proceso.id
                    lstInverso.Add(inverso)
                End With
            Next
            libro_diario.AsientoContableTodo(lstInverso, getConn, gettrn)
            'actualizo factura
            .Update(getConn, gettrn)
            'si cobro una nota de debito, anulo el cheque volviendo al proveedor.
            For Each fl In .lst_FacturaLinea
                If fl.Cheque_Movimiento.id > 0 Then
                    ' A cheque can be returned only if it is still in the portfolio, or if this
                    ' line's movement is its most recent one. Otherwise the exception stops the
                    ' routine after the log, proceso, entries and factura update have already been
                    ' written in gettrn.
                    If fl.Cheque_Movimiento.Cheque.vEnCartera OrElse fl.Cheque_Movimiento.Cheque.vUltimoMovimiento.id = fl.Cheque_Movimiento.id Then
                        If fl.Cheque_Movimiento.Cheque.vRechazado Then
                            ' A rejection mark is cleared by resetting rechazado to the default
                            ' value of its own type.
                            fl.Cheque_Movimiento.Cheque.rechazado = dbCOLUMNS.getDefaultValue(fl.Cheque_Movimiento.Cheque.rechazado.GetType)
                            fl.Cheque_Movimiento.Cheque.Update(getConn, gettrn)
                        End If
                        'agrego el movimiento de anulacion
                        Dim chempv As New cheque_movimiento
                        chempv.movimiento_estado_id = movimiento_estado.getIdEstado("ANULACION ND PROVEEDOR", "EGRESO")
                        chempv.cheque_id = fl.Cheque_Movimiento.cheque_id
                        chempv.sucursal_id = 1
                        chempv.factura_linea_id = fl.id
                        chempv.Insert(getConn, gettrn)
                    Else
                        Throw New Exception("No se pudo devolver el cheque al proveedor.")
                    End If
                End If
            Next
            'Elimino la relacion al remito si tuviera alguna
            If .lst_FacturaLinea.Exists(Function(x) x.lst_factura_Linea_Remito_Linea.Count <> 0) Then
                For Each Facturalinea As factura_linea In .lst_FacturaLinea
                    For Each remillafact As factura_linea_remito_linea In Facturalinea.lst_factura_Linea_Remito_Linea
                        remillafact.Delete(getConn, gettrn)
                    Next
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Requires an open gettrn. Dependent rows are deleted before the factura, and the ledger,
    ''' comunicacion and proceso are deleted after it.
    ''' </summary>
    Sub EliminarFactura()
        With Factura

            'LOG cliente
            Dim observaciones As String = ""
            observaciones = "ELIMINACION FACTURA COMPRA " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura
            Dim log As New log("ELIMINACION FACTURA COMPRA", "factura", .id, observaciones)
            log.Insert(getConn, gettrn)

            For Each fl In .lst_FacturaLinea
                fl.CredDeb.Delete(getConn, gettrn)
                For Each cd In fl.lst_CredDeb
                    cd.Delete(getConn, gettrn)
                Next
                For Each flo In fl.lst_Factura_Linea_Orden
                    flo.Delete(getConn, gettrn)
                Next
                ' Remito lines are not deleted. Setting factura_linea_id to 0 detaches them, so
                ' the remitos themselves remain.
                If fl.lst_Remito_Linea.Count > 0 Then
                    For Each remlin As remito_linea In fl.lst_Remito_Linea
                        remlin.factura_linea_id = 0
                        remlin.Update(getConn, gettrn)
                    Next
                End If
                If fl.Cheque_Movimiento.cheque_id > 0 Then
                    fl.Cheque_Movimiento.Delete(getConn, gettrn)
                    ' The cheque counts as rejected by this movement when rechazado equals the
                    ' movement's fechahora. In that case the rejection is reset to the 1900-01-01
                    ' value.
                    If fl.Cheque_Movimiento.Cheque.rechazado = fl.Cheque_Movimiento.fechahora Then
                        fl.Cheque_Movimiento.Cheque.rechazado = "1900-01-01 00:00:00"
                        fl.Cheque_Movimiento.Cheque.Update(getConn, gettrn)
                    End If
                End If
                For Each flp In fl.lst_Factura_Linea_Precio
                    flp.Delete(getConn, gettrn)
                Next
                For Each fri In fl.lst_factura_Linea_Remito_Linea
                    fri.Delete(getConn, gettrn)
                Next
                For Each focc In fl.lst_ordencompra_linea_comprobante_linea
                    focc.Delete(getConn, gettrn)
                Next
                fl.Delete(getConn, gettrn)
            Next

            For Each fe In .lst_FacturaExtra
                fe.Delete(getConn, gettrn)
            Next

            For Each pd In .lst_PagoDetalle
                pd.Delete(getConn, gettrn)
            Next

            For Each fim As factura_impuesto In .lst_FacturaImpuesto
                fim.Delete(getConn, gettrn)
            Next

            For Each mee As mesa_entrada_seguimiento In .lst_MesaEntradaSeguimiento
                mee.Delete(getConn, gettrn)
            Next

            'actualizo la orden de compra que se facturó
            If .OrdenCompra.id > 0 Then
                .OrdenCompra.factura_id = 0
                .OrdenCompra.estado = "APROBADO"
                .OrdenCompra.Update(getConn, gettrn)
            End If
            .Delete(getConn, gettrn)

            For Each ld As libro_diario In .Proceso.lst_libro_diario
                ' An IVA book line is deleted only when it is linked to the entry (libro_diario_id
                ' > 0).
                If ld.Libro_Iva_Linea.libro_diario_id > 0 Then ld.Libro_Iva_Linea.Delete(getConn, gettrn)
                ld.Delete(getConn, gettrn)
            Next

            .Comunicacion_linea.Delete(getConn, gettrn)
            ' The parent comunicacion is deleted only when its line list is empty.
            If .Comunicacion_linea.Comunicacion.lst_ComunicacionLinea.Count = 0 Then .Comunicacion_linea.Comunicacion.Delete(getConn, gettrn)
            .Proceso.Delete(getConn, gettrn)

        End With
    End Sub

    ''' <summary>
    ''' Requires an open gettrn. It picks the newest movement of cheque c that is tied to an invoice
    ''' line of the current Proveedor; if there is none, it throws.
    ''' </summary>
    Sub DevolverChequeRechazado(ByVal c As cheque)
        Dim lstChequeMov = From mov As cheque_movimiento In c.lstChequeMovimiento Where mov.factura_linea_id > 0 AndAlso mov.Factura_linea.Factura.entidad_id = Proveedor.entidad_id Order By mov.fechahora Descending
        If lstChequeMov.Count > 0 Then
            Dim ahora As DateTime = FechaHora
            Dim ChequeMov As cheque_movimiento = lstChequeMov.First
            ' When the rejection timestamp matches the movement time, both are moved to ahora
            ' (here and at fechahora below). The match then still holds, and EliminarFactura
            ' relies on it to detect this movement's rejection.
            If ChequeMov.Cheque.rechazado = ChequeMov.fechahora Then
                ChequeMov.Cheque.rechazado = ahora
                ChequeMov.Cheque.Update(getConn, gettrn)
            End If
            ' The existing movement is reused and moved to the session's branch, with a new state
            ' and time, instead of inserting a new movement.
            ChequeMov.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            ' Finds the cheque's most recent movement recorded at the session's branch, then uses
            ' its state to pick the new state for the reused movement.
            ChequeMov.Cheque.v_UltimoMovimientoSuc = ChequeMov.Cheque.lstChequeMovimiento.OrderByDescending(Function(x) x.fechahora).ToList.Find(Function(x) x.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id)
            'me aseguro si esta rechazado para no ponerle otro rechazo (es si el cheque fue rechazado a un proveedor)
            If ChequeMov.Cheque.v_UltimoMovimientoSuc.movimiento_estado_id = movimiento_estado.getIdEstado("EN PROVEEDOR - RECHAZADO A CLIENTE", "NEUTRO") Then
                ChequeMov.movimiento_estado_id = movimiento_estado.getIdEstado("EN CARTERA - A DEVOLVER", "INGRESO")
            Else
                ChequeMov.movimiento_estado_id = movimiento_estado.getIdEstado("EN CARTERA - RECHAZADO", "INGRESO")
            End If
            ChequeMov.fechahora = ahora
            ChequeMov.Update(getConn, gettrn)
            ChequeMov = Nothing
            c.lstChequeMovimiento = Nothing
        Else
            Throw New Exception("No se encontró la nota de débito asociada")
        End If
    End Sub

    ''' <summary>
    ''' Retorna una Lista con las facturas seleccionadas en el frm de Remito X Varios CFs
    ''' </summary>
    Function FacturasSeleccionadas(ByVal filasSeleccionadas As DataGridViewSelectedRowCollection) As List(Of factura)
        Dim lstFacturas As New List(Of factura)
        For Each filas As DataGridViewRow In filasSeleccionadas
            lstFacturas.Add(DirectCast(filas.DataBoundItem, factura))
        Next
        Return lstFacturas
    End Function

    ''' <summary>
    ''' Retorna un string con los remitos de las facturas seleccionadas (Lista) en el frm de Remito X Varios CFs
    ''' </summary>
    ''' <param name="lstFacturas">Lista de facturas seleccionadas.</param>
    Function GenerarLstNrosRemitos(ByVal lstFacturas As List(Of factura)) As List(Of String)

        Dim lst_Str_NumerosRemitos As New List(Of String)
        Dim listStringComp As New List(Of String)
        Dim lstFacturasLinea As New List(Of factura_linea)

        For Each factura As factura In lstFacturas
            'lista con la coleccion de la factura pendiente de remito
            lstFacturasLinea.AddRange(factura.lst_FacturaLinea.Where(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)))
            'lista con los remitos
            lst_Str_NumerosRemitos.AddRange(factura.lst_FacturaLinea.Where(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)).Select(Function(x) x.nro_remito).Distinct.ToList)
        Next
        'Compruebo facturas con remitos en blanco y que no tengan todo el producto asignado, ya que por ahora solo trae las facturas de productos stk.
        lstFacturasLinea = lstFacturasLinea.FindAll(Function(x) x.cantidad <> x.v_CantidadPendienteRemitoLinea).ToList

        Dim TieneNrosBlancos As Boolean = False
        If lstFacturasLinea.Any Then
            For Each Factlinea As factura_linea In lstFacturasLinea
                'obtengo los nros de remito no vacio que esten dentro de esa 
                With Factlinea
                    If Not String.IsNullOrWhiteSpace(.nro_remito) Then
                        ' Removes one occurrence of the partly delivered line's remito number from
                        ' the options and sets TieneNrosBlancos. Another occurrence coming from a
                        ' different factura survives.
                        Dim nroRemi As String = lst_Str_NumerosRemitos.Find(Function(x) x = .nro_remito)
                        If Not IsNothing(nroRemi) Then
                            lst_Str_NumerosRemitos.Remove(nroRemi)
                            TieneNrosBlancos = True
                        End If
                    End If
                End With
            Next
        End If

        For Each nro In lst_Str_NumerosRemitos.Distinct.ToList
            ' A blank remito number is offered as "SIN NRO.".
            If String.IsNullOrWhiteSpace(nro) Then nro = "SIN NRO."
            listStringComp.Add(nro)
        Next

        If listStringComp.Count > 1 OrElse ((listStringComp.Count = 1) And (TieneNrosBlancos = True)) Then listStringComp.Add("TODOS")
        Dim lstaOrdenada As List(Of String) = listStringComp.OrderBy(Function(x) x).ToList

        Return lstaOrdenada
    End Function

    ''' <summary>
    ''' Confirma si podemos generar un remito para varios comprobantes al mismo tiempo.
    ''' </summary>
    Function PodemosGenerarRemitoDeVariasFacturas(ByVal filasSeleccionadas As DataGridViewSelectedRowCollection) As Boolean
        Dim lstFacturas As New List(Of factura)
        lstFacturas = FacturasSeleccionadas(filasSeleccionadas)

        If lstFacturas.Exists(Function(f) f.vFacturaParcialAdic = 1) OrElse lstFacturas.Exists(Function(x) x.vRealAdic = False) Then Return False

        Dim SiEstaHabilitadoGenerarRemitoACualquierSucu As Boolean = True
        ' Permission is checked only when some selected factura belongs to a branch other than the
        ' session's. If it is refused, the result stays False.
        If lstFacturas.Exists(Function(x) x.sucursal_id <> modEntities.ClsVariablesSesion.Instancia.Sucursal.id) Then 'Si las factura traba de otra Sucursal
            SiEstaHabilitadoGenerarRemitoACualquierSucu = modPermisos.ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "GENERAR FACTURA-REMITO PROVEEDOR DESDE OTRA SUCURSAL", False, "", "Autorizar la generación de factura-remito proveedor desde otra sucursal.")
        End If

        Dim vPodemos As Boolean = False

        If SiEstaHabilitadoGenerarRemitoACualquierSucu Then
            Dim lstFacturasLinea As New List(Of factura_linea)
            For Each f As factura In lstFacturas
                If f.lst_FacturaLinea.Exists(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)) Then
                    lstFacturasLinea.AddRange(f.lst_FacturaLinea.FindAll(Function(x) x.v_CantidadPendienteRemitoLinea > 0 And (x.producto_stk_id > 0 Or x.producto_id > 0)))
                End If
            Next
            Dim vHayFactPendientes As Boolean = lstFacturasLinea.Count > 0
            ' At least one pending product line is required across the whole selection. No factura
            ' may have anulado = -1 or a tipo_factura other than COMPRA. An empty selection
            ' returns False.
            If vHayFactPendientes And Not lstFacturas.Exists(Function(x) x.anulado = -1 Or x.tipo_factura <> "COMPRA") Then
                vPodemos = True
            Else
                vPodemos = False
            End If
        End If

        Return vPodemos

    End Function

    ''' <summary>
    ''' Requires an open gettrn. Each selected factura's marcado flag is toggled on its own, so a
    ''' mixed selection flips in both directions.
    ''' </summary>
    Sub MarcarFactura(ByVal filasSeleccionadas As DataGridViewSelectedRowCollection)
        Try
            For Each f As factura In FacturasSeleccionadas(filasSeleccionadas)
                With f
                    .marcado = Not .marcado
                    If .marcado Then
                        ' When marked, the adicional "marcado" stores the user's name and the
                        ' current FechaHora. Unmarking stores an empty string.
                        .setAdicional("marcado", DirectCast(ClsVariablesSesion.Instancia.Usuario, entidad).nombre & " (" & FechaHora & ")")
                    Else
                        .setAdicional("marcado", "")
                    End If
                    .Update(getConn, gettrn)
                End With
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Concilia la factura tomando como valores de iva 21% a los productos.
    ''' </summary>
    Sub ConciliarPrueba(ByVal nroAnterior As String)
        Try
            With Factura
                .conciliado = True
                For Each fl In .lst_FacturaLinea
                    fl.iva = fl.Producto.ObtenerIVA(fl.Producto.lstProductoCalculo, True, 0, Nothing, 0, 0)
                    ' Any IVA that ObtenerIVA returns other than 0 is kept, for example 10.5. Only
                    ' 0 falls back to 21.
                    If fl.iva = 0 Then fl.iva = 21
                Next

                .Update(getConn, gettrn)
                .Proceso.comprobante = Factura.nro_factura 'actualizo el proceso con el nro. de factura
                .Proceso.Update(getConn, gettrn)

                For Each fl In Factura.lst_FacturaLinea
                    fl.Update(getConn, gettrn)
                    ' After saving, each line is pointed back at this Factura instance, before the
                    ' ledger is rebuilt from it.
                    fl.Factura = Factura
                Next
                ' The old entries are deleted before CompraContable_nueva posts new ones from the
                ' updated lines.
                For Each ld As libro_diario In .Proceso.lst_libro_diario
                    ld.Delete(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                Next

                Dim m As New moneda
                m = ClsEnumerados.Instancia.lst_Moneda.First
                ClsCompraContable.CompraContable_nueva(Factura, m, ClsVariablesSesion.Instancia)

                Dim nuevonro As String = "Concilio Factura: " & nroAnterior & " -> " & Factura.nro_factura
                Dim log As New log("CONCILIAR COMPRA PRUEBA", "factura", nuevonro)
                log.setAdicional("id", Factura.id)
                log.Insert(getConn, gettrn)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Rehace el asiento de la factura.
    ''' </summary>
    Sub ReAsiento()
        Dim m As New moneda
        m = ClsEnumerados.Instancia.lst_Moneda.First
        'Elimino el asiento que tenia
        For Each ld As libro_diario In Factura.Proceso.lst_libro_diario
            ld.ChequeMovimiento.libro_diario_id = 0
            ld.ChequeMovimiento.Update(getConn, gettrn)
            If ld.Libro_Iva_Linea.libro_diario_id > 0 Then ld.Libro_Iva_Linea.Delete(getConn, gettrn)
            ld.Delete(getConn, gettrn)
        Next
        'ReCalculo el asiento
        ClsCompraContable.CompraContable_nueva(Factura, m, ClsVariablesSesion.Instancia)
    End Sub

    ''' <summary>
    ''' Actualiza los datos de la factura a la variable que contiene los datos anteriores.
    ''' </summary>
    ''' <param name="facturaAnterior">Variable con los datos anteriores de la factura a modificar.</param>
    Sub ActualizarFactura(ByVal facturaAnterior As factura)

        ' Records the previous values of changed fields only. Dates are compared by date part, and
        ' observaciones ignore surrounding spaces and letter case.
        Dim lstModificaciones As New List(Of String)

        If Not facturaAnterior.nro_factura = Factura.nro_factura Then lstModificaciones.Add(New String("Nro. Factura Anterior: " & facturaAnterior.nro_factura))
        If Not facturaAnterior.fecha.Date = Factura.fecha.Date Then lstModificaciones.Add(New String("Fecha Anterior: " & facturaAnterior.fecha.Date))
        If Not facturaAnterior.vencimiento.Date = Factura.vencimiento.Date Then lstModificaciones.Add(New String("Vto. Anterior: " & facturaAnterior.vencimiento.Date))
        If Not facturaAnterior.observacion.Trim.ToLower = Factura.observacion.Trim.ToLower Then lstModificaciones.Add(New String("Observaciones Anterior: " & facturaAnterior.observacion))

        Dim textoLogModificar As String = ""

        ' Parts are joined with " / ", for example "Nro. Factura Anterior: A-1 / Fecha Anterior:
        ' 01/02/2020". With no changes the text is empty, but the log is still written.
        textoLogModificar = String.Join(" / ", lstModificaciones.Select(Function(x) x.ToString))

        Try
            Factura.Update(getConn, gettrn)
            ' Partial invoices (vFacturaParcialAdic = 1) are saved without rebuilding their ledger
            ' entries.
            If Factura.vFacturaParcialAdic <> 1 Then

                'Elimino el asiento que tenia
                For Each ld As libro_diario In Factura.Proceso.lst_libro_diario
                    ld.ChequeMovimiento.libro_diario_id = 0
                    ld.ChequeMovimiento.Update(getConn, gettrn)
                    ld.Libro_Iva_Linea.Delete(getConn, gettrn)
                    ld.Delete(getConn, gettrn)
                Next
                'ReCalculo el asiento
                Dim m As New moneda
                m = ClsEnumerados.Instancia.lst_Moneda.First
                ClsCompraContable.CompraContable_nueva(Factura, m, ClsVariablesSesion.Instancia)

            End If
            'LOG CLIENTE
            Dim log As New log("MODIFICAR FACTURA PROVEEDOR", "factura", textoLogModificar.Trim)
            log.setAdicional("id", Factura.id)
            log.Insert(getConn, gettrn)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False without opening a transaction when facturaParaVNL is Nothing. Otherwise it
    ''' runs in its own transaction.
    ''' </summary>
    Function GenerarRemitoVNL(ByVal facturaParaVNL As factura, Optional ByVal ClienteSucursal As cliente_sucursal = Nothing) As Boolean
        Dim ok As Boolean
        If Not facturaParaVNL Is Nothing Then
            Dim RemitoVnl As New remito
            IniciarTrn()
            Try
                With RemitoVnl
                    'sucursal ORIGEN pasa desde facturacion vnl (evento para generar remito vnl, boton).
                    Dim suc As sucursal = modEntities.ClsEnumerados.Instancia.lst_SucursalActivas.Find(Function(s) s.id = cfg_Configuracion.Param_ID_SUCURSAL_VNL)
                    ' Both the origin branch and the point of sale must be configured. If either
                    ' is missing, an exception is raised inside the try block and ends in a
                    ' rollback.
                    If suc IsNot Nothing AndAlso suc.id <> 0 Then
                        .sucursal_origen_id = suc.id
                    Else
                        Throw New Exception("Falta configurar el parámetro ID SUCURSAL VNL")
                    End If
                    Dim p As pto_vta = modEntities.ClsEnumerados.Instancia.lstPtoVtaSucursal.Find(Function(pt) pt.hasAdicional("COMPROBANTE", "REMITO VNL"))
                    If p IsNot Nothing AndAlso p.id <> 0 Then
                        .pto_vta_id = p.id
                    Else
                        Throw New Exception("Falta configurar un Pto Vta para el tipo REMITO VNL.")
                    End If
                    ' The number is the session branch's nro, passed through CerosAIzq with width
                    ' 4, then "-", then the ReturnLastNroRemitoVNL value for that point of sale,
                    ' passed through CerosAIzq with width 8.
                    .num_remito = CerosAIzq(modEntities.ClsVariablesSesion.Instancia.Sucursal.nro, 4, "0", True) & "-" & CerosAIzq(RemitoVnl.ReturnLastNroRemitoVNL(p.id), 8, "0", True)
                    .fechahora = modEntities.ClsVariablesSesion.Instancia.FechaHora
                    .pertenece = "VNL"
                    .entidad_destino_id = facturaParaVNL.entidad_id
                    ' Without a ClienteSucursal argument, cliente_sucursal_id is stored as 0.
                    .cliente_sucursal_id = If(ClienteSucursal IsNot Nothing, ClienteSucursal.id, 0)
                    .observaciones = String.Format("Asociado a la Factura Nro. {0}", facturaParaVNL.vNroComprobanteContable)
                    .usuario_id = DirectCast(modEntities.ClsVariablesSesion.Instancia.Usuario, entidad).id
                    .Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                    ' Every invoice line is copied into the remito regardless of its pending
                    ' quantity. Each copy keeps factura_linea_id pointing back to the invoice
                    ' line.
                    For Each fl In facturaParaVNL.lst_FacturaLinea
                        Dim RemitoLinea As New remito_linea
                        With RemitoLinea
                            .descripcion = fl.descripcion
                            .cantidad = fl.cantidad
                            .remito_id = RemitoVnl.id
                            .producto_stk_id = fl.producto_stk_id
                            .factura_linea_id = fl.id
                            .producto_id = fl.producto_id
                            .cod_bar = fl.cod_bar
                            .servicio_id = fl.servicio_id
                            .trabajo_precio_id = fl.trabajo_precio_id
                            .Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                        End With
                    Next
                End With
                gettrn.Commit()
                ok = True
            Catch ex As Exception
                gettrn.Rollback()
                MessageBox.Show("Error al intentar generar el Remito VNL" & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ok = False
            End Try
        Else
            ok = False
        End If
        Return ok
    End Function

End Class
