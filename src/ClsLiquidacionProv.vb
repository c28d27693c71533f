' Reverses a supplier payment order and gathers supplier advance payments that can still be
' applied. AnularOrdenPago works inside the connection and transaction from getConn and gettrn. It
' copies the original journal entries with debit and credit swapped, returns cheques and notes to
' stock, and posts the reversal. TomarPagosAnticipados sums open advance entries into pago_prov
' objects and collects them in two private lists. Most entity properties create an empty object on
' first read, so callers never get Nothing.
Imports MySql.Data.MySqlClient
Imports modEntities
Imports modFunciones
Imports modRecursos
Imports modWebServices
Partial Public Class ClsLiquidacionProv : Inherits ClsMain



    ''' <summary>
    ''' Backing fields for the lazy properties further down; a field stays Nothing until its
    ''' property is first read or set.
    ''' </summary>
    Private _Proveedor As proveedor


    Private _OrdenPago As orden_pago
    Private _PagoProv As pago_prov
    Private _PagoProvProceso As pago_prov_proceso
    Private _OrdenPagoRetencion As orden_pago_retencion
    Private _OrdenPagoLinea As orden_pago_linea
    Private _Proceso As proceso
    Private _Factura As modEntities.factura
    Private _LibroDiario As libro_diario
    Private _LibroDiarioSel As libro_diario
    ''' <summary>
    ''' Shared by every instance, so the account parameter is read from the database once per
    ''' process.
    ''' </summary>
    Private Shared _CuentaMadreMovimientoProv As cuenta
    Private Shared _CuentaMadreProveedor As cuenta
    Private _LibroDiarioDisp As libro_diario
    Private _lstLibroDiario As List(Of libro_diario)
    Private _lstLibroDiarioDisp As List(Of libro_diario)
    Private _lstLibroDiarioSel As List(Of libro_diario)
    Private _lstPagoProv As List(Of pago_prov)
    Private _lstPagoProvProceso As List(Of pago_prov_proceso)
    Private _lstOrdenPagoRetencion As List(Of orden_pago_retencion)
    Private _lstLDnuevos As List(Of libro_diario)


    ''' <summary>
    ''' cajaOpId is passed unchanged to ClsOrdenesDePago.AnularOrdenDePago, and 0 is the default
    ''' when the caller has no cash operation.
    ''' </summary>
    Public Sub AnularOrdenPago(Optional cajaOpId As Integer = 0)


        ' The check comes first, so nothing is reversed or written when cancellation is refused.
        If Not PermiteAnulacion() Then Throw New Exception("El pago no se puede anular.")

        ' Setting the list to Nothing makes the lazy getter return a fresh empty list, so reversal
        ' entries left from an earlier call are not posted again.
        lstLibroDiario = Nothing

        Dim objOp As New ClsOrdenesDePago With {.OrdenPago = OrdenPago}
        objOp.AnularOrdenDePago(cajaOpId)

        ' Only retentions with a process of their own (proceso_id > 0) that no pago_prov of this
        ' order shares. Grouping by proceso_id and keeping the first of each group reverses each
        ' process once. Example: retentions with processes 7, 7 and 9, and a payment on process 9,
        ' yield a single retention for process 7.
        For Each ret In OrdenPago.lst_OrdenPagoRetencion.Where(Function(opr) opr.proceso_id > 0 AndAlso Not OrdenPago.lst_PagoProv.Exists(Function(p) p.proceso_id = opr.proceso_id)) _
                                                                                    .GroupBy(Function(opr As modEntities.orden_pago_retencion) opr.proceso_id, Function(proceso_id, a) New With {.proceso_id = proceso_id, .Group = a}) _
                                                                                    .Select(Function(o) o.Group.First).ToList()

            ' Each entry is cloned and its debe and haber swapped, so the reversal cancels the
            ' original. It is moved to the cancellation process and the source entries are left as
            ' they were.
            For Each x As libro_diario In ret.Proceso.lst_libro_diario
                Dim ld As libro_diario = x.Clone
                Dim deb As Decimal = ld.debe
                ld.debe = ld.haber
                ld.haber = deb
                ld.proceso_id = OrdenPago.ProcesoAnulado.id
                lstLibroDiario.Add(ld)
            Next
        Next
        'Agrego libro diario
        For Each x As libro_diario In OrdenPago.Proceso.lst_libro_diario
            Dim ld As libro_diario = x.Clone
            ' For an entry that moved a cheque, the clone gets a new cheque_movimiento with the
            ' same cheque, entity and payment, in the state "REINGRESO POR ANULACION" of type
            ' INGRESO. It is bound to the clone and inserted only after posting.
            If ld.ChequeMovimiento.id > 0 Then
                Dim CM As New cheque_movimiento
                CM.cheque_id = x.ChequeMovimiento.cheque_id
                CM.entidad_id = x.ChequeMovimiento.entidad_id
                CM.LibroDiario = ld
                CM.movimiento_estado_id = movimiento_estado.getIdEstado("REINGRESO POR ANULACION", "INGRESO")
                CM.pago_prov_id = x.ChequeMovimiento.pago_prov_id
                CM.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                ld.ChequeMovimiento = CM
            End If
            ' Same debit and credit swap as the retention reversals, applied to the order's own
            ' journal entries.
            Dim deb As Decimal = ld.debe
            ld.debe = ld.haber
            ld.haber = deb
            ld.proceso_id = OrdenPago.ProcesoAnulado.id
            lstLibroDiario.Add(ld)
        Next 'libro_diario y cheque_movimiento

        ' Each note moved by the original process gets a new INGRESO movement in the current
        ' branch, inserted at once in the same transaction.
        For Each x As billete_movimiento In OrdenPago.Proceso.lstBilleteMovimiento
            Dim bm As New billete_movimiento()
            bm.tipo = "INGRESO"
            bm.billete_id = x.billete_id
            bm.proceso_id = OrdenPago.anulado
            bm.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            bm.Insert(getConn, gettrn)
        Next

        ' Posts the retention reversals and the order reversals together in one accounting entry.
        libro_diario.AsientoContable(lstLibroDiario, getConn, gettrn)

        ' Reads x.id for libro_diario_id, so it must stay after AsientoContable, which gets these
        ' same entry objects. Only entries whose cheque movement points to a cheque (cheque_id >
        ' 0) insert one.
        For Each x As libro_diario In lstLibroDiario.Where(Function(l) l.ChequeMovimiento.cheque_id > 0).ToList
            x.ChequeMovimiento.libro_diario_id = x.id
            x.ChequeMovimiento.Insert(getConn, gettrn)
        Next

    End Sub


    ''' <summary>
    ''' Results go only to the private lists _lstPagoProv_oculta and _lstPagoProvProc_oculta, which
    ''' this method appends to without clearing.
    ''' </summary>
    Public Sub TomarPagosAnticipados()

        Dim ClsAnticipos = New ClsPagosProveedores With {.Proveedor = Proveedor}
        Dim cta As New cuenta
        ' When no advance payment method applies to suppliers, cta stays an empty cuenta and is
        ' still passed to CargarAnticipos.
        Dim fp = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = "ANTICIPO" And x.aplicable.ToUpper.Contains("PROVEEDOR"))
        If fp IsNot Nothing Then cta = fp.Cuenta
        ' CargarAnticipos is called with True and then with False, and the lst_LibroDiario from
        ' each call is copied right away. The second call would otherwise replace the first
        ' result.
        ClsAnticipos.CargarAnticipos(cta, True)
        Dim lstLD As New List(Of libro_diario)
        lstLD.AddRange(ClsAnticipos.lst_LibroDiario)
        ClsAnticipos.CargarAnticipos(cta, False)
        lstLD.AddRange(ClsAnticipos.lst_LibroDiario)

        ' Groups whose v_Importe total is zero or negative are dropped. The rest are taken in
        ' order of the vencimiento of their first entry, so earlier advances are applied first.
        Dim lst = lstLD.GroupBy(Function(ld) New With {ld.proceso_id, ld.comprobante, ld.cuenta_id, ld.conciliado, ld.reg_real, ld.cuota},
                                Function(a, b) New With {a.proceso_id, a.comprobante, a.cuenta_id, a.conciliado, a.reg_real, a.cuota, .Group = b}) _
            .Where(Function(a) a.Group.Sum(Function(x) x.v_Importe) > 0).OrderBy(Function(x) x.Group.First.vencimiento).ToList

        ' A bare x as the loop variable would name the imported namespace MySql.Data.MySqlClient.X.
        For Each x_ In lst : Dim x = x_
            Dim imp As Decimal = x.Group.Sum(Function(z) z.v_Importe)

            ' Each group gets a new pago_prov whose amount is the group total and whose journal
            ' entry is the group's first entry.
            PagoProv = New pago_prov
            With PagoProv
                .Forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(f) f.tipo = "ANTICIPO")
                .forma_pago_id = PagoProv.Forma_pago.id
                .fecha = FechaHoy
                .importe = imp
                .conciliado = x.conciliado
                .LibroDiario = x.Group.First
                .libro_diario_id = .LibroDiario.id
            End With
            ' Reconciled advances go through four Vincular passes that differ in their flags, and
            ' the leftovers carry from one pass to the next. Example: imp 100, first pass returns
            ' 30, so dif1 is 70. If dif2 is 70, dif3 is 0 and dif4 is 0, then dif5 is 0 and dif6
            ' is 100. If dif7 is 60, the payment is added with importe 0 + 40 = 40.
            If x.conciliado Then
                Dim vinv As New List(Of pago_prov_proceso)
                Dim dif1 As Decimal = imp - Vincular(imp, vinv, PagoProv, , True, False)
                ' Clears the links the first pass put on PagoProv, so the later passes start from
                ' none. The first pass used the throwaway list vinv.
                PagoProv.lst_PagoProvProceso = Nothing
                Dim dif2 As Decimal = Vincular(dif1, _lstPagoProvProc_oculta, PagoProv, , True, True, False)
                Dim dif3 As Decimal = dif1 - dif2
                Dim dif4 As Decimal = Vincular(dif3, _lstPagoProvProc_oculta, PagoProv, , True, False)
                Dim dif5 As Decimal = dif3 - dif4
                Dim dif6 As Decimal = imp - dif5
                Dim dif7 As Decimal = Vincular(dif6, _lstPagoProvProc_oculta, PagoProv, , True, True, True)
                If dif2 < dif1 Or dif4 < dif3 Or dif7 < dif6 Then
                    PagoProv.importe = dif1 - dif2 + dif6 - dif7
                    _lstPagoProv_oculta.Add(PagoProv)
                End If
            Else
                ' Unreconciled advances get a single pass. Example: imp 500 and a return of 200
                ' add a payment of 300. A return equal to imp adds nothing.
                Dim dif6 As Decimal = Vincular(imp, _lstPagoProvProc_oculta, PagoProv, , True, x.conciliado)
                If dif6 < imp Then
                    PagoProv.importe = imp - dif6
                    _lstPagoProv_oculta.Add(PagoProv)
                End If
            End If

        Next

    End Sub


    ''' <summary>
    ''' Every property of this form creates an empty instance on first read. Setting Nothing makes
    ''' the next read build a new one.
    ''' </summary>
    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Public Property OrdenPago As orden_pago
        Get
            If _OrdenPago Is Nothing Then _OrdenPago = New orden_pago
            Return _OrdenPago
        End Get
        Set(value As orden_pago)
            _OrdenPago = value
        End Set
    End Property

    Public Property PagoProv As pago_prov
        Get
            If _PagoProv Is Nothing Then _PagoProv = New pago_prov
            Return _PagoProv
        End Get
        Set(value As pago_prov)
            _PagoProv = value
        End Set
    End Property

    Public Property PagoProvProceso As pago_prov_proceso
        Get
            If _PagoProvProceso Is Nothing Then _PagoProvProceso = New pago_prov_proceso
            Return _PagoProvProceso
        End Get
        Set(value As pago_prov_proceso)
            _PagoProvProceso = value
        End Set
    End Property

    Public Property OrdenPagoRetencion As orden_pago_retencion
        Get
            If _OrdenPagoRetencion Is Nothing Then _OrdenPagoRetencion = New orden_pago_retencion
            Return _OrdenPagoRetencion
        End Get
        Set(value As orden_pago_retencion)
            _OrdenPagoRetencion = value
        End Set
    End Property

    Public Property OrdenPagoLinea As orden_pago_linea
        Get
            If _OrdenPagoLinea Is Nothing Then _OrdenPagoLinea = New orden_pago_linea
            Return _OrdenPagoLinea
        End Get
        Set(value As orden_pago_linea)
            _OrdenPagoLinea = value
        End Set
    End Property

    Public Property Proceso As proceso
        Get
            If _Proceso Is Nothing Then _Proceso = New proceso
            Return _Proceso
        End Get
        Set(value As proceso)
            _Proceso = value
        End Set
    End Property

    Public Property Factura As modEntities.factura
        Get
            If _Factura Is Nothing Then _Factura = New modEntities.factura
            Return _Factura
        End Get
        Set(value As modEntities.factura)
            _Factura = value
        End Set
    End Property

    Public Property LibroDiario As libro_diario
        Get
            If _LibroDiario Is Nothing Then _LibroDiario = New libro_diario
            Return _LibroDiario
        End Get
        Set(value As libro_diario)
            _LibroDiario = value
        End Set
    End Property

    Public Property LibroDiarioDisp As libro_diario
        Get
            If _LibroDiarioDisp Is Nothing Then _LibroDiarioDisp = New libro_diario
            Return _LibroDiarioDisp
        End Get
        Set(value As libro_diario)
            _LibroDiarioDisp = value
        End Set
    End Property

    Public Property LibroDiarioSel As libro_diario
        Get
            If _LibroDiarioSel Is Nothing Then _LibroDiarioSel = New libro_diario
            Return _LibroDiarioSel
        End Get
        Set(value As libro_diario)
            _LibroDiarioSel = value
        End Set
    End Property

    Public Shared ReadOnly Property CuentaMadreMovimientoProv() As cuenta
        Get
            If _CuentaMadreMovimientoProv Is Nothing Then
                _CuentaMadreMovimientoProv = New cuenta
                ' If the stored value is not numeric, the cached cuenta stays empty and is not
                ' looked up again while the process runs.
                Dim v = parametro.GetValor("CUENTA MADRE MOVIMIENTO PROVEEDOR", 66000000,
                                           "Cuenta madre de movimiento para asentar los pagos a proveedores.")
                If IsNumeric(v) Then _CuentaMadreMovimientoProv.FillBycuenta(CInt(v), ClsVariablesSesion.Instancia.getConn)
            End If
            Return _CuentaMadreMovimientoProv
        End Get
    End Property

    Public Shared ReadOnly Property CuentaMadreProveedor() As cuenta
        Get
            If _CuentaMadreProveedor Is Nothing Then
                _CuentaMadreProveedor = New cuenta
                ' Unlike the other account, this parameter is also given an access level and the
                ' group "CONTABLE", and its default is passed as a string.
                Dim v = parametro.GetValor("CUENTA MADRE PROVEEDOR", "21100000",
                                           "Cuenta madre de deuda con proveedores (Pasivo).",
                                           ClsEnumerados.Acceso.Desarrollador, "CONTABLE")
                If IsNumeric(v) Then _CuentaMadreProveedor.FillBycuenta(CInt(v), ClsVariablesSesion.Instancia.getConn)
            End If
            Return _CuentaMadreProveedor
        End Get
    End Property

    ''' <summary>
    ''' Created with the instance and never Nothing. TomarPagosAnticipados adds to both lists.
    ''' </summary>
    Private Property _lstPagoProv_oculta As New List(Of pago_prov)
    Private Property _lstPagoProvProc_oculta As New List(Of pago_prov_proceso)


    ''' <summary>
    ''' AnularOrdenPago sets this list to Nothing and then fills it through this getter.
    ''' </summary>
    Public Property lstLibroDiario As List(Of libro_diario)
        Get
            If _lstLibroDiario Is Nothing Then _lstLibroDiario = New List(Of libro_diario)
            Return _lstLibroDiario
        End Get
        Set(value As List(Of libro_diario))
            _lstLibroDiario = value
        End Set
    End Property

    Public Property lstLibroDiarioSel As List(Of libro_diario)
        Get
            If _lstLibroDiarioSel Is Nothing Then _lstLibroDiarioSel = New List(Of libro_diario)
            Return _lstLibroDiarioSel
        End Get
        Set(value As List(Of libro_diario))
            _lstLibroDiarioSel = value
        End Set
    End Property

    Public Property lstLibroDiarioDisp As List(Of libro_diario)
        Get
            If _lstLibroDiarioDisp Is Nothing Then _lstLibroDiarioDisp = New List(Of libro_diario)
            Return _lstLibroDiarioDisp
        End Get
        Set(value As List(Of libro_diario))
            _lstLibroDiarioDisp = value
        End Set
    End Property

    Public Property lstPagoProv As List(Of pago_prov)
        Get
            If _lstPagoProv Is Nothing Then _lstPagoProv = New List(Of pago_prov)
            Return _lstPagoProv
        End Get
        Set(value As List(Of pago_prov))
            _lstPagoProv = value
        End Set
    End Property

    Public Property lstPagoProvProceso As List(Of pago_prov_proceso)
        Get
            If _lstPagoProvProceso Is Nothing Then _lstPagoProvProceso = New List(Of pago_prov_proceso)
            Return _lstPagoProvProceso
        End Get
        Set(value As List(Of pago_prov_proceso))
            _lstPagoProvProceso = value
        End Set
    End Property

    Public Property lstOrdenPagoRetencion As List(Of orden_pago_retencion)
        Get
            If _lstOrdenPagoRetencion Is Nothing Then _lstOrdenPagoRetencion = New List(Of orden_pago_retencion)
            Return _lstOrdenPagoRetencion
        End Get
        Set(value As List(Of orden_pago_retencion))
            _lstOrdenPagoRetencion = value
        End Set
    End Property

    Protected Property lstLDnuevos As List(Of libro_diario)
        Get
            If _lstLDnuevos Is Nothing Then _lstLDnuevos = New List(Of libro_diario)
            Return _lstLDnuevos
        End Get
        Set(value As List(Of libro_diario))
            _lstLDnuevos = value
        End Set
    End Property

    ''' <summary>
    ''' These lists have no initializer, so they are Nothing until assigned. The two DataTables are
    ''' created empty with each instance.
    ''' </summary>
    Protected lstFacturas As List(Of modEntities.factura)
    Protected lstGastos As List(Of gasto)
    Protected lstPagoProcAnteriores As List(Of pago_prov_proceso)
    Protected table As New DataTable
    Protected tablaPagos As New DataTable

End Class
