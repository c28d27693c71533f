' Handles supplier payment orders: searching them, deleting or voiding them with their payments,
' copying an order's payments into a working list, choosing payment methods, picking and numbering
' checks, and reading advance balances. Lazily created properties hold the current order, supplier
' and payment being edited, and most methods read them rather than take parameters, so callers set
' OrdenPago or Proveedor first. The delete and void paths send every statement through the base
' class connection and transaction and write a log row for each item removed or reversed; nothing
' here commits. EliminarOrdenPago calls EliminarPagoProveedor, while AnularOrdenPagoProv creates a
' voiding process and hands it to AnularPagoProveedor.
Imports MySql.Data.MySqlClient
Imports modEntities

Public Class ClsPagosProveedores
    Inherits ClsMain

    ''' <summary>
    ''' Backing fields stay Nothing until their property is first read, and then the getter creates
    ''' an empty instance or list.
    ''' </summary>
    Private _OrdenPago As orden_pago
    Private _proveedor As proveedor
    Private _Moneda As moneda
    Private _PagoProv As pago_prov
    Private _fconf As formulario_configuracion
    Private _lst_PagoProv As List(Of pago_prov)
    Private _lst_Billete As List(Of billete)
    Private _lst_OrdenPago As List(Of orden_pago)
    Private _lst_LibroDiario As List(Of libro_diario)
    Private _lst_LibroDiarioBlack As List(Of libro_diario)

    ''' <summary>
    ''' Payment currently being edited; NroChequeValido compares entries against it by reference, so
    ''' it must be the same object held in lst_PagoProv.
    ''' </summary>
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

    Public Property Proveedor As proveedor
        Get
            If _proveedor Is Nothing Then
                _proveedor = New proveedor
            End If
            Return _proveedor
        End Get
        Set(value As proveedor)
            _proveedor = value
        End Set
    End Property

    Public Property Moneda As moneda
        Get
            If _Moneda Is Nothing Then
                _Moneda = New moneda
            End If
            Return _Moneda
        End Get
        Set(value As moneda)
            _Moneda = value
        End Set
    End Property

    Public Property fconf() As formulario_configuracion
        Get
            If _fconf Is Nothing Then
                _fconf = New formulario_configuracion
            End If
            Return _fconf
        End Get
        Set(ByVal value As formulario_configuracion)
            _fconf = value
        End Set
    End Property

    ''' <summary>
    ''' Working list of payments that getPagosOrden fills; check filtering, check numbering,
    ''' duplicate checks and the advance balance all read it.
    ''' </summary>
    Public Property lst_PagoProv As List(Of pago_prov)
        Get
            If _lst_PagoProv Is Nothing Then
                _lst_PagoProv = New List(Of pago_prov)
            End If
            Return _lst_PagoProv
        End Get
        Set(value As List(Of pago_prov))
            _lst_PagoProv = value
        End Set
    End Property

    Public Property lst_Billete() As List(Of billete)
        Get
            If _lst_Billete Is Nothing Then
                _lst_Billete = New List(Of billete)
            End If
            Return _lst_Billete
        End Get
        Set(ByVal value As List(Of billete))
            _lst_Billete = value
        End Set
    End Property


    Public Property lst_OrdenPago As List(Of orden_pago)
        Get
            If _lst_OrdenPago Is Nothing Then
                _lst_OrdenPago = New List(Of orden_pago)
            End If
            Return _lst_OrdenPago
        End Get
        Set(value As List(Of orden_pago))
            _lst_OrdenPago = value
        End Set
    End Property

    Public Property lst_LibroDiario() As List(Of libro_diario)
        Get
            If _lst_LibroDiario Is Nothing Then
                _lst_LibroDiario = New List(Of libro_diario)
            End If
            Return _lst_LibroDiario
        End Get
        Set(ByVal value As List(Of libro_diario))
            _lst_LibroDiario = value
        End Set
    End Property

    ''' <summary>
    ''' Journal rows whose ids, or comma-joined id groups, CargarAnticipos uses as its id filter.
    ''' </summary>
    Public Property lst_LibroDiarioBlack() As List(Of libro_diario)
        Get
            If _lst_LibroDiarioBlack Is Nothing Then
                _lst_LibroDiarioBlack = New List(Of libro_diario)
            End If
            Return _lst_LibroDiarioBlack
        End Get
        Set(ByVal value As List(Of libro_diario))
            _lst_LibroDiarioBlack = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets the shared session singleton, so the change applies to every object that reads
    ''' ClsVariablesSesion.Instancia, not only this one.
    ''' </summary>
    Public Sub New(ClsVarSes As ClsVariablesSesion)
        ClsVariablesSesion.Instancia = ClsVarSes
    End Sub

    ''' <summary>
    ''' Replaces lst_OrdenPago with the orders of the current supplier between the two dates; the
    ''' other filter arguments are passed empty or zero.
    ''' </summary>
    Public Sub BuscarOrdenesPago(desde As Date, hasta As Date)
        lst_OrdenPago = orden_pago.FillListByFilter(MyBase.getConn, "", 0, Proveedor.id, desde, hasta, 0, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Deletes child rows before the order row: the order lines, then the payments only when there
    ''' are any, then each retention with its own log row, then the journal rows of the order's
    ''' process, and last the order itself.
    ''' </summary>
    Public Sub EliminarOrdenPago()
        For Each ln As orden_pago_linea In OrdenPago.lst_OrdenPagoLinea

            ln.Delete(MyBase.getConn, MyBase.gettrn)
        Next

        If OrdenPago.lst_PagoProv.Count > 0 Then
            EliminarPagoProveedor()
        End If

        Dim log As log
        Dim txt As String

        For Each ret As orden_pago_retencion In OrdenPago.lst_OrdenPagoRetencion
            ret.Delete(MyBase.getConn, MyBase.gettrn)
            txt = "Eliminicaion de retención " & ret.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & ret.importe_retenido
            log = New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", ret.orden_pago_id, txt)
            log.Insert(MyBase.getConn, MyBase.gettrn)
        Next

        For Each lb In OrdenPago.Proceso.lst_libro_diario
            lb.Delete(MyBase.getConn(), MyBase.gettrn)
        Next
        OrdenPago.Delete(MyBase.getConn, MyBase.gettrn)

        ' The process is deleted only when no expense is linked to it, so a process shared with
        ' expenses survives the order's deletion.
        If OrdenPago.Proceso.lstGasto.Count = 0 Then
            OrdenPago.Proceso.Delete(MyBase.getConn, MyBase.gettrn)
        End If

        ' The log is built after the delete from the values still held in memory, so the number,
        ' supplier and id are still available.
        txt = "Eliminicaion de orden de pago nro: " & OrdenPago.nro_orden & " del Proveedor " & OrdenPago.Proveedor.razon_social
        log = New log("ELIMINA ORDEN DE PAGO", "orden_pago", OrdenPago.id, txt)
        log.Insert(MyBase.getConn, MyBase.gettrn)

    End Sub

    ''' <summary>
    ''' Voids the order instead of deleting it: the new voiding process is inserted first, dated at
    ''' the order's fechahora, so that its id exists both for the reversing journal rows and for the
    ''' anulado field set below.
    ''' </summary>
    Public Sub AnularOrdenPagoProv()

        Dim txt As String
        Dim log As log
        Dim PrAN As New proceso("ANULACION ORDEN PAGO", "", Nothing, "")
        PrAN.fecha_operacion = OrdenPago.fechahora
        PrAN.Insert(MyBase.getConn, MyBase.gettrn)
        If OrdenPago.lst_PagoProv.Count > 0 Then
            AnularPagoProveedor(PrAN)
        End If

        ' Marks the order voided by storing the voiding process id in anulado; the order row
        ' itself is kept.
        OrdenPago.anulado = PrAN.id
        OrdenPago.Update(MyBase.getConn, MyBase.gettrn)

        txt = "Anulacion de orden de pago nro: " & OrdenPago.nro_orden & " del Proveedor " & OrdenPago.Proveedor.razon_social
        log = New log("ANULA ORDEN DE PAGO", "orden_pago", OrdenPago.id, txt)
        log.Insert(MyBase.getConn, MyBase.gettrn)


    End Sub

    ''' <summary>
    ''' Removes each payment's check movement, and the check itself once it has no movements left,
    ''' then reverses the journal rows under NuevoProceso rather than deleting them.
    ''' </summary>
    Public Sub AnularPagoProveedor(NuevoProceso As proceso)
        For Each pp As pago_prov In OrdenPago.lst_PagoProv
            pp.ChequeMovimiento.Delete(MyBase.getConn, MyBase.gettrn)
            ' The cached movement list is cleared before Count is read, so the check is deleted
            ' only when zero movements remain after the delete above.
            pp.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pp.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pp.ChequeMovimiento.Cheque.Delete(MyBase.getConn, MyBase.gettrn)
            End If
        Next

        Dim log As log
        Dim txt As String
        For Each pp As pago_prov In OrdenPago.lst_PagoProv
            ' Each journal row of the payment's process is cloned into the voiding process with
            ' debe and haber swapped; for example, a row with debe 500 and haber 0 becomes debe 0
            ' and haber 500, so the pair nets to zero.
            For Each ld As libro_diario In pp.Proceso.lst_libro_diario
                Dim ldNew As New libro_diario
                ldNew = ld.Clone
                ldNew.Proceso = NuevoProceso
                ldNew.proceso_id = NuevoProceso.id
                ldNew.debe = ld.haber
                ldNew.haber = ld.debe
                ldNew.Insert(MyBase.getConn, MyBase.gettrn)
            Next

            txt = "Anulacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pp.ImportePeso
            log = New log("ANULA PAGO PROVEEDOR", "pago_prov", pp.id, txt)
            log.Insert(MyBase.getConn, MyBase.gettrn)
        Next

        ' Retentions are deleted, not reversed, and their process links go first because they
        ' belong to the retention.
        For Each orr In OrdenPago.lst_OrdenPagoRetencion
            For Each pop In orr.lst_PagoProvProceso
                pop.Delete(MyBase.getConn, MyBase.gettrn)
            Next

            orr.Delete(MyBase.getConn, MyBase.gettrn)

            txt = "Eliminacion de retención " & orr.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & orr.importe_retenido
            log = New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", orr.orden_pago_id, txt)
            log.Insert(MyBase.getConn, MyBase.gettrn)
        Next
        ' Dropping the cached list means the next read of lst_OrdenPagoRetencion does not return
        ' the retentions just deleted.
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        ' Bill movements of the order's process are deleted one by one, each with a log row naming
        ' the bill's serial number, symbol and denomination.
        For Each Mov As billete_movimiento In OrdenPago.Proceso.lstBilleteMovimiento
            Mov.Delete(MyBase.getConn, MyBase.gettrn)
            txt = "Eliminacion de movimiento de billete: " & Mov.Billete.nro_serie & " " & Mov.Billete.v_monedaBaseSimbolo & Mov.Billete.denominacion & " por eliminación del pago."
            log = New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", Mov.id, txt)
            log.Insert(MyBase.getConn, MyBase.gettrn)

        Next
    End Sub

    ''' <summary>
    ''' Same check handling as AnularPagoProveedor, but here each payment's journal rows, account
    ''' link and process links are deleted before the payment row itself, with nothing reversed.
    ''' </summary>
    Public Sub EliminarPagoProveedor()
        For Each pp As pago_prov In OrdenPago.lst_PagoProv
            pp.ChequeMovimiento.Delete(MyBase.getConn, MyBase.gettrn)
            pp.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pp.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pp.ChequeMovimiento.Cheque.Delete(MyBase.getConn, MyBase.gettrn)
            End If
        Next

        Dim log As log
        Dim txt As String
        For Each pp As pago_prov In OrdenPago.lst_PagoProv
            For Each ld As libro_diario In pp.Proceso.lst_libro_diario
                ld.Delete(MyBase.getConn, MyBase.gettrn)
            Next
            pp.Pago_prov_cuenta.Delete(MyBase.getConn, MyBase.gettrn)

            For Each ppp As pago_prov_proceso In pp.lst_PagoProvProceso
                ppp.Delete(MyBase.getConn, MyBase.gettrn)
            Next
            pp.Delete(MyBase.getConn, MyBase.gettrn)

            txt = "Eliminacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pp.ImportePeso
            log = New log("ELIMINA PAGO PROVEEDOR", "pago_prov", pp.id, txt)
            log.Insert(MyBase.getConn, MyBase.gettrn)
        Next

        For Each orr In OrdenPago.lst_OrdenPagoRetencion
            For Each pop In orr.lst_PagoProvProceso
                pop.Delete(MyBase.getConn, MyBase.gettrn)
            Next

            orr.Delete(MyBase.getConn, MyBase.gettrn)

            txt = "Eliminacion de retención " & orr.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & orr.importe_retenido
            log = New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", orr.orden_pago_id, txt)
            log.Insert(MyBase.getConn, MyBase.gettrn)
        Next
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        For Each Mov As billete_movimiento In OrdenPago.Proceso.lstBilleteMovimiento
            Mov.Delete(MyBase.getConn, MyBase.gettrn)
            txt = "Eliminacion de movimiento de billete: " & Mov.Billete.nro_serie & " " & Mov.Billete.v_monedaBaseSimbolo & Mov.Billete.denominacion & " por eliminación del pago."
            log = New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", Mov.id, txt)
            log.Insert(MyBase.getConn, MyBase.gettrn)

        Next
    End Sub

    ''' <summary>
    ''' Rebuilds lst_PagoProv as clones of the order's payments, so the working list is separate
    ''' from the order's own list.
    ''' </summary>
    Public Sub getPagosOrden()
        lst_PagoProv = Nothing
        Dim copypago As pago_prov

        For Each pp As pago_prov In OrdenPago.lst_PagoProv
            ' After Clone, the related objects are assigned to the same instances as the original,
            ' and the card record's back reference is pointed at the copy so that it leads to the
            ' working list entry.
            copypago = pp.Clone
            copypago.ChequeMovimiento = pp.ChequeMovimiento
            copypago.Pago_prov_cuenta = pp.Pago_prov_cuenta
            copypago.PagoProvTarjeta = pp.PagoProvTarjeta
            copypago.PagoProvTarjeta.PagoProv = copypago
            copypago.Orden_pago = pp.Orden_pago
            copypago.v_lst_Billete = pp.v_lst_Billete
            copypago.v_idAux = pp.v_idAux
            lst_PagoProv.Add(copypago)
        Next
    End Sub

    ''' <summary>
    ''' Lists the payment methods that apply to suppliers and are enabled for the session branch.
    ''' Payment methods of type ANTICIPO are dropped only when the PAGO PENDIENTE characteristic is
    ''' defined and the supplier's entity lacks it; if the characteristic is not defined at all,
    ''' esPagoPendiente stays True and nothing is dropped.
    ''' </summary>
    Public Function FormasdePagoProv() As List(Of forma_pago)
        Dim pagoPendiente = ClsEnumerados.Instancia.lstCaracteristicaActivas.Find(Function(x) x.tipo = "PAGO PROVEEDOR" And x.descripcion.ToUpper = "PAGO PENDIENTE")
        Dim esPagoPendiente = True
        If pagoPendiente IsNot Nothing Then
            If Not Proveedor.Entidad.lstEntidadCaracteristica.Exists(Function(x) x.caracteristica_id = pagoPendiente.id) Then
                esPagoPendiente = False
            End If
        End If
        ' The join can give one row per matching branch record, so grouping by id and taking the
        ' first keeps each payment method once.
        Return (From f In ClsEnumerados.Instancia.Formas_Pago Join fs In ClsEnumerados.Instancia.lstFormasPagoSucursal On f.id Equals fs.forma_pago_id
                Where f.aplicable.Contains("PROVEEDOR") = True And (esPagoPendiente Or f.tipo <> "ANTICIPO") And fs.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                Group By f.id Into Group Select Group.First().f).ToList()
    End Function

    ''' <summary>
    ''' Returns third-party checks matching the number whose last movement has an INGRESO effect at
    ''' the session branch and that no payment in lst_PagoProv already uses. A non-numeric input or
    ''' a single character such as "7" returns an empty list without a query.
    ''' </summary>
    Public Function FillChequeEnCartera(ByVal Numero As String) As List(Of cheque)
        If IsNumeric(Numero) AndAlso Numero.Length > 1 Then
            Dim lst = modEntities.cheque.FillListByNro(Numero, 0, "TERCERO", False, ClsVariablesSesion.Instancia.Sucursal.id, 0)
            lst = lst.Where(Function(c) c.vUltimoMovimiento.Movimiento_estado.efecto = "INGRESO" And c.vUltimoMovimiento.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id).ToList
            lst = lst.Where(Function(l) Not lst_PagoProv.Select(Function(x) x.ChequeMovimiento.Cheque.id).Contains(l.id)).ToList
            If lst.Count > 0 Then
                Return lst
            End If
        End If
        Return New List(Of cheque)
    End Function

    Public Function OrdenesPagoNoPagadas() As List(Of orden_pago)
        Return orden_pago.FillListByProvNoPay(Proveedor.id, ClsVariablesSesion.Instancia.Empresa.id, MyBase.getConn)
    End Function

    ''' <summary>
    ''' Takes the last payment in lst_PagoProv that uses the same bank account and returns its check
    ''' number plus one, so a last check of 1040 gives 1041. Only when none is found does it ask the
    ''' database through ReturnLastNro.
    ''' </summary>
    Public Function GetUltimoNroCheque(BancoSucursalCuenta As banco_sucursal_cuenta) As Integer
        Dim lst = lst_PagoProv.FindLast(Function(x) x.ChequeMovimiento.Cheque.banco_sucursal_cuenta_id = BancoSucursalCuenta.id)
        If lst IsNot Nothing Then
            Return CDbl(lst.ChequeMovimiento.Cheque.nro_cheque) + 1
        End If

        Return cheque.ReturnLastNro(BancoSucursalCuenta.id)
    End Function

    ''' <summary>
    ''' Returns an empty string when the number is valid, otherwise a message. It checks in order
    ''' for a blank number, then a duplicate in the working list, then a duplicate already stored
    ''' for that account.
    ''' </summary>
    Public Function NroChequeValido(nroCheque As String, BancoSucursalCuenta As banco_sucursal_cuenta) As String
        If nroCheque.Trim.Length = 0 Then
            Return "Indique el nro de cheque"
        End If

        ' Excluding PagoProv lets the payment being edited be validated again without matching its
        ' own check.
        Dim pp = lst_PagoProv.Find(Function(x) x.ChequeMovimiento.Cheque.nro_cheque = nroCheque And x.ChequeMovimiento.Cheque.banco_sucursal_cuenta_id = BancoSucursalCuenta.id And x IsNot PagoProv)
        If pp IsNot Nothing Then
            Return "Ya se ha cargado un cheque con este número"
        End If

        If cheque.nroRepetido(nroCheque, BancoSucursalCuenta.id) Then
            Return "Ya existe un cheque con este número"
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Ledger balance of the account for the supplier's entity up to tomorrow, so today's entries
    ''' count, minus the payments in lst_PagoProv that use a payment method on the same account with
    ''' the same conciliado flag. For example, a balance of 10,000 with pending payments of 3,000
    ''' and 2,000 gives 5,000.
    ''' </summary>
    Public Function getSaldoAnticipo(cuenta As cuenta, conciliado As Boolean) As Decimal
        Dim saldoInicial As Decimal
        Dim saldoAPerder As Decimal

        saldoInicial = libro_diario.getSaldoAFecha(MyBase.getConn, cuenta.id, FechaHoy.AddDays(1), True, Proveedor.entidad_id, conciliado, Nothing, Nothing)
        saldoAPerder = lst_PagoProv.FindAll(Function(x) x.Forma_pago.cuenta_id = cuenta.id And x.conciliado = conciliado).Sum(Function(x) x.importe)

        Return saldoInicial - saldoAPerder
    End Function

    ''' <summary>
    ''' Same date limit as getSaldoAnticipo but without the entity filter (False and 0), so it
    ''' returns the account's whole balance with no working-list deduction.
    ''' </summary>
    Public Function getSaldoCuenta(cuenta As cuenta, conciliado As Boolean) As Decimal
        Return libro_diario.getSaldoAFecha(MyBase.getConn, cuenta.id, modEntities.ClsMain.FechaHoy.AddDays(1), False, 0, conciliado, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Builds the id list from lst_LibroDiarioBlack and loads matching rows for the supplier into
    ''' lst_LibroDiario. With groupConcat, each group_concat_id is split on commas, so "12,15" and
    ''' "20" give 12, 15 and 20, and CInt throws on a part that is not a number. Otherwise the
    ''' distinct row ids are used.
    ''' </summary>
    Public Sub CargarAnticipos(cuenta As cuenta, conciliado As Boolean, Optional groupConcat As Boolean = False)
        Dim betw As New List(Of Integer)

        If groupConcat Then
            Dim str As New List(Of String)
            For Each ldb In lst_LibroDiarioBlack
                str.AddRange(ldb.group_concat_id.Split(","))
            Next
            For Each item In str
                betw.Add(CInt(item))
            Next
        Else
            betw = lst_LibroDiarioBlack.Select(Function(x) x.id).Distinct.ToList
        End If

        ' This query uses the session connection instead of the base class connection and
        ' transaction used by the delete and void methods.
        lst_LibroDiario = libro_diario.FillListGenerico(ClsVariablesSesion.Instancia.getConn, New List(Of Integer) From {cuenta.id}, Nothing, modEntities.ClsMain.FechaHoy, Proveedor.entidad_id, 0, conciliado, Nothing, True, True, False, True, betw, "", False, True, False, Nothing)
    End Sub

End Class
