' Manages supplier payment orders and the payments, withholdings, cheques, bill movements and
' ledger entries attached to them. Lazily created properties hold the current order, supplier,
' payment and working lists, and the methods act on whatever is loaded into them. Deletion and
' annulment walk the order's dependents child-first, so each dependent row is removed before the
' row it hangs on. Every write passes the getConn and gettrn objects inherited from ClsMain, so
' one operation's writes all share them. The remaining functions support the payment form:
' available payment methods, cheques in portfolio, cheque numbering and advance balances.
Imports modEntities
Public Class ClsPagosProveedores
    Inherits ClsMain
    Private _OrdenPago As orden_pago
    Private _proveedor As proveedor
    Private _Moneda As moneda
    Private _PagoProv As pago_prov
    Private _fconf As formulario_configuracion

    ''' <summary>
    ''' Each single-object property below creates an empty instance on first read, so its getter
    ''' never returns Nothing; assigning Nothing makes the next read start again from a fresh empty
    ''' object.
    ''' </summary>
    Public Property PagoProv As pago_prov
        Get
            If _PagoProv Is Nothing Then
                _PagoProv = New pago_prov
            End If
            Return _PagoProv
        End Get
        Set(ByVal value As pago_prov)
            _PagoProv = value
        End Set
    End Property

    Public Property OrdenPago() As orden_pago
        Get
            If _OrdenPago Is Nothing Then
                _OrdenPago = New orden_pago
            End If
            Return _OrdenPago
        End Get
        Set(ByVal value As orden_pago)
            _OrdenPago = value
        End Set
    End Property

    Public Property Proveedor() As proveedor
        Get
            If _proveedor Is Nothing Then
                _proveedor = New proveedor
            End If
            Return _proveedor
        End Get
        Set(ByVal value As proveedor)
            _proveedor = value
        End Set
    End Property

    Public Property Moneda() As moneda
        Get
            If _Moneda Is Nothing Then
                _Moneda = New moneda
            End If
            Return _Moneda
        End Get
        Set(ByVal value As moneda)
            _Moneda = value
        End Set
    End Property

    Public Property fconf As formulario_configuracion
        Get
            If _fconf Is Nothing Then
                _fconf = New formulario_configuracion
            End If
            Return _fconf
        End Get
        Set(value As formulario_configuracion)
            _fconf = value
        End Set
    End Property

    ''' <summary>
    ''' Working lists for the payment form, lazily created like the properties. lst_LibroDiarioBlack
    ''' is the input that CargarAnticipos reads, and lst_LibroDiario is where it writes its result.
    ''' </summary>
    Private _lst_PagoProv As List(Of pago_prov)
    Private _lst_Billete As List(Of billete)
    Private _lst_OrdenPago As List(Of orden_pago)
    Private _lst_LibroDiario As List(Of libro_diario)
    Private _lst_LibroDiarioBlack As List(Of libro_diario)


    Public Property lst_PagoProv() As List(Of pago_prov)
        Get
            If _lst_PagoProv Is Nothing Then
                _lst_PagoProv = New List(Of pago_prov)()
            End If
            Return _lst_PagoProv
        End Get
        Set(ByVal value As List(Of pago_prov))
            _lst_PagoProv = value
        End Set
    End Property

    Public Property lst_Billete() As List(Of billete)
        Get
            If _lst_Billete Is Nothing Then
                _lst_Billete = New List(Of billete)()
            End If
            Return _lst_Billete
        End Get
        Set(ByVal value As List(Of billete))
            _lst_Billete = value
        End Set
    End Property

    Public Property lst_OrdenPago() As List(Of orden_pago)
        Get
            If _lst_OrdenPago Is Nothing Then
                _lst_OrdenPago = New List(Of orden_pago)()
            End If
            Return _lst_OrdenPago
        End Get
        Set(ByVal value As List(Of orden_pago))
            _lst_OrdenPago = value
        End Set
    End Property

    Public Property lst_LibroDiario As List(Of libro_diario)
        Get
            If _lst_LibroDiario Is Nothing Then
                _lst_LibroDiario = New List(Of libro_diario)
            End If
            Return _lst_LibroDiario
        End Get
        Set(value As List(Of libro_diario))
            _lst_LibroDiario = value
        End Set
    End Property
    Public Property lst_LibroDiarioBlack As List(Of libro_diario)
        Get
            If _lst_LibroDiarioBlack Is Nothing Then
                _lst_LibroDiarioBlack = New List(Of libro_diario)
            End If
            Return _lst_LibroDiarioBlack
        End Get
        Set(value As List(Of libro_diario))
            _lst_LibroDiarioBlack = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Replaces the shared session instance, so every later use of ClsVariablesSesion.Instancia
    ''' (branch, company, connection) sees the session passed in here.
    ''' </summary>
    Public Sub New(ClsVarSes As ClsVariablesSesion)
        ClsVariablesSesion.Instancia = ClsVarSes
    End Sub
    ''' <summary>
    ''' Replaces lst_OrdenPago with the current supplier's orders between the two dates; the other
    ''' filter arguments are passed as empty string and 0.
    ''' </summary>
    Public Sub BuscarOrdenesPago(ByVal desde As Date, ByVal hasta As Date)
        lst_OrdenPago = orden_pago.FillListByFilter(Me.getConn, "", 0, Proveedor.id, desde, hasta)
    End Sub

    ''' <summary>
    ''' Hard-deletes the loaded order. Lines go first, then payments, then withholdings with one log
    ''' row each, then the process's ledger rows, then the order itself; the process goes last and
    ''' only when it has no expenses.
    ''' </summary>
    Public Sub EliminarOrdenPago()
        For Each Opl As orden_pago_linea In OrdenPago.lst_OrdenPagoLinea
            Opl.Delete(getConn, Me.gettrn)
        Next

        ' EliminarPagoProveedor also removes withholdings and bill movements, so those are deleted
        ' in that branch when the order has payments.
        If OrdenPago.lst_PagoProv.Count > 0 Then
            EliminarPagoProveedor()
        End If
        
        Dim strMemo As String

        For Each Opr As orden_pago_retencion In OrdenPago.lst_OrdenPagoRetencion
            Opr.Delete(getConn, gettrn)
            strMemo = "Eliminicaion de retención " & Opr.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & Opr.importe_retenido
            Dim Log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", Opr.orden_pago_id, strMemo)
            Log.Insert(getConn, gettrn)
        Next

        For Each Ld In OrdenPago.Proceso.lst_libro_diario
            Ld.Delete(getConn, gettrn)
        Next

        OrdenPago.Delete(getConn, gettrn)

        ' The process may be shared with expense records; it is deleted only when lstGasto is
        ' empty, otherwise it stays in place.
        If OrdenPago.Proceso.lstGasto.Count = 0 Then
            OrdenPago.Proceso.Delete(getConn, gettrn)
        End If

        strMemo = "Eliminicaion de orden de pago nro: " & OrdenPago.nro_orden & " del Proveedor " & OrdenPago.Proveedor.razon_social
        Dim log1 As New log("ELIMINA ORDEN DE PAGO", "orden_pago", OrdenPago.id, strMemo)
        log1.Insert(getConn, gettrn)
    End Sub

    ''' <summary>
    ''' Annuls instead of deleting: the order row is kept and marked with the id of a new annulment
    ''' process dated at the order's own fechahora rather than today.
    ''' </summary>
    Public Sub AnularOrdenPagoProv()
        Dim NuevoProc As New proceso("ANULACION ORDEN PAGO", "", Nothing, "")
        NuevoProc.fecha_operacion = OrdenPago.fechahora
        ' The process must be inserted before AnularPagoProveedor runs, because the reversing
        ' ledger rows copy its id into proceso_id.
        NuevoProc.Insert(getConn, gettrn)

        If OrdenPago.lst_PagoProv.Count > 0 Then
            AnularPagoProveedor(NuevoProc)
        End If

        ' anulado stores the annulment process id rather than a flag, linking the order to the
        ' process that holds its reversing entries.
        OrdenPago.anulado = NuevoProc.id
        OrdenPago.Update(getConn, gettrn)

        Dim strMemo As String
        strMemo = "Anulacion de orden de pago nro: " & OrdenPago.nro_orden & " del Proveedor " & OrdenPago.Proveedor.razon_social
        Dim log As New log("ANULA ORDEN DE PAGO", "orden_pago", OrdenPago.id, strMemo)
        log.Insert(getConn, gettrn)
    End Sub

    ''' <summary>
    ''' Reverses the order's payments. Cheque movements are removed, and the pago_prov rows
    ''' themselves are kept. Their ledger rows are offset by new rows under NuevoProceso instead of
    ''' being deleted.
    ''' </summary>
    Public Sub AnularPagoProveedor(NuevoProceso As proceso)
        For Each pcp In OrdenPago.lst_PagoProv
            pcp.ChequeMovimiento.Delete(getConn, gettrn)
            ' Resetting the list right after deleting the movement makes the Count below depend on
            ' what the property yields afresh, not the list read before the delete; the cheque is
            ' removed only when no movements remain.
            pcp.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            If pcp.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pcp.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If

        Next

        Dim strMemo As String
        
        For Each pcp In OrdenPago.lst_PagoProv
            For Each ld In pcp.Proceso.lst_libro_diario
                ' Each clone swaps debe and haber, so an entry of debe 100 / haber 0 gets a
                ' counterpart of debe 0 / haber 100, and the two net to zero.
                Dim NuevoLD As New libro_diario
                NuevoLD = ld.Clone
                NuevoLD.Proceso = NuevoProceso
                NuevoLD.proceso_id = NuevoProceso.id
                NuevoLD.debe = ld.haber
                NuevoLD.haber = ld.debe
                NuevoLD.Insert(getConn, gettrn)
            Next
            strMemo = "Anulacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pcp.ImportePeso
            Dim Log As New log("ANULA PAGO PROVEEDOR", "pago_prov", pcp.id, strMemo)
            Log.Insert(getConn, gettrn)

        Next

        ' Withholdings are removed outright, not reversed; their pago_prov_proceso links are
        ' deleted first because they reference the withholding.
        For Each opr In OrdenPago.lst_OrdenPagoRetencion
            For Each pcp In opr.lst_PagoProvProceso
                pcp.Delete(getConn, gettrn)
            Next

            opr.Delete(getConn, gettrn)

            strMemo = "Eliminacion de retención " & opr.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & opr.importe_retenido
            Dim Log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", opr.orden_pago_id, strMemo)
            Log.Insert(getConn, gettrn)
        Next
        ' Cleared after the loop so no stale withholding list stays on the order once its rows are
        ' gone.
        OrdenPago.lst_OrdenPagoRetencion = Nothing
        ' Bill movements come from the order's process, not from each payment; each is deleted and
        ' logged with the bill's serial number, currency symbol and denomination.
        For Each billmov In OrdenPago.Proceso.lstBilleteMovimiento

            billmov.Delete(getConn, gettrn)

            Dim strMemobill As String
            strMemobill = "Eliminacion de movimiento de billete: " & billmov.Billete.nro_serie & " " & billmov.Billete.v_monedaBaseSimbolo & billmov.Billete.denominacion & " por eliminación del pago."
            Dim Log As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", billmov.id, strMemobill)
            Log.Insert(getConn, gettrn)
        Next

    End Sub

    ''' <summary>
    ''' Hard-delete counterpart of AnularPagoProveedor: the ledger rows are deleted rather than
    ''' offset. Each payment's dependents (ledger rows, account link, process links) go before the
    ''' pago_prov row itself.
    ''' </summary>
    Public Sub EliminarPagoProveedor()
        For Each pcp In OrdenPago.lst_PagoProv
            pcp.ChequeMovimiento.Delete(getConn, gettrn)
            pcp.ChequeMovimiento.Cheque.lstChequeMovimiento = Nothing
            ' Same rule as in AnularPagoProveedor: the cheque is deleted only when the freshly
            ' read movement list is empty.
            If pcp.ChequeMovimiento.Cheque.lstChequeMovimiento.Count = 0 Then
                pcp.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            End If

        Next

        Dim strMemo As String
        For Each pcp In OrdenPago.lst_PagoProv
            For Each ld In pcp.Proceso.lst_libro_diario
                ld.Delete(getConn, gettrn)
            Next

            pcp.Pago_prov_cuenta.Delete(getConn, gettrn)
            For Each pp In pcp.lst_PagoProvProceso
                pp.Delete(getConn, gettrn)
            Next
            pcp.Delete(getConn, gettrn)
            strMemo = "Eliminacion de pago proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & pcp.ImportePeso
            Dim Log As New log("ELIMINA PAGO PROVEEDOR", "pago_prov", pcp.id, strMemo)
            Log.Insert(getConn, gettrn)
        Next

        For Each opr In OrdenPago.lst_OrdenPagoRetencion
            For Each pp In opr.lst_PagoProvProceso
                pp.Delete(getConn, gettrn)
            Next

            opr.Delete(getConn, gettrn)

            strMemo = "Eliminacion de retención " & opr.v_RetencionComprobante & " a proveedor: " & OrdenPago.Proveedor.razon_social & " por $" & opr.importe_retenido
            Dim Log As New log("ELIMINA RETENCION PROVEEDOR", "orden_pago_retencion", opr.orden_pago_id, strMemo)
            Log.Insert(getConn, gettrn)
        Next
        ' Reset for the same reason as in AnularPagoProveedor, after every withholding row has
        ' been deleted.
        OrdenPago.lst_OrdenPagoRetencion = Nothing

        For Each billmov In OrdenPago.Proceso.lstBilleteMovimiento
            billmov.Delete(getConn, gettrn)

            Dim strMemobill As String
            strMemobill = "Eliminacion de movimiento de billete: " & billmov.Billete.nro_serie & " " & billmov.Billete.v_monedaBaseSimbolo & billmov.Billete.denominacion & " por eliminación del pago."
            Dim Log As New log("ELIMINA MOVIMIENTO BILLETE", "billete_movimiento", billmov.id, strMemobill)
            Log.Insert(getConn, gettrn)
        Next


    End Sub

    ''' <summary>
    ''' Rebuilds the working list lst_PagoProv from the order's payments. Each entry is a clone, but
    ''' it points at the same cheque movement, account, card, order and bill list objects as the
    ''' original. Assigning Nothing first makes the getter hand back a new empty list to add to.
    ''' </summary>
    Public Sub getPagosOrden()
        lst_PagoProv = Nothing
        For Each pp In OrdenPago.lst_PagoProv
            Dim NuevoPP = pp.Clone()
            NuevoPP.ChequeMovimiento = pp.ChequeMovimiento
            NuevoPP.Pago_prov_cuenta = pp.Pago_prov_cuenta
            NuevoPP.PagoProvTarjeta = pp.PagoProvTarjeta
            ' The card's back-reference is pointed at the clone so that card and list entry refer
            ' to each other.
            NuevoPP.PagoProvTarjeta.PagoProv = NuevoPP
            NuevoPP.Orden_pago = pp.Orden_pago
            NuevoPP.v_lst_Billete = pp.v_lst_Billete
            NuevoPP.v_idAux = pp.v_idAux
            ' LibroDiario is copied only when the payment has a ledger id; otherwise the clone
            ' keeps whatever Clone left in that property.
            If pp.libro_diario_id > 0 Then
                NuevoPP.LibroDiario = pp.LibroDiario
            End If
            lst_PagoProv.Add(NuevoPP)
        Next
       
    End Sub

    ''' <summary>
    ''' Returns payment methods usable for suppliers at the session branch. A method appears once
    ''' even when several branch rows match, because GroupBy keeps the first row per method id.
    ''' </summary>
    Public Function FormasdePagoProv() As List(Of forma_pago)
        Dim PagoPendiente As caracteristica = ClsEnumerados.Instancia.lstCaracteristicaActivas.Find(Function(x) x.tipo = "PAGO PROVEEDOR" And x.descripcion.ToUpper = "PAGO PENDIENTE")
        ' Starts True, so ANTICIPO methods are allowed when no active PAGO PENDIENTE
        ' characteristic exists. Only an existing characteristic the supplier's entity lacks turns
        ' them off.
        Dim PagoPendienteExistente As Boolean = True
        If PagoPendiente IsNot Nothing Then
            If Proveedor.Entidad.lstEntidadCaracteristica.Exists(Function(x) x.caracteristica_id = PagoPendiente.id) = False Then
                PagoPendienteExistente = False
            End If
        End If
        Return ClsEnumerados.Instancia.Formas_Pago.Join(ClsEnumerados.Instancia.lstFormasPagoSucursal, Function(f) f.id, Function(fs) fs.forma_pago_id, Function(f, fs) New With {.f = f, .fs = fs}).Where(Function(a) a.f.aplicable.Contains("PROVEEDOR") And (PagoPendienteExistente = True Or a.f.tipo <> "ANTICIPO") And a.fs.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id).GroupBy(Function(a) a.f.id, Function(a) a).Select(Function(a) a.First().f).ToList()
    End Function

    ''' <summary>
    ''' Finds third-party cheques whose number matches and whose last movement is an INGRESO at this
    ''' branch. Cheques already chosen in lst_PagoProv are left out. An empty list is returned for a
    ''' non-numeric or single-character number, or when nothing matches.
    ''' </summary>
    Public Function FillChequeEnCartera(ByVal Numero As String) As List(Of cheque)
        If IsNumeric(Numero) AndAlso Numero.Length > 1 Then
            Dim ChequeEnCartera As List(Of cheque) = cheque.FillListByNro(Numero, 0, "TERCERO", False, ClsVariablesSesion.Instancia.Sucursal.id, 0)

            ChequeEnCartera = ChequeEnCartera.Where(Function(l) l.vUltimoMovimiento.Movimiento_estado.efecto = "INGRESO" And l.vUltimoMovimiento.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id).ToList
            ' Excludes cheques already chosen in this payment, so the same cheque cannot be added
            ' twice.
            ChequeEnCartera = ChequeEnCartera.Where(Function(l) Not lst_PagoProv.Select(Function(x) x.ChequeMovimiento.Cheque.id).Contains(l.id)).ToList
            If ChequeEnCartera.Count > 0 Then
                Return ChequeEnCartera
            End If
        End If
        Return New List(Of cheque)
    End Function


    Public Function OrdenesPagoNoPagadas() As List(Of orden_pago)
        Return orden_pago.FillListByProvNoPay(Me.Proveedor.id, ClsVariablesSesion.Instancia.Empresa.id, Me.getConn)
    End Function

    ''' <summary>
    ''' Suggests the next cheque number for an account. If the working list already has a cheque
    ''' from that account, the last one is incremented, keeping its width with leading zeros:
    ''' "000123" becomes "000124". A longer result is not truncated, so "999" becomes "1000".
    ''' Otherwise the number comes from cheque.ReturnLastNro.
    ''' </summary>
    Public Function GetUltimoNroCheque(ByVal BancoSucursalCuenta As banco_sucursal_cuenta) As String
        Dim ChequeNuevo As pago_prov = lst_PagoProv.FindLast(Function(x) x.ChequeMovimiento.Cheque.banco_sucursal_cuenta_id = BancoSucursalCuenta.id)
        If Not ChequeNuevo Is Nothing Then
            Dim nroAnterior As String = ChequeNuevo.ChequeMovimiento.Cheque.nro_cheque.Trim
            Return (CDec(nroAnterior) + 1).ToString.PadLeft(nroAnterior.Length, "0"c)
        Else
            Return cheque.ReturnLastNro(BancoSucursalCuenta.id)
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when the number is acceptable, or the first error message found.
    ''' Checks run in order: blank, already in this payment's list, already stored.
    ''' </summary>
    Public Function NroChequeValido(ByVal nroCheque As String, ByVal BancoSucursalCuenta As banco_sucursal_cuenta) As String
        If nroCheque.Trim.Length = 0 Then
            Return "Indique el nro de cheque"
        End If
        ' The payment being edited is skipped by reference, so re-validating its own number does
        ' not report a duplicate.
        If Me.lst_PagoProv.Find(Function(x) x.ChequeMovimiento.Cheque.nro_cheque = nroCheque And x.ChequeMovimiento.Cheque.banco_sucursal_cuenta_id = BancoSucursalCuenta.id And Not x Is Me.PagoProv) IsNot Nothing Then
            Return "Ya se ha cargado un cheque con este número"
        End If

        If cheque.nroRepetido(nroCheque, BancoSucursalCuenta.id) = True Then
            Return "Ya existe un cheque con este número"
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Balance available for an advance. The account's ledger balance for the supplier's entity is
    ''' taken up to tomorrow, so today's entries count. Amounts already assigned in lst_PagoProv to
    ''' methods on that account with the same conciliado value are subtracted: a balance of 1000
    ''' with 300 used returns 700.
    ''' </summary>
    Public Function getSaldoAnticipo(ByVal cuenta As cuenta, ByVal conciliado As Boolean) As Decimal
        Dim Saldo As Decimal = libro_diario.getSaldoAFecha(Me.getConn, cuenta.id, FechaHoy.AddDays(1), True, Proveedor.entidad_id, conciliado)
        Dim Usado As Decimal = lst_PagoProv.FindAll(Function(x) x.Forma_pago.cuenta_id = cuenta.id And x.conciliado = conciliado).Sum(Function(x) x.importe)
        Return Saldo - Usado
    End Function

    ''' <summary>
    ''' Same date limit as getSaldoAnticipo, but with the entity filter omitted, so it is the whole
    ''' account's balance with nothing subtracted.
    ''' </summary>
    Public Function getSaldoCuenta(ByVal cuenta As cuenta, ByVal conciliado As Boolean) As Decimal
        Return libro_diario.getSaldoAFecha(Me.getConn, cuenta.id, FechaHoy.AddDays(1), , , conciliado)
    End Function

    ''' <summary>
    ''' Loads the account's ledger entries, restricted to the ids gathered from
    ''' lst_LibroDiarioBlack, into lst_LibroDiario.
    ''' </summary>
    Public Sub CargarAnticipos(ByVal cuenta As cuenta, ByVal conciliado As Boolean, Optional ByVal groupConcat As Boolean = False)
        Dim lstLDids As New List(Of Integer)

        ' In groupConcat mode an entry stands either for itself or for the comma-separated ids in
        ' group_concat_id. Values that do not parse or are not positive are dropped: "12, 15,x"
        ' yields 12 and 15.
        If groupConcat = True Then
            Dim stringConProceso As New List(Of String)
            For Each ld As libro_diario In lst_LibroDiarioBlack
                If String.IsNullOrWhiteSpace(ld.group_concat_id) Then
                    If ld.id > 0 Then
                        stringConProceso.Add(ld.id.ToString)
                    End If
                Else
                    stringConProceso.AddRange(ld.group_concat_id.Split(","c))
                End If
            Next
            Dim a As Integer
            For Each strLine In stringConProceso
                If Integer.TryParse(strLine.Trim, a) Then
                    If a > 0 Then
                        lstLDids.Add(a)
                    End If
                End If
            Next
        Else
            ' Without groupConcat the entries' own ids are used, with duplicates removed and no
            ' filtering of zero or negative ids.
            lstLDids = lst_LibroDiarioBlack.Select(Function(x) x.id).Distinct().ToList
        End If

        Dim lstCuentas As New List(Of Integer)
        lstCuentas.Add(cuenta.id)
        ' Only the one account passed in is queried, with FechaHoy, the supplier's entity,
        ' conciliado and the gathered ids as filters.
        lst_LibroDiario = libro_diario.FillListGenerico(ClsVariablesSesion.Instancia.getConn, lstCuentas,, FechaHoy, Proveedor.entidad_id,, conciliado, , True, True, , True, lstLDids)
    End Sub


End Class
