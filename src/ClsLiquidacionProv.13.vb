' Reverses a supplier payment order and turns a supplier's advance payments into pending payment
' records, and holds the state both operations share. AnularOrdenPago first checks that reversal
' is allowed and lets ClsOrdenesDePago cancel the order. It then builds mirror journal entries,
' with debe and haber swapped, for the order's process and for retention processes that no payment
' covers. It reissues cheque and banknote movements as incoming and posts them through
' libro_diario.AsientoContable on getConn/gettrn. TomarPagosAnticipados groups advance entries
' into pago_prov records and keeps the parts Vincular does not bind in the hidden lists. Every
' property creates an empty object on first read, so assigning Nothing resets it.
Imports modEntities
Imports MySql.Data.MySqlClient

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    ''' <summary>
    ''' Hidden advance payments that TomarPagosAnticipados could not fully bind; nothing in this
    ''' file clears it, so repeated calls keep appending.
    ''' </summary>
    Private WithEvents _lstPagoProv_oculta As New List(Of pago_prov)
    ''' <summary>
    ''' Receives the pago_prov_proceso links that the Vincular calls in TomarPagosAnticipados
    ''' produce; like the list above, it is only added to here.
    ''' </summary>
    Private WithEvents _lstPagoProvProc_oculta As New List(Of pago_prov_proceso)


    ''' <summary>
    ''' Reversal with 0 as the cash operation id, passed through unchanged to
    ''' ClsOrdenesDePago.AnularOrdenDePago.
    ''' </summary>
    Public Sub AnularOrdenPago()

        AnularOrdenPago(0)

    End Sub
    Public Sub AnularOrdenPago(cajaOpId As Integer)

        ' Guard first, so a payment that may not be reversed fails before any order, journal or
        ' movement is touched.
        If Not PermiteAnulacion() Then
            Throw New Exception("El pago no se puede anular.")

        End If


        ' The getter recreates an empty list on next read, so entries left from an earlier call
        ' are never posted again.
        lstLibroDiario = Nothing

        Dim clsOP As New ClsOrdenesDePago
        clsOP.OrdenPago = Me.OrdenPago
        ' The order itself is cancelled before the reversing entries are built; those entries then
        ' use OrdenPago.ProcesoAnulado.id as their process.
        clsOP.AnularOrdenDePago(cajaOpId)

        'CARGO LOS LIBROS DIARIOS INVERSOS A LA ORDEN DE PAGO PARA ANULARLA
        For Each opr As orden_pago_retencion In (From opr_ In OrdenPago.lst_OrdenPagoRetencion
                                                 Where opr_.proceso_id > 0 AndAlso
                                                 Not OrdenPago.lst_PagoProv.Exists(Function(pp) opr_.proceso_id = pp.proceso_id)
                                                  Group opr_ By proceso_id = opr_.proceso_id Into tabla = Group
                                                  Select tabla.First).ToList
            ' The query groups by proceso_id and keeps one retention per group, so a process
            ' shared by several retentions is reversed once, not once per retention. Processes
            ' already tied to a pago_prov are left out.
            For Each ld As libro_diario In opr.Proceso.lst_libro_diario

                ' Works on a clone so the original process entries keep their amounts; only the
                ' copy is flipped and reassigned.
                Dim ldi As libro_diario = ld.Clone
                    'CONTROLAR DEBE/HABER
                    Dim d As Decimal = ldi.debe
                    ' Swapping debe and haber makes the mirror entry: a line of debe 500 / haber 0
                    ' becomes debe 0 / haber 500, which cancels the original once posted.
                    ldi.debe = ldi.haber
                    ldi.haber = d

                    ldi.proceso_id = OrdenPago.ProcesoAnulado.id
                    lstLibroDiario.Add(ldi)

                Next
            Next

        'CARGO LOS LIBROS DIARIOS INVERSOS A LA ORDEN DE PAGO PARA ANULARLA
        For Each ld As libro_diario In OrdenPago.Proceso.lst_libro_diario
            Dim ldi As libro_diario = ld.Clone

            ' A cheque that left in this payment gets a new movement in the reversal state, linked
            ' to the cloned entry, so the cheque comes back in; lines with no cheque movement keep
            ' the cloned one.
            If ldi.ChequeMovimiento.id > 0 Then
                Dim chm As New cheque_movimiento
                ' Cheque, entity and pago_prov ids are read from the original line, not the clone,
                ' so the new movement points at the same cheque and payment.
                chm.cheque_id = ld.ChequeMovimiento.cheque_id
                chm.entidad_id = ld.ChequeMovimiento.entidad_id

                chm.LibroDiario = ldi
                chm.movimiento_estado_id = movimiento_estado.getIdEstado("REINGRESO POR ANULACION", "INGRESO")
                chm.pago_prov_id = ld.ChequeMovimiento.pago_prov_id

                chm.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                ldi.ChequeMovimiento = chm

            End If

            'CONTROLAR DEBE/HABER
            Dim d As Decimal = ldi.debe
            ldi.debe = ldi.haber
            ldi.haber = d

            ldi.proceso_id = OrdenPago.ProcesoAnulado.id
            lstLibroDiario.Add(ldi)

        Next

        'ANULACION DE BILLETES
        For Each bm In OrdenPago.Proceso.lstBilleteMovimiento
            Dim bmn As New billete_movimiento
            bmn.tipo = "INGRESO"
            bmn.billete_id = bm.billete_id
            bmn.proceso_id = OrdenPago.anulado
            bmn.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            bmn.Insert(getConn, gettrn)
        Next

        ' All reversing entries are posted as one accounting entry before the cheque movements are
        ' written.
        libro_diario.AsientoContable(lstLibroDiario, getConn, gettrn)

        'LIBRO DIARIO ACUMULADO DE CHEQUES

        For Each ldCh As libro_diario In (From ld As libro_diario In lstLibroDiario Where ld.ChequeMovimiento.cheque_id > 0).ToList
            ldCh.ChequeMovimiento.libro_diario_id = ldCh.id
            ldCh.ChequeMovimiento.Insert(getConn, gettrn)

        Next

    End Sub

    ''' <summary>
    ''' Collects the supplier's advance entries from the advance account of the first payment method
    ''' with tipo ANTICIPO that applies to suppliers. If no such method exists, an empty cuenta is
    ''' passed instead.
    ''' </summary>
    Public Sub TomarPagosAnticipados()
        Dim cpp As New ClsPagosProveedores
        cpp.Proveedor = Me.Proveedor

        Dim ctaAnticipo As New cuenta

        Dim frm As forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = "ANTICIPO" And x.aplicable.ToUpper.Contains("PROVEEDOR"))
        If Not frm Is Nothing Then
            ctaAnticipo = frm.Cuenta
        End If

        ' CargarAnticipos is called twice, with the first flag True and then False, and both
        ' result sets are merged before grouping.
        cpp.CargarAnticipos(ctaAnticipo, True, False)
        Dim lstAnticipos As New List(Of libro_diario)
        lstAnticipos.AddRange(cpp.lst_LibroDiario)

        cpp.CargarAnticipos(ctaAnticipo, False, False)
        lstAnticipos.AddRange(cpp.lst_LibroDiario)

        ' Lines of one voucher, account, reconciliation state, reg_real and instalment are summed
        ' into a single advance; groups netting to zero or less are dropped, and the rest are
        ' handled in order of their first due date.
        For Each x In (From ld As libro_diario In lstAnticipos
                       Group ld By ld.proceso_id, ld.comprobante, ld.cuenta_id, ld.conciliado, ld.reg_real, ld.cuota Into tab = Group
                      Where tab.Sum(Function(x1) x1.v_Importe) > 0
                      Order By tab.First.vencimiento).ToList
            Dim imp = x.tab.Sum(Function(x1) x1.v_Importe)

            ' A fresh pago_prov for each group, dated today, carrying the group total and the
            ' group's first journal line.
            PagoProv = New pago_prov
            With PagoProv
                .Forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(f) f.id = x.tab.First.forma_pago_id)
                .forma_pago_id = PagoProv.Forma_pago.id

                .fecha = ClsMain.FechaHoy
                .importe = imp
                .conciliado = x.conciliado
                .LibroDiario = x.tab.First

                .libro_diario_id = .LibroDiario.id
            End With

            'VINCULAR ANTICIPO
            If x.conciliado Then
                Dim lst As New List(Of pago_prov_proceso)

                'SI EL PAGO ANTICIPO YA TIENE VINCULADO COMPROBANTES NO LOS PUEDO MODIFICAR
                Dim ImporteParcial As Decimal = imp - Me.Vincular(imp, lst, PagoProv, Nothing, True, False, Nothing)
                PagoProv.lst_PagoProvProceso = Nothing
                Dim imp2 = Me.Vincular(ImporteParcial, _lstPagoProvProc_oculta, Me.PagoProv, Nothing, True, True, False)
                Dim imp2Resto = ImporteParcial - imp2
                Dim imp3 = Me.Vincular(imp2Resto, _lstPagoProvProc_oculta, Me.PagoProv, Nothing, True, False, Nothing)
                Dim imp3Resto = imp2Resto - imp3
                Dim imp4Resto = imp - imp3Resto

                Dim imp4 = Me.Vincular(imp4Resto, _lstPagoProvProc_oculta, Me.PagoProv, Nothing, True, True, True)
                ' If any pass binds less than it was offered, the payment is kept with the unbound
                ' part. For example, imp 100 with 30 already bound leaves ImporteParcial 70; if
                ' imp2 binds 50 and imp4 binds all of imp4Resto, the importe becomes 70 - 50 + 0 =
                ' 20.
                If imp2 < ImporteParcial Or imp3 < imp2Resto Or imp4 < imp4Resto Then
                    Me.PagoProv.importe = ImporteParcial - imp2 + imp4Resto - imp4
                    _lstPagoProv_oculta.Add(Me.PagoProv)

                End If
            Else
                ' Unreconciled advance: one pass only. For example, imp 100 with imp2 60 keeps a
                ' payment of 40 in the hidden list; if all 100 bind, nothing is kept.
                Dim imp2 = Me.Vincular(imp, _lstPagoProvProc_oculta, Me.PagoProv, Nothing, True, x.conciliado, Nothing)
                If imp2 < imp Then
                    PagoProv.importe = imp - imp2
                    _lstPagoProv_oculta.Add(PagoProv)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Same lazy pattern as every property here: the first read creates an empty object, and
    ''' setting Nothing makes the next read start afresh.
    ''' </summary>
    Public Property Proveedor As proveedor
        Get
            If Me._Proveedor Is Nothing Then
                Me._Proveedor = New proveedor
            End If
            Return Me._Proveedor
        End Get
        Set(ByVal value As proveedor)
            Me._Proveedor = value
        End Set
    End Property

    Public Property OrdenPago As orden_pago
        Get
            If Me._OrdenPago Is Nothing Then
                Me._OrdenPago = New orden_pago
            End If
            Return Me._OrdenPago
        End Get
        Set(ByVal value As orden_pago)
            Me._OrdenPago = value
        End Set
    End Property

    Public Property PagoProv As pago_prov
        Get
            If Me._PagoProv Is Nothing Then
                Me._PagoProv = New pago_prov
            End If
            Return Me._PagoProv
        End Get
        Set(ByVal value As pago_prov)
            Me._PagoProv = value
        End Set
    End Property

    Public Property PagoProvProceso As pago_prov_proceso
        Get
            If Me._PagoProvProceso Is Nothing Then
                Me._PagoProvProceso = New pago_prov_proceso
            End If
            Return Me._PagoProvProceso
        End Get
        Set(ByVal value As pago_prov_proceso)
            Me._PagoProvProceso = value
        End Set
    End Property

    Public Property OrdenPagoRetencion As orden_pago_retencion
        Get
            If Me._OrdenPagoRetencion Is Nothing Then
                Me._OrdenPagoRetencion = New orden_pago_retencion
            End If
            Return Me._OrdenPagoRetencion
        End Get
        Set(ByVal value As orden_pago_retencion)
            Me._OrdenPagoRetencion = value
        End Set
    End Property


    Public Property OrdenPagoLinea As orden_pago_linea
        Get
            If Me._OrdenPagoLinea Is Nothing Then
                Me._OrdenPagoLinea = New orden_pago_linea
            End If
            Return Me._OrdenPagoLinea
        End Get
        Set(ByVal value As orden_pago_linea)
            Me._OrdenPagoLinea = value
        End Set
    End Property

    Public Property Proceso As proceso
        Get
            If Me._Proceso Is Nothing Then
                Me._Proceso = New proceso
            End If
            Return Me._Proceso
        End Get
        Set(ByVal value As proceso)
            Me._Proceso = value
        End Set
    End Property

    Public Property Factura As factura
        Get
            If Me._Factura Is Nothing Then
                Me._Factura = New factura
            End If
            Return Me._Factura
        End Get
        Set(ByVal value As factura)
            Me._Factura = value
        End Set
    End Property

    Public Property LibroDiario As libro_diario
        Get
            If Me._LibroDiario Is Nothing Then
                Me._LibroDiario = New libro_diario
            End If
            Return Me._LibroDiario
        End Get
        Set(ByVal value As libro_diario)
            Me._LibroDiario = value
        End Set
    End Property

    Public Property LibroDiarioDisp As libro_diario
        Get
            If Me._LibroDiarioDisp Is Nothing Then
                Me._LibroDiarioDisp = New libro_diario
            End If
            Return Me._LibroDiarioDisp
        End Get
        Set(ByVal value As libro_diario)
            Me._LibroDiarioDisp = value
        End Set
    End Property

    Public Property LibroDiarioSel As libro_diario
        Get
            If Me._LibroDiarioSel Is Nothing Then
                Me._LibroDiarioSel = New libro_diario
            End If
            Return Me._LibroDiarioSel
        End Get
        Set(ByVal value As libro_diario)
            Me._LibroDiarioSel = value
        End Set
    End Property
    ''' <summary>
    ''' Cached for the whole process in a shared field. The account number comes from a parameter,
    ''' with 66000000 as the default. A non-numeric value leaves an empty cuenta that stays cached,
    ''' because the field is no longer Nothing.
    ''' </summary>
    Public Shared ReadOnly Property CuentaMadreMovimientoProv As cuenta
        Get
            If _CuentaMadreMovimientoProv Is Nothing Then
                _CuentaMadreMovimientoProv = New cuenta
                Dim CUENTA_MADRE_MOVIMIENTO_PROVEEDOR As String = parametro.GetValor("CUENTA MADRE MOVIMIENTO PROVEEDOR", 66000000, "Cuenta madre de movimiento para asentar los pagos a proveedores.")
                If IsNumeric(CUENTA_MADRE_MOVIMIENTO_PROVEEDOR) Then
                    _CuentaMadreMovimientoProv.FillBycuenta(CInt(CUENTA_MADRE_MOVIMIENTO_PROVEEDOR), ClsVariablesSesion.Instancia.getConn)
                End If
            End If
            Return _CuentaMadreMovimientoProv
        End Get
    End Property

    Public Shared ReadOnly Property CuentaMadreProveedor As cuenta
        Get
            If _CuentaMadreProveedor Is Nothing Then
                _CuentaMadreProveedor = New cuenta
                ' Same caching as above, using the CUENTA MADRE PROVEEDOR parameter with default
                ' 21100000, superuser access and the CONTABLE group.
                Dim CUENTA_MADRE_PROVEEDOR As String = parametro.GetValor("CUENTA MADRE PROVEEDOR", "21100000", "Cuenta madre de deuda con proveedores (Pasivo).", ClsEnumerados.Acceso.Superusuario, "CONTABLE")
                If IsNumeric(CUENTA_MADRE_PROVEEDOR) Then
                    _CuentaMadreProveedor.FillBycuenta(CInt(CUENTA_MADRE_PROVEEDOR), ClsVariablesSesion.Instancia.getConn)
                End If
            End If
            Return _CuentaMadreProveedor
        End Get
    End Property

    ''' <summary>
    ''' Reversing entries are gathered in this list until AnularOrdenPago posts them with
    ''' AsientoContable.
    ''' </summary>
    Public Property lstLibroDiario As List(Of libro_diario)
        Get
            If Me._lstLibroDiario Is Nothing Then
                Me._lstLibroDiario = New List(Of libro_diario)
            End If
            Return Me._lstLibroDiario
        End Get
        Set(ByVal value As List(Of libro_diario))
            Me._lstLibroDiario = value
        End Set
    End Property

    Public Property lstLibroDiarioSel As List(Of libro_diario)
        Get
            If Me._lstLibroDiarioSel Is Nothing Then
                Me._lstLibroDiarioSel = New List(Of libro_diario)
            End If
            Return Me._lstLibroDiarioSel
        End Get
        Set(ByVal value As List(Of libro_diario))
            Me._lstLibroDiarioSel = value
        End Set
    End Property

    Public Property lstLibroDiarioDisp As List(Of libro_diario)
        Get
            If Me._lstLibroDiarioDisp Is Nothing Then
                Me._lstLibroDiarioDisp = New List(Of libro_diario)
            End If
            Return Me._lstLibroDiarioDisp
        End Get
        Set(ByVal value As List(Of libro_diario))
            Me._lstLibroDiarioDisp = value
        End Set
    End Property

    Public Property lstPagoProv As List(Of pago_prov)
        Get
            If Me._lstPagoProv Is Nothing Then
                Me._lstPagoProv = New List(Of pago_prov)
            End If
            Return Me._lstPagoProv
        End Get
        Set(ByVal value As List(Of pago_prov))
            Me._lstPagoProv = value
        End Set
    End Property

    Public Property lstPagoProvProceso As List(Of pago_prov_proceso)
        Get
            If Me._lstPagoProvProceso Is Nothing Then
                Me._lstPagoProvProceso = New List(Of pago_prov_proceso)
            End If
            Return Me._lstPagoProvProceso
        End Get
        Set(ByVal value As List(Of pago_prov_proceso))
            Me._lstPagoProvProceso = value
        End Set
    End Property

    Public Property lstOrdenPagoRetencion As List(Of orden_pago_retencion)
        Get
            If Me._lstOrdenPagoRetencion Is Nothing Then
                Me._lstOrdenPagoRetencion = New List(Of orden_pago_retencion)
            End If
            Return Me._lstOrdenPagoRetencion
        End Get
        Set(ByVal value As List(Of orden_pago_retencion))
            Me._lstOrdenPagoRetencion = value
        End Set
    End Property

    ''' <summary>
    ''' Protected, so only this class and its subclasses reach it; it lazily creates its list like
    ''' the public ones.
    ''' </summary>
    Protected Property lstLDnuevos As List(Of libro_diario)
        Get
            If Me._lstLDnuevos Is Nothing Then
                Me._lstLDnuevos = New List(Of libro_diario)
            End If
            Return Me._lstLDnuevos
        End Get
        Set(ByVal value As List(Of libro_diario))
            Me._lstLDnuevos = value
        End Set
    End Property

End Class
