''' <summary>
''' Turns a purchase invoice (factura) into journal entries (libro_diario) and posts them with one
''' call to AsientoContableTodo, using the session's connection and transaction. There are three
''' entry points. CompraContable builds every entry inline. CompraContable_nueva hands each step to
''' the Asentar helpers in a single pass. CompraContableAzul runs the helpers once or twice,
''' splitting a conciliated invoice into a conciliated pass and a non-conciliated pass, and can also
''' post supplier instalments, petty-cash payments and foreign-currency debt. All helpers share
''' Shared fields: the current invoice, the last built entry in Diario and the entry list lstDiario,
''' which each entry point resets before building. After posting, cheque movements and excluded VAT
''' lines read the ids of the posted entries, so they run last.
''' </summary>
Public Class ClsCompraContable
    Inherits modEntities.ClsMain

    ''' <summary>
    ''' Working invoice for the current run. Each entry point overwrites it, and every Asentar
    ''' helper reads it instead of taking it as a parameter, so one posting run must finish before
    ''' another starts.
    ''' </summary>
    Private Shared _Factura As modEntities.factura
    ''' <summary>
    ''' Last entry built by a helper. PagoPorCajaChica clones it to build a matching counter entry,
    ''' and AsentarLinea clones it to build each order entry.
    ''' </summary>
    Private Shared _Diario As modEntities.libro_diario
    ''' <summary>
    ''' Account caches. They are filled on first read and never cleared by the entry points, so a
    ''' parameter changed later is not seen until the process restarts.
    ''' </summary>
    Private Shared _CuentaCompras As modEntities.cuenta
    Private Shared _CuentaCompraMaterial As modEntities.cuenta
    Private Shared _CuentaCompraManoObra As modEntities.cuenta
    Private Shared _OrdenPago As modEntities.orden_pago
    Private Shared _CuentaMadreProveedor As modEntities.cuenta
    Private Shared _lst_Moneda As List(Of modEntities.moneda)
    Private Shared _lstFormaPago As List(Of modEntities.forma_pago)
    ''' <summary>
    ''' Entries gathered in one run. Each entry point sets it to Nothing; the getter then returns a
    ''' new empty list, so entries never carry over from a previous run.
    ''' </summary>
    Private Shared _lstDiario As List(Of modEntities.libro_diario)

    Private Shared Property Factura As modEntities.factura
        Get
            ' Any read before an invoice is assigned returns an empty factura instead of Nothing.
            If _Factura Is Nothing Then _Factura = New modEntities.factura
            Return _Factura
        End Get
        Set(value As modEntities.factura)
            _Factura = value
        End Set
    End Property

    Private Shared Property Diario As modEntities.libro_diario
        Get
            ' Lazily created, so helpers can assign fields on Diario without a null check.
            If _Diario Is Nothing Then _Diario = New modEntities.libro_diario
            Return _Diario
        End Get
        Set(value As modEntities.libro_diario)
            _Diario = value
        End Set
    End Property

    Public Shared ReadOnly Property CuentaCompras As modEntities.cuenta
        Get
            ' On first read the account id comes from a system parameter, with a default id and a
            ' description. If the value is not numeric, or no loaded account has that id, the
            ' field keeps the empty new cuenta. Because the field is then no longer Nothing, the
            ' lookup is not tried again.
            If _CuentaCompras Is Nothing Then
                _CuentaCompras = New modEntities.cuenta()
                Dim v_CompraMat As String = modEntities.parametro.GetValor("CUENTA COMPRAS BIENES DE CAMBIO", "62200001", "Cuenta para compra de bienes de cambio")
                If IsNumeric(v_CompraMat) Then
                    Dim aux As modEntities.cuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = v_CompraMat)
                    If aux IsNot Nothing Then _CuentaCompras = aux
                End If
            End If
            Return _CuentaCompras
        End Get
    End Property

    Public Shared ReadOnly Property CuentaCompraManoObra As modEntities.cuenta
        Get
            If _CuentaCompraManoObra Is Nothing Then
                _CuentaCompraManoObra = New modEntities.cuenta
                ' Same lookup as CuentaCompras, with its own parameter. AsentarLinea debits this
                ' account for each labour order.
                Dim v_CompraMano As String = modEntities.parametro.GetValor("CUENTA COMPRAS MANO DE OBRA", "62100002", "Cuenta para compra de mano de obra (servicios)")
                If IsNumeric(v_CompraMano) Then
                    Dim aux As modEntities.cuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = v_CompraMano)
                    If aux IsNot Nothing Then _CuentaCompraManoObra = aux
                End If
            End If
            Return _CuentaCompraManoObra
        End Get
    End Property

    Public Shared ReadOnly Property CuentaCompraMaterial As modEntities.cuenta
        Get
            If _CuentaCompraMaterial Is Nothing Then
                _CuentaCompraMaterial = New modEntities.cuenta
                ' Same lookup as CuentaCompras, with its own parameter. AsentarLinea debits this
                ' account for each material order.
                Dim v_CompraMat As String = modEntities.parametro.GetValor("CUENTA COMPRAS MATERIALES", "62100001", "Cuenta para compra de materiales")
                If IsNumeric(v_CompraMat) Then
                    Dim aux As modEntities.cuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = v_CompraMat)
                    If aux IsNot Nothing Then _CuentaCompraMaterial = aux
                End If
            End If
            Return _CuentaCompraMaterial
        End Get
    End Property

    Public Shared Property OrdenPago As modEntities.orden_pago
        Get
            ' CompraContableAzul may assign Nothing here. The next read then returns an empty
            ' orden_pago, so PagoPorCajaChica and CompraYUsaMonedaExtranjera read its fields
            ' without a null check.
            If _OrdenPago Is Nothing Then _OrdenPago = New modEntities.orden_pago
            Return _OrdenPago
        End Get
        Set(value As modEntities.orden_pago)
            _OrdenPago = value
        End Set
    End Property

    Private Shared Property lstDiario As List(Of modEntities.libro_diario)
        Get
            If _lstDiario Is Nothing Then _lstDiario = New List(Of modEntities.libro_diario)
            Return _lstDiario
        End Get
        Set(value As List(Of modEntities.libro_diario))
            _lstDiario = value
        End Set
    End Property

    Public Shared Property lstFormaPago As List(Of modEntities.forma_pago)
        Get
            ' Assigning Nothing makes the next read return an empty list. CompraContableAzul then
            ' sees Count = 0 and posts no petty-cash payment.
            If _lstFormaPago Is Nothing Then _lstFormaPago = New List(Of modEntities.forma_pago)
            Return _lstFormaPago
        End Get
        Set(value As List(Of modEntities.forma_pago))
            _lstFormaPago = value
        End Set
    End Property

    Private Shared Property lst_Moneda As List(Of modEntities.moneda)
        Get
            ' If CompraContableAzul is given no currency list, this is empty and its loop posts no
            ' supplier credit at all.
            If _lst_Moneda Is Nothing Then _lst_Moneda = New List(Of modEntities.moneda)
            Return _lst_Moneda
        End Get
        Set(value As List(Of modEntities.moneda))
            _lst_Moneda = value
        End Set
    End Property

    Public Shared ReadOnly Property CuentaMadreProveedor As modEntities.cuenta
        Get
            If _CuentaMadreProveedor Is Nothing Then
                _CuentaMadreProveedor = New modEntities.cuenta
                ' This parameter is read with an access level and a group in addition to the
                ' default and description. The value is converted with CInt before matching
                ' account ids. AsentarProveedorVencimientos and PagoPorCajaChica choose their
                ' supplier accounts among this account's children.
                Dim v_CuentaMadre As String = modEntities.parametro.GetValor("CUENTA MADRE PROVEEDOR", "21100000", "Cuenta madre de deuda con proveedores (Pasivo).", modEntities.ClsEnumerados.Acceso.LECTURA, "CONTABLE")
                If IsNumeric(v_CuentaMadre) Then
                    Dim aux As modEntities.cuenta = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = CInt(v_CuentaMadre))
                    If aux IsNot Nothing Then _CuentaMadreProveedor = aux
                End If
            End If
            Return _CuentaMadreProveedor
        End Get
    End Property

    ''' <summary>
    ''' Builds all entries inline rather than through the helpers. Deleted lines are not skipped
    ''' here, unlike the later entry points. The order of work is: lines, then invoice taxes, then
    ''' the supplier total, then posting, then cheque linking.
    ''' </summary>
    Public Shared Sub CompraContable(ByVal unaFactura As modEntities.factura, M As modEntities.moneda, VariableSesion As modEntities.ClsVariablesSesion)

        modEntities.ClsVariablesSesion.Instancia = VariableSesion
        Factura = unaFactura
        lstDiario = Nothing
        Dim myDiario As New modEntities.libro_diario
        Dim CuentaId As Integer = 0
        ' Default debit account for every line. It is replaced only for expense-type, service and
        ' cheque lines.
        Dim Cuenta As Integer = 62200001
        Dim importe As Decimal = 0


        For Each li As modEntities.factura_linea In Factura.lst_FacturaLinea
            ' Net line amount. For example, a net unit price of 50 and a quantity of 3 give a
            ' debit of 150.
            importe = li.v_PrecioSinIva * li.cantidad
            ' Judging by the later credit entries built with the amount in the third position, the
            ' second constructor argument is the debit and the third is the credit.
            myDiario = New modEntities.libro_diario(Cuenta, importe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
            If li.gasto_tipo_id > 0 Then
                myDiario.cuenta_id = li.Gasto_tipo.cuenta_id
            ElseIf li.servicio_id > 0 Then
                myDiario.cuenta_id = li.Servicio.cuenta_id
            ElseIf li.Cheque_Movimiento.Cheque.id > 0 Then
                li.Cheque_Movimiento.LibroDiario = myDiario
                If li.Cheque_Movimiento.Cheque.pertenece = "PROPIO" Then
                    myDiario.cuenta_id = li.Cheque_Movimiento.Cheque.Banco_Sucursal_Cuenta.cuenta_id
                Else
                    ' Cheques not marked PROPIO go to the account of the first payment form whose
                    ' type is one of the two third-party cheque types. If no such form exists, the
                    ' line keeps the default account.
                    Dim forma_pago = modEntities.ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = "CHEQUE TERCERO" Or x.tipo = "E-CHEQ CHEQUE TERCERO")
                    If forma_pago IsNot Nothing Then myDiario.cuenta_id = forma_pago.cuenta_id
                End If
            End If
            lstDiario.Add(myDiario)
            ' Only conciliated invoices carry a VAT credit entry. Its account is chosen by the
            ' line's VAT rate.
            If Factura.conciliado Then
                CuentaId = modEntities.impuesto.getCuentaId("IVA", "CREDITO", li.iva)
                importe = li.v_montoIva
                ' IIf evaluates both result expressions. The line's own entity wins when it is
                ' positive; otherwise the invoice's entity is used.
                Dim entidad_id As Integer = IIf(li.entidad_id > 0, li.entidad_id, Factura.entidad_id)
                myDiario = New modEntities.libro_diario(CuentaId, importe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, entidad_id, M.id, Factura.v_real, Factura.nro_factura)
                lstDiario.Add(myDiario)
            End If
            If li.bonificacion <> 0 Then

                'PRIMERO ASIENTO LA BONIFICACION SIN TENER EN CUENTA EL IVA
                Dim BonificacionSinIVa As Decimal = li.v_BonificacionSinIva
                ' A discount is credited back to the purchase account. It is dated FechaHoy rather
                ' than the invoice date and is always flagged real.
                myDiario = New modEntities.libro_diario(Cuenta, 0, BonificacionSinIVa, Factura.conciliado, FechaHoy, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
                ' A zero discount amount adds no entry.
                If myDiario.v_Importe <> 0 Then lstDiario.Add(myDiario)

                'SI LA FACTURA ES CONCILIADA ASIENTO TAMBIEN LA BONIFICACION CON EL IVA QUE CORRESPONDE
                If Factura.conciliado Then
                    Dim entidad_id As Integer = IIf(li.entidad_id > 0, li.entidad_id, Factura.entidad_id)
                    myDiario = New modEntities.libro_diario(modEntities.impuesto.getCuentaId("IVA", "CREDITO", li.iva), 0, li.v_iva_bonificacion, Factura.conciliado, FechaHoy, Factura.proceso_id, entidad_id, M.id, True, Factura.nro_factura)
                    If myDiario.v_Importe <> 0 Then lstDiario.Add(myDiario)
                End If
            End If
        Next


        ' Rows marked "D" are skipped. Every other invoice tax is debited to the tax's own
        ' account.
        For Each fi In Factura.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
            importe = fi.importe
            CuentaId = fi.Impuesto.cuenta_id

            If fi.Impuesto.tipo = "DEBITO" Then
                ' DEBITO taxes are negated, so they post as a negative debit.
                importe = importe * -1
            End If
            ' Tax entries carry the session branch's entity, not the supplier's.
            myDiario = New modEntities.libro_diario(CuentaId, importe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            myDiario.comprobante = Factura.nro_factura
            lstDiario.Add(myDiario)
        Next
        'LE AGREGO EL TOTAL DE LA FACTURA CONCILIADA YA SEA FACTURA AL PROVEEDOR O PAGO DE IMPUESTOS
        CuentaId = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(M)).ToList().First().id
        importe = Factura.v_TotalFactura
        ' The invoice total is credited to the supplier account, with the invoice date as due
        ' date.
        myDiario = New modEntities.libro_diario(CuentaId, 0, importe, Factura.conciliado, FechaHoy, Factura.proceso_id, Factura.entidad_id, M.id, Factura.v_real)
        myDiario.comprobante = Factura.nro_factura
        myDiario.vencimiento = Factura.fecha

        lstDiario.Add(myDiario)

        modEntities.libro_diario.AsientoContableTodo(lstDiario, modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)
        ' Runs after AsientoContableTodo because it reads the id of the entry stored on each
        ' cheque movement during the line loop.
        For Each fl As modEntities.factura_linea In Factura.lst_FacturaLinea.Where(Function(l) l.Cheque_Movimiento.Cheque.id > 0).ToList
            fl.Cheque_Movimiento.libro_diario_id = fl.Cheque_Movimiento.LibroDiario.id
            fl.Cheque_Movimiento.InsertUpdate(modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)
        Next

    End Sub

#Region "NUEVA CONTABILIDAD APLICADA EN EL AÑO 2022 EN ADELANTE"
    ''' <summary>
    ''' Single-pass version built from the helpers. Deleted lines are skipped, VAT is added only for
    ''' conciliated invoices, and the counter entry is either the supplier credit or the payment
    ''' credits.
    ''' </summary>
    Public Shared Sub CompraContable_nueva(ByVal unaFactura As modEntities.factura, M As modEntities.moneda, VariableSesion As modEntities.ClsVariablesSesion)

        modEntities.ClsVariablesSesion.Instancia = VariableSesion
        Factura = unaFactura
        lstDiario = Nothing
        For Each li As modEntities.factura_linea In Factura.lst_FacturaLinea
            If li.EstadoFila <> "D" Then
                AsentarLinea(li, M)

                If Factura.conciliado Then
                    AsentarIva(li, M)
                End If
                ' AsentarBonificaciones is called only from here; CompraContableAzul never posts
                ' discounts separately.
                AsentarBonificaciones(li, M)
            End If
        Next

        AsentarFacturaImpuestos(M)

        If unaFactura.tipo_factura = "PAGO IMPUESTO" Then
            ' azul receives Not v_real. Since the helpers pass Not azul as the real flag, the
            ' entries end up flagged with the invoice's own v_real.
            AsentarFacturaTipoImpuesto(M, , Not Factura.v_real)
        Else
            ' Called without concilAzul, so AsentarProveedor credits v_TotalFactura to the
            ' supplier account that matches M.
            AsentarProveedor(M, , Not Factura.v_real)
        End If

        modEntities.libro_diario.AsientoContableTodo(lstDiario, modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)
        ' Must follow posting, for the same reason as in CompraContable.
        InsertarMovimientosCheques()
    End Sub

#End Region

#Region "Compra contable azul"
    ''' <summary>
    ''' Posts in one or two passes and returns the entries. With soloDevolverLineas, only line
    ''' entries are built and nothing is posted. cuentaProvId chooses a specific supplier account
    ''' instead of letting the code pick a child of the parent account.
    ''' </summary>
    Public Shared Function CompraContableAzul(ByVal unaFactura As modEntities.factura, M As modEntities.moneda, lstMonedas As List(Of modEntities.moneda), VariableSesion As modEntities.ClsVariablesSesion, Optional azul As Boolean = False, Optional Orden_Pago As modEntities.orden_pago = Nothing, Optional lst_FormaPago As List(Of modEntities.forma_pago) = Nothing, Optional ExcluirIva As Boolean = False, Optional soloDevolverLineas As Boolean = False, Optional cuentaProvId As Integer = 0) As List(Of modEntities.libro_diario)

        Dim cuentaProv As modEntities.cuenta = CuentaMadreProveedor
        ' If no account has that id, Find returns Nothing, and AsentarProveedorVencimientos then
        ' falls back to the children of the parent supplier account.
        If cuentaProvId > 0 Then cuentaProv = modEntities.ClsEnumerados.Instancia.Cuentas.Find(Function(c) c.id = cuentaProvId)

        modEntities.ClsVariablesSesion.Instancia = VariableSesion
        Factura = unaFactura
        ClsCompraContable.lst_Moneda = lstMonedas
        ClsCompraContable.OrdenPago = Orden_Pago
        ClsCompraContable.lstFormaPago = lst_FormaPago
        lstDiario = Nothing
        ' The process timestamp is used as the quotation date for every conversion in this run.
        Dim fecha As Date = Factura.Proceso.fechahora

        ' A conciliated invoice runs pass 1 (concilAzul True) and then pass 2 (False). A
        ' non-conciliated invoice jumps straight to 2, so it runs once with False. For example,
        ' conciliado = False gives c = 2, Next moves it to 3, and the loop ends after one pass.
        For c As Integer = 1 To 2
            If Not Factura.conciliado Then
                c = 2
            End If
            For Each li As modEntities.factura_linea In Factura.lst_FacturaLinea

                ' Deleted lines are not filtered here. Each pass posts that pass's share of every
                ' line.
                AsentarLinea(li, M, c = 1, fecha)
                If Not soloDevolverLineas Then
                    ' VAT and luxury tax are posted only in the conciliated pass, because only
                    ' that share of the subtotal has them removed.
                    If c = 1 Then
                        AsentarIva(li, M, c = 1, ExcluirIva, fecha)
                        AsentarSuntuario(li, M, c = 1, ExcluirIva, fecha)
                    End If

                End If
            Next
            If Not soloDevolverLineas Then
                If c = 1 Then
                    AsentarFacturaImpuestos(M, True, c = 1, ExcluirIva, fecha)
                End If

                ' When M.id is 1, every currency in the list gets its own supplier credit.
                ' Otherwise only M itself does. For example, M.id = 1 with three currencies on a
                ' conciliated invoice gives six calls over both passes.
                For Each mon In lst_Moneda.Where(Function(mo) mo.id = M.id Or M.id = 1).ToList
                    AsentarProveedorVencimientos(M, c = 1, azul, mon, cuentaProv, fecha)
                    ' The petty-cash payment runs only when payment forms were passed in. It
                    ' clears the supplier credit just posted for the same currency.
                    If lstFormaPago.Count > 0 Then
                        PagoPorCajaChica(M, c = 1, mon, fecha)
                    End If
                Next
            End If
        Next
        If Not soloDevolverLineas Then
            'ESTA ES LA ULTIMA PARTE DEL PROCESO CONTABLE DE NUEVA FORMA IMPLEMENTADA, 
            'AQUI SE ASIENTA LA DEUDA REAL SI LA HUBIERE CON EL PROVEEDOR PARA DESPUES LIMPIAR ESA DEUDA CUANDO SE
            'REALICE EL PAGO CON ESA MISMA MONEDA EN LA CUENTA PROVEEDOR
            AsentarDeudaReal(M, fecha)

            modEntities.libro_diario.AsientoContableTodo(lstDiario, modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)
            InsertarMovimientosCheques()
            ' Runs after posting because each exclusion line stores the posted entry's id.
            ExcluirLibroIva(lstDiario)
        End If

        ' With soloDevolverLineas, the list holds only line entries and none of them has been
        ' posted.
        Return lstDiario
    End Function

    ''' <summary>
    ''' Builds the debit entry for one invoice line and picks its account from the line's product,
    ''' expense type, service or cheque. For order lines in a two-pass run, it replaces that entry
    ''' with one entry per material and labour order. Without concilAzul, the amount follows the
    ''' invoice's conciliated flag; with it, it follows the pass.
    ''' </summary>
    Private Shared Sub AsentarLinea(ByVal fl As modEntities.factura_linea, M As modEntities.moneda,
                                    Optional ByVal concilAzul As Boolean? = Nothing,
                             Optional ByVal fechaCotizacion As Date = Nothing)
        Dim importe As Decimal = 0
        Dim conciliado As Boolean
        ' Single-pass mode: a conciliated invoice uses the net unit price, and otherwise the gross
        ' price is taken times the quantity.
        If concilAzul Is Nothing Then
            If Factura.conciliado Then
                importe = fl.v_PrecioSinIva * fl.cantidad
            Else
                importe = fl.precio * fl.cantidad
            End If
            conciliado = Factura.conciliado
        Else
            ' An unset Date parameter equals Nothing, meaning no quotation date was given.
            If fechaCotizacion = Nothing Then
                ' When M.id is 1 the Peso-named members are used; otherwise the subtotal is taken
                ' in M. Both branches of IIf are evaluated.
                importe = IIf(M.id = 1, fl.v_Subtotal(concilAzul), fl.v_Subtotal(M, concilAzul))
                ' In the conciliated pass, VAT and luxury tax are taken out of the subtotal,
                ' because AsentarIva and AsentarSuntuario post them separately.
                If concilAzul Then importe -= IIf(M.id = 1, fl.v_montoIvaPeso + fl.v_montoSuntuarioPeso, fl.v_montoIva(M) + fl.v_montoSuntuario(M))
            Else
                ' The quotation date only changes the M.id = 1 branch; other currencies still use
                ' the undated members.
                importe = IIf(M.id = 1, fl.v_SubtotalCotizadoAFecha(concilAzul, fechaCotizacion), fl.v_Subtotal(M, concilAzul))
                If concilAzul Then importe -= IIf(M.id = 1, fl.v_montoIvaPesoCotizadoAFecha(fechaCotizacion) + fl.v_montoSuntuarioPesoCotizadoAFecha(fechaCotizacion), fl.v_montoIva(M) + fl.v_montoSuntuario(M))
            End If
            conciliado = concilAzul
        End If
        ' The purchase account is the default. The branches below may replace it.
        Diario = New modEntities.libro_diario(CuentaCompras.id, importe, 0, conciliado, Factura.fecha, Factura.proceso_id,
                                              Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
        ' This date value means no due date was set, so the entry keeps the default from its
        ' constructor.
        If fl.vencimiento <> "1900-01-01 00:00:00" Then
            Diario.vencimiento = fl.vencimiento
        End If
        If fl.entidad_id > 0 Then
            Diario.entidad_id = fl.entidad_id
        End If
        ' The first matching kind wins: product rubro, then expense type (which also sets the
        ' branch), then service, then cheque.
        If fl.producto_id > 0 Then
            Diario.cuenta_id = fl.Producto.Rubro.cuenta_id
        ElseIf fl.gasto_tipo_id > 0 Then
            Diario.cuenta_id = fl.Gasto_tipo.cuenta_id
            If fl.sucursal_id > 0 Then
                Diario.sucursal_id = fl.sucursal_id
            End If
        ElseIf fl.servicio_id > 0 Then
            Diario.cuenta_id = fl.Servicio.cuenta_id
        ElseIf fl.Cheque_Movimiento.Cheque.id > 0 Then
            ' A movement is bound only while its stored entry has a zero amount. In a two-pass
            ' run, the first pass's entry keeps the binding, and later entries for that line keep
            ' the purchase account.
            If fl.Cheque_Movimiento.LibroDiario.v_Importe = 0 Then

                fl.Cheque_Movimiento.LibroDiario = Diario
                If fl.Cheque_Movimiento.Cheque.pertenece = "PROPIO" Then
                    Diario.cuenta_id = fl.Cheque_Movimiento.Cheque.Banco_Sucursal_Cuenta.cuenta_id
                Else
                    Dim forma_pago = modEntities.ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = "CHEQUE TERCERO" Or x.tipo = "E-CHEQ CHEQUE TERCERO")
                    If forma_pago IsNot Nothing Then Diario.cuenta_id = forma_pago.cuenta_id
                End If
            End If
        End If

        ' In the two-pass posting, with an order linked to a real invoice, the line entry itself is
        ' never added. It only serves as the template cloned for each material and labour entry
        ' below. The Else branch adds it when there is no order, the invoice is not real, or the
        ' posting is single-pass.
        If fl.orden_id > 0 And Factura.v_real And concilAzul IsNot Nothing Then
            'SE ASIENTA EN LINEAS LA PARTE CONTABLE DE LAS ORDENES
            'YA SE PUEDE CONTROLAR LA GANANCIA DE TRABAJOS DESDE EL ASIENTO CONTABLE
            'NORMAL ES QUE LA ORDEN SI SE VA CON 0 GANANCIA CUANDO SE PUEDE COMPRAR EN MONEDA EXTRANJERA
            'O DIRECTAMENTE LA INTEGRACION CON ORDENES NO TENGA ESE TRABAJO PRECARGADO CON LA GANANCIA
            'EN ESTE CASO LO PODEMOS HACER DE LA MANERA DE AGREGAR UNA LINEA CON MANO DE OBRA (SERVICIO) EN INTEGRACION
            'DE ESA FACTURA EN LA CUENTA DE MANO DE OBRA LO ASIENTA CON LA GANANCIA SIN TENER EN CUENTA EL COSTO DE LAS ORDENES
            'LA GANANCIA ES UN MISMO CONCEPTO, SI DECIDIMOS ASIENTARLA POR ORDENES, TAMBIEN DEBEN ESTAR ASENTADOS LOS COSTOS

            Dim neto As Decimal = 0
            ' This ends up true only in the pass whose concilAzul equals the invoice's conciliado
            ' flag. A conciliated invoice posts its orders in pass 1, and a non-conciliated one in
            ' its only pass, so orders are never posted twice.
            Dim debeConAzul As Boolean = Factura.conciliado
            If concilAzul Is Nothing Then
                debeConAzul = Nothing
            Else
                debeConAzul = (debeConAzul = concilAzul.Value)
            End If
            If debeConAzul Then
                ' When M.id is 1, every material order qualifies; otherwise only those priced in a
                ' currency with M's base do.
                For Each olm In fl.lst_Factura_Linea_Orden.FindAll(Function(x) x.orden_material_id > 0 And (M.id = 1 Or x.Orden_material.Material.Moneda.TienenMismaBase(M)))
                    ' The clone inherits the line entry's date, process, invoice number and real
                    ' flag. Only the account, amounts and entity change.
                    Dim libro_diario = Diario.Clone
                    libro_diario.cuenta_id = CuentaCompraMaterial.id
                    '31-005-2023 AGREGO LA COMPRA DE LOS MATERIALES EN LA CUENTA DE MATERIALES (ESTO SOLO SI LA FACTURA ES A LA MISMA BASE QUE LA MONEDA QUE
                    'LA EMPRESA ELIGIO PARA TRABAJAR EN ESE PERIODO.
                    neto = IIf(M.TienenMismaBase(olm.Orden_material.Material.Moneda), olm.Orden_material.cantidad, olm.Orden_material.Material.Moneda.Cotizar(olm.Orden_material.cantidad))
                    ' Removes the tax already included in the amount. For example, 121 at 21 % VAT
                    ' and no luxury tax gives 121 - 121*21/121 = 100.
                    If concilAzul Then
                        neto -= ((neto * (fl.iva + fl.suntuario)) / (100 + fl.iva + fl.suntuario))
                    End If
                    ' neto is the material's cantidad, or that value converted with Cotizar when
                    ' the material's currency has a different base from M.
                    libro_diario.debe = neto
                    libro_diario.haber = 0
                    Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
                    libro_diario.entidad_id = entidad_id
                    ' Orders that net to zero add no entry.
                    If libro_diario.v_Importe <> 0 Then
                        lstDiario.Add(libro_diario)
                    End If
                Next
                ' Same steps as the materials loop, using the labour order's cost and the labour
                ' account.
                For Each olm In fl.lst_Factura_Linea_Orden.FindAll(Function(x) x.orden_trabajo_id > 0 And (M.id = 1 Or x.Orden_trabajo.Trabajo_precio.Moneda.TienenMismaBase(M)))
                    Dim libro_diario = Diario.Clone
                    libro_diario.cuenta_id = CuentaCompraManoObra.id
                    '31-005-2023 AGREGO LA COMPRA DEL SERVICIO EN LA CUENTA DE MANO DE OBRA (ESTO SOLO SI LA FACTURA ES A LA MISMA BASE QUE LA MONEDA QUE
                    'LA EMPRESA ELIGIO PARA TRABAJAR EN ESE PERIODO.
                    neto = IIf(M.TienenMismaBase(olm.Orden_trabajo.Trabajo_precio.Moneda), olm.Orden_trabajo.vCosto, olm.Orden_trabajo.Trabajo_precio.Moneda.Cotizar(olm.Orden_trabajo.vCosto))
                    ' Same tax removal as for materials. For example, 110 at 10 % VAT gives 100.
                    If concilAzul Then
                        neto -= ((neto * (fl.iva + fl.suntuario)) / (100 + fl.iva + fl.suntuario))
                    End If
                    libro_diario.debe = neto
                    libro_diario.haber = 0
                    Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
                    libro_diario.entidad_id = entidad_id
                    If libro_diario.v_Importe <> 0 Then
                        lstDiario.Add(libro_diario)
                    End If
                Next
            End If
        Else
            ' Single-pass mode, lines without an order, or invoices that are not real: the line
            ' entry itself is added if its amount is not zero.
            If Diario.v_Importe <> 0 Then
                lstDiario.Add(Diario)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Debits the line's VAT to the VAT-credit account for its rate. The conciliated flag comes
    ''' from the invoice, not the pass, and the entry is added even when its amount is zero.
    ''' </summary>
    Private Shared Sub AsentarIva(ByVal fl As modEntities.factura_linea, M As modEntities.moneda,
                                  Optional ByVal concilAzul As Boolean? = Nothing, Optional ExcluirIva As Boolean = False,
                                  Optional ByVal fechaCotizacion As Date = Nothing)
        ' A line with a zero VAT rate still gets an entry, posted to the account for rate 21.
        Dim cuentaId As Integer = modEntities.impuesto.getCuentaId("IVA", "CREDITO", IIf(fl.iva = 0, 21, fl.iva))
        Dim IvaPeso As Decimal = 0
        If concilAzul Is Nothing Then
            If fechaCotizacion = Nothing Then
                ' Without concilAzul the amount is always the Peso-named value, whatever M is.
                IvaPeso = fl.v_montoIvaPeso
            Else
                '765764
                IvaPeso = fl.v_montoIvaPesoCotizadoAFecha(fechaCotizacion)
            End If
        Else
            If fechaCotizacion = Nothing Then
                ' When M.id is 1 the Peso-named value is used; otherwise the VAT in M. The
                ' quotation date only affects the M.id = 1 branch.
                IvaPeso = IIf(M.id = 1, fl.v_montoIvaPeso, fl.v_montoIva(M))
            Else
                '765764
                IvaPeso = IIf(M.id = 1, fl.v_montoIvaPesoCotizadoAFecha(fechaCotizacion), fl.v_montoIva(M))
            End If
        End If
        ' The line's own entity wins when it is positive.
        Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
        Diario = New modEntities.libro_diario(cuentaId, IvaPeso, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, entidad_id, M.id, Factura.v_real, Factura.nro_factura)
        lstDiario.Add(Diario)
        ' Setting the flag after Add still marks the listed entry, because the list holds the same
        ' object. ExcluirLibroIva later picks it up.
        If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True
    End Sub
    Private Shared Sub AsentarSuntuario(ByVal fl As modEntities.factura_linea, M As modEntities.moneda,
                                        Optional ByVal concilAzul As Boolean? = Nothing, Optional ExcluirIva As Boolean = False,
                                        Optional ByVal fechaCotizacion As Date = Nothing)
        ' A line with a zero luxury-tax rate posts nothing.
        If fl.suntuario <> 0 Then
            Dim cuentaId As Integer = modEntities.impuesto.getCuentaId("SUNTUARIO", "CREDITO", fl.suntuario)
            Dim Suntuario As Decimal = 0
            If concilAzul Is Nothing Then
                If fechaCotizacion = Nothing Then
                    ' Amount selection mirrors AsentarIva: Peso-named values without concilAzul;
                    ' with it, the Peso-named value for M.id = 1 and the M value otherwise.
                    Suntuario = fl.v_montoSuntuarioPeso
                Else
                    Suntuario = fl.v_montoSuntuarioPesoCotizadoAFecha(fechaCotizacion)
                End If
            Else
                If fechaCotizacion = Nothing Then
                    Suntuario = IIf(M.id = 1, fl.v_montoSuntuarioPeso, fl.v_montoSuntuario(M))
                Else
                    '765764
                    Suntuario = IIf(M.id = 1, fl.v_montoSuntuarioPesoCotizadoAFecha(fechaCotizacion), fl.v_montoSuntuario(M))
                End If
            End If
            ' Unlike the VAT entry, this one always carries the invoice's entity and copies the
            ' line's due date.
            Diario = New modEntities.libro_diario(cuentaId, Suntuario, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
            If fl.vencimiento <> "1900-01-01 00:00:00" Then
                Diario.vencimiento = fl.vencimiento
            End If
            If Diario.v_Importe <> 0 Then
                lstDiario.Add(Diario)
            End If
            ' If the entry was skipped for being zero, the flag is set on an object that is not in
            ' the list, so it has no effect.
            If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True
        End If
    End Sub
    ''' <summary>
    ''' Credits a line discount back to the purchase account and, for conciliated invoices, credits
    ''' the VAT on that discount. Both entries are flagged real.
    ''' </summary>
    Private Shared Sub AsentarBonificaciones(ByVal fl As modEntities.factura_linea, M As modEntities.moneda, Optional ExcluirIva As Boolean = False)
        If fl.bonificacion <> 0 Then

            'PRIMERO ASIENTO LA BONIFICACION SIN TENER EN CUENTA EL IVA
            Dim BonificacionSinIVa As Decimal = fl.v_BonificacionSinIva
            ' Net discount without VAT; the VAT part is credited separately below.
            Diario = New modEntities.libro_diario(CuentaCompras.id, 0, BonificacionSinIVa, Factura.conciliado, Factura.fecha, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
            If fl.vencimiento <> "1900-01-01 00:00:00" Then
                Diario.vencimiento = fl.vencimiento
            End If
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)

            'SI LA FACTURA ES CONCILIADA ASIENTO TAMBIEN LA BONIFICACION CON EL IVA QUE CORRESPONDE
            If Factura.conciliado Then
                Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
                ' VAT-credit account for the line's rate, credited by the discount's VAT.
                Diario = New modEntities.libro_diario(modEntities.impuesto.getCuentaId("IVA", "CREDITO", fl.iva), 0, fl.v_iva_bonificacion, Factura.conciliado, Factura.fecha, Factura.proceso_id, entidad_id, M.id, True, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
                If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Debits each non-deleted invoice tax to its own account, only when M shares a base with
    ''' currency 1. With concilAzul set and M.id not 1, the tax amount is converted with
    ''' CotizarDePeso, or with the dated variant.
    ''' </summary>
    Private Shared Sub AsentarFacturaImpuestos(M As modEntities.moneda, Optional AsentarProveedor As Boolean = False, Optional concilAzul As Boolean? = Nothing, Optional ExcluirIva As Boolean = False, Optional ByVal fechaCotizacion As Date = Nothing)
        ' For any other M base, no invoice tax is posted.
        If M.TienenMismaBase(New modEntities.moneda(1)) Then
            For Each fi In Factura.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
                Dim Cuenta As Integer = fi.Impuesto.cuenta_id
                Dim importe As Decimal = 0
                If concilAzul Is Nothing Then
                    importe = fi.importe
                Else
                    If fechaCotizacion = Nothing Then
                        importe = IIf(M.id = 1, fi.importe, M.CotizarDePeso(fi.importe))
                    Else
                        importe = IIf(M.id = 1, fi.importe, M.CotizarDePesoAFecha(fi.importe, fechaCotizacion))
                    End If
                End If

                ' DEBITO taxes become negative debits, as in CompraContable.
                If fi.Impuesto.tipo = "DEBITO" Then
                    importe = importe * -1
                End If
                ' The entry carries the session branch's entity.
                Diario = New modEntities.libro_diario(Cuenta, importe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
                ' The flag is set even on a zero entry that was not added, with no effect in that
                ' case.
                If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Credits the invoice total to a supplier account under parent 21100000. With concilAzul set,
    ''' the account follows monedaDeuda, and the amount is that currency's share of the total,
    ''' converted with Cotizar and then CotizarDePeso into M.
    ''' </summary>
    Private Shared Sub AsentarProveedor(M As modEntities.moneda, Optional concilAzul As Boolean? = Nothing, Optional azul As Boolean = False, Optional monedaDeuda As modEntities.moneda = Nothing, Optional pd As modEntities.pago_detalle = Nothing)
        ' First throws if no account under the parent shares M's base.
        Dim Cuenta_Id As Integer = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(M)).ToList().First().id
        Dim importe As Decimal = 0
        ' Due date: the invoice due date, or the invoice date when the due date holds the unset
        ' value.
        Dim vencimiento As Date = IIf(Factura.vencimiento = "1900-01-01 00:00:00", Factura.fecha, Factura.vencimiento)
        If concilAzul Is Nothing Then
            importe = Factura.v_TotalFactura
        Else
            Cuenta_Id = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(monedaDeuda)).ToList().First().id
            ' Only reached with concilAzul set; monedaDeuda must then be given.
            importe = M.CotizarDePeso(monedaDeuda.Cotizar(Factura.v_TotalFactura(monedaDeuda, concilAzul)))
        End If

        ' The real flag is Not azul.
        Diario = New modEntities.libro_diario(Cuenta_Id, 0, importe, Factura.conciliado,
                              vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura)
        ' With an instalment, the entry records its number and the count of instalments whose
        ' cuota is positive.
        If pd IsNot Nothing Then
            Diario.cuota = pd.cuota
            Diario.cuotas = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
        End If
        If Diario.v_Importe <> 0 Then
            lstDiario.Add(Diario)
        End If

    End Sub
    ''' <summary>
    ''' For invoices of type PAGO IMPUESTO, each payment is credited to its payment form's account
    ''' for the payment amount, with no currency conversion, instead of crediting a supplier.
    ''' </summary>
    Private Shared Sub AsentarFacturaTipoImpuesto(M As modEntities.moneda, Optional concilAzul As Boolean? = Nothing, Optional azul As Boolean = False, Optional monedaDeuda As modEntities.moneda = Nothing, Optional pd As modEntities.pago_detalle = Nothing)
        Dim Cuenta_Id As Integer
        Dim importe As Decimal = 0
        Dim vencimiento As Date = IIf(Factura.vencimiento = "1900-01-01 00:00:00", Factura.fecha, Factura.vencimiento)
        ' An invoice with no payments posts no counter entry here.
        For Each fp In Factura.lst_Pago
            Cuenta_Id = fp.Forma_pago.cuenta_id
            importe = fp.importe
            Diario = New modEntities.libro_diario(Cuenta_Id, 0, importe, Factura.conciliado,
                                  vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura)
            If pd IsNot Nothing Then
                Diario.cuota = pd.cuota
                Diario.cuotas = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
            End If
            If Diario.v_Importe <> 0 Then
                lstDiario.Add(Diario)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Credits the supplier for one debt currency. With azul, or when there are no instalments,
    ''' this is a single entry. Otherwise there is one entry per instalment paid in a currency with
    ''' the debt's base, each dated with its own due date.
    ''' </summary>
    Private Shared Sub AsentarProveedorVencimientos(ByVal M As modEntities.moneda, Optional ByVal concilAzul As Boolean? = Nothing, Optional ByVal azul As Boolean = False, Optional monedaDeuda As modEntities.moneda = Nothing, Optional ByVal cuentaProv As modEntities.cuenta = Nothing,
                                        Optional ByVal fechaCotizacion As Date = Nothing)
        Dim importe As Decimal = 0
        Dim vencimiento As Date = IIf(Factura.vencimiento = "1900-01-01 00:00:00", Factura.fecha, Factura.vencimiento)
        Dim conciliado As Boolean
        ' Without concilAzul, the whole total is used and the debt currency becomes M.
        If concilAzul Is Nothing Then
            If fechaCotizacion = Nothing Then
                importe = Factura.v_TotalFactura
            Else
                '765764
                importe = Factura.vTotalFacturaAFecha(fechaCotizacion)
            End If
            conciliado = Factura.conciliado
            monedaDeuda = M
        Else
            If fechaCotizacion = Nothing Then
                ' With concilAzul, the debt currency's share for that pass is converted with
                ' Cotizar and then CotizarDePeso into M. With a quotation date, both steps use
                ' that date.
                importe = M.CotizarDePeso(monedaDeuda.Cotizar(Factura.v_TotalFactura(monedaDeuda, concilAzul)))
            Else
                '765764
                importe = M.CotizarDePesoAFecha(monedaDeuda.CotizarAFecha(Factura.v_TotalFactura(monedaDeuda, concilAzul), fechaCotizacion), fechaCotizacion)
            End If
            conciliado = concilAzul
        End If

        Dim Cuenta_Id As Integer = 0
        Dim cuentas As List(Of modEntities.cuenta) = Nothing

        ' With no specific account, or with the parent account itself, the first imputable child
        ' of the parent whose currency shares the debt's base is used. A specific account is used
        ' as given.
        If cuentaProv Is Nothing OrElse cuentaProv.id = CuentaMadreProveedor.id Then
            cuentas = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreProveedor.id AndAlso
                                                                                    c.Moneda.TienenMismaBase(monedaDeuda) AndAlso c.imputable = "S").ToList()
            If Not cuentas Is Nothing AndAlso cuentas.Count > 0 Then
                Cuenta_Id = cuentas.First.id
            End If
        Else
            Cuenta_Id = cuentaProv.id
        End If

        ' The message shows the given account's id, or the parent's id when none was given.
        If Cuenta_Id = 0 Then Throw New Exception("No se encontró la cuenta de Proveedor " & If(cuentaProv, CuentaMadreProveedor).id)

        'SI ES UNA PUSO VENCIMIENTO CON PD O PAGO DETALLE ENTONCES DEBE ASENTAR CADA VENCIMIENTO
        'EL PAGO DETALLE LO UTILIZA EL INGRESO DE FACTURAS PARA INCLUIR PAGOS EN CUOTAS
        'SIN NECESIDAD DE INDICAR UN PAGO SOBRE LA FACTURA
        '¿QUE PASA CON LAS FECHAS DE CONDICIONES DE PAGO?

        If azul Then 'ASIENTO CUANDO FUE CON AZUL
            ' The real flag is Not azul, so this entry is flagged not real.
            Diario = New modEntities.libro_diario(Cuenta_Id, 0, importe, conciliado,
                                                  vencimiento, Factura.proceso_id, Factura.entidad_id, M.id,
                                                  Not azul, Factura.nro_factura)
            If Diario.v_Importe <> 0 Then
                lstDiario.Add(Diario)
            End If
        Else
            If Factura.lst_PagoDetalle.Count > 0 Then
                ' Instalments are posted only in the pass matching the invoice's conciliado flag,
                ' and only for a non-zero share. Otherwise the pass posts no supplier credit at
                ' all.
                If concilAzul = Factura.conciliado And importe <> 0 Then
                    ' Takes only instalments paid in the debt's currency base.
                    For Each pd In Factura.lst_PagoDetalle.Where(Function(det) det.Forma_pago.Moneda.TienenMismaBase(monedaDeuda)).ToList
                        ' An instalment paid in a currency with M's base keeps its own amount;
                        ' others are converted through the debt currency.
                        If M.TienenMismaBase(pd.Forma_pago.Moneda) Then
                            importe = pd.importe
                        Else
                            If fechaCotizacion = Nothing Then
                                importe = M.CotizarDePeso(monedaDeuda.Cotizar(pd.importe))
                            Else
                                '765764
                                importe = M.CotizarDePesoAFecha(monedaDeuda.CotizarAFecha(pd.importe, fechaCotizacion), fechaCotizacion)
                            End If

                        End If
                        ' The instalment count counts only entries whose cuota is positive.
                        Dim cuotas = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
                        Diario = New modEntities.libro_diario(Cuenta_Id, 0, importe, conciliado,
                                              pd.vencimiento, Factura.proceso_id, Factura.entidad_id, M.id,
                                              Not azul, Factura.nro_factura, pd.cuota, cuotas)
                        If Diario.v_Importe <> 0 Then
                            lstDiario.Add(Diario)
                        End If
                    Next
                End If
            Else 'CUANDO NO HAY DETALLE DE CUOTA ASIENTO EL DIARIO DE ACUERDO A LO INDICADO
                ' Without instalments, one credit is posted with the invoice due date.
                Diario = New modEntities.libro_diario(Cuenta_Id, 0, importe, conciliado,
                                                       vencimiento, Factura.proceso_id, Factura.entidad_id, M.id,
                                                       Not azul, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then
                    lstDiario.Add(Diario)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes each cheque movement with the id of the entry bound to it in AsentarLinea. It must
    ''' run after AsientoContableTodo.
    ''' </summary>
    Private Shared Sub InsertarMovimientosCheques()
        For Each fl As modEntities.factura_linea In Factura.lst_FacturaLinea.Where(Function(l) l.Cheque_Movimiento.Cheque.id > 0).ToList
            fl.Cheque_Movimiento.libro_diario_id = fl.Cheque_Movimiento.LibroDiario.id
            fl.Cheque_Movimiento.InsertUpdate(modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)
        Next
    End Sub

    ''' <summary>
    ''' For entries flagged for VAT exclusion, this finds or creates the VAT book for the current
    ''' period and inserts one exclusion line and one log record per entry, all in the session
    ''' transaction.
    ''' </summary>
    Private Shared Sub ExcluirLibroIva(ByVal lstDiario As List(Of modEntities.libro_diario))
        ' Nothing is written unless at least one listed entry is flagged.
        If lstDiario.Exists(Function(x) x.Libro_Iva_Linea.excluir = True) Then
            Dim myDate As Date = modEntities.ClsMain.FechaHora
            Dim li As New modEntities.libro_iva()
            ' The period is taken from the current server date, not the invoice date.
            li.FillByPeriodo(modEntities.ClsVariablesSesion.Instancia.getConn, myDate)
            ' An id of 0 means no book exists for the period, so one is inserted for the session's
            ' company.
            If li.id = 0 Then
                li.empresa_id = modEntities.ClsVariablesSesion.Instancia.Empresa.id
                li.Insert(modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)
            End If

            For Each dia In lstDiario.FindAll(Function(x) x.Libro_Iva_Linea.excluir = True)
                With dia.Libro_Iva_Linea
                    .fechahora = myDate
                    .usuario_id = modEntities.ClsVariablesSesion.Instancia.Usuario.id
                    ' The posted entry's id, valid only because posting has already run.
                    .libro_diario_id = dia.id
                    .libro_iva_id = li.id

                    .Insert(modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)
                    ' The log text names the invoice and the user, and the record points at the
                    ' excluded entry.
                    Dim aux As String = "EXCLUIR IVA COMPRA de " & Factura.v_PrefijoTipoNro & ". Usuario: " & modEntities.ClsVariablesSesion.Instancia.Usuario.AyN
                    Dim log As New modEntities.log("EXCLUIR IVA COMPRA", "libro_iva_linea", dia.Libro_Iva_Linea.libro_diario_id, aux)
                    log.Insert(modEntities.ClsVariablesSesion.Instancia.getConn, modEntities.ClsVariablesSesion.Instancia.getTrn)

                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each extra amount on the invoice, this posts a debit to the account described as MONEDA
    ''' EXTRANJERA and an equal credit to the supplier account for the extra amount's currency.
    ''' There is one pair per instalment, or one pair when there are none. Each pair is
    ''' non-conciliated and real.
    ''' </summary>
    Private Shared Sub AsentarDeudaReal(M As modEntities.moneda, Optional ByVal fechaCotizacion As Date = Nothing)
        ' Matches by description, ignoring case. First throws if no account has it.
        Dim cuenta_id As Integer = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.descripcion.ToUpper = "MONEDA EXTRANJERA").ToList().First.id
        Dim vencimiento As Date = IIf(Factura.vencimiento = "1900-01-01 00:00:00", Factura.fecha, Factura.vencimiento)
        ' When M.id is 1 every extra amount is included; otherwise only those in M.
        For Each fex In Factura.lst_FacturaExtra.Where(Function(fe) fe.moneda_id = M.id Or M.id = 1).ToList

            Dim monto As Decimal = 0


            If Factura.lst_PagoDetalle.Count > 0 Then
                ' When M.id is 1 every instalment is included; otherwise only instalments paid in
                ' a currency with the extra's base.
                For Each pd In Factura.lst_PagoDetalle.Where(Function(det) det.Forma_pago.Moneda.TienenMismaBase(fex.Moneda) Or M.id = 1).ToList
                    ' Conversion follows the same rule as in AsentarProveedorVencimientos, going
                    ' through the extra's currency.
                    If M.TienenMismaBase(pd.Forma_pago.Moneda) Then
                        monto = pd.importe
                    Else
                        If fechaCotizacion = Nothing Then
                            monto = M.CotizarDePeso(fex.Moneda.Cotizar(pd.importe))
                        Else
                            '765764
                            monto = M.CotizarDePesoAFecha(fex.Moneda.CotizarAFecha(pd.importe, fechaCotizacion), fechaCotizacion)
                        End If

                    End If
                    Dim cuotas = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
                    ' The debit and credit carry the same amount, instalment and due date, so the
                    ' pair always balances.
                    Diario = New modEntities.libro_diario(cuenta_id, monto, 0, False,
                                  pd.vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura, pd.cuota, cuotas)
                    If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
                    ' First throws if no supplier account under parent 21100000 shares the extra's
                    ' base.
                    Dim cta As Integer = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(fex.Moneda)).ToList().First().id
                    Diario = New modEntities.libro_diario(cta, 0, monto, False, pd.vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura, pd.cuota, cuotas)
                    If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
                Next
            Else
                If fechaCotizacion = Nothing Then
                    ' Without instalments, the extra's Peso-named amount is converted into M.
                    monto = M.CotizarDePeso(fex.v_ImportePeso)
                Else
                    '765764
                    monto = M.CotizarDePesoAFecha(fex.v_ImportePesoAFecha(fechaCotizacion), fechaCotizacion)
                End If

                ' The same balanced pair, dated with the invoice due date.
                Diario = New modEntities.libro_diario(cuenta_id, monto, 0, False, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
                Dim cta As Integer = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(fex.Moneda)).ToList().First().id
                Diario = New modEntities.libro_diario(cta, 0, monto, False, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pays the supplier from the first payment form passed in. It debits the supplier account for
    ''' the pass's share and credits the same amount to the payment form's account. When M.id is 1
    ''' and that form's currency differs from the debt's base, it first adds the currency-purchase
    ''' entries.
    ''' </summary>
    Private Shared Sub PagoPorCajaChica(M As modEntities.moneda, Optional concilAzul As Boolean? = Nothing, Optional ByVal monedaDeuda As modEntities.moneda = Nothing,
                                        Optional ByVal fechaCotizacion As Date = Nothing)
        ' This lookup runs even when concilAzul is set and the result is then replaced. First
        ' throws if no imputable child shares M's base.
        Dim Cuenta_Id As Integer = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreProveedor.id And c.Moneda.TienenMismaBase(M) AndAlso c.imputable = "S").ToList().First().id
        Dim importe As Decimal = 0
        Dim conciliado As Boolean
        Dim vencimiento As Date = IIf(Factura.vencimiento = "1900-01-01 00:00:00", Factura.fecha, Factura.vencimiento)
        If concilAzul Is Nothing Then
            If fechaCotizacion = Nothing Then
                importe = Factura.v_TotalFactura
            Else
                '765764
                importe = Factura.vTotalFacturaAFecha(fechaCotizacion)
            End If
            conciliado = Factura.conciliado
            monedaDeuda = M
        Else
            ' In the two-pass run, the account follows the debt currency of the current loop
            ' iteration.
            Cuenta_Id = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreProveedor.id And c.Moneda.TienenMismaBase(monedaDeuda) AndAlso c.imputable = "S").ToList().First().id
            If fechaCotizacion = Nothing Then
                importe = M.CotizarDePeso(monedaDeuda.Cotizar(Factura.v_TotalFactura(monedaDeuda, concilAzul)))
            Else
                '765764
                importe = M.CotizarDePesoAFecha(monedaDeuda.CotizarAFecha(Factura.v_TotalFactura(monedaDeuda, concilAzul), fechaCotizacion), fechaCotizacion)
            End If
            conciliado = concilAzul
        End If

        ' The supplier debit uses the payment order's process and the invoice's real flag.
        Diario = New modEntities.libro_diario(Cuenta_Id, importe, 0, conciliado,
                                      vencimiento, OrdenPago.proceso_id, Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
        If Diario.v_Importe <> 0 Then
            lstDiario.Add(Diario)
        End If

        ' Only the first payment form is used, even when several are passed in.
        Dim forma_pago_peso = lstFormaPago.First
        ' Example: M.id is 1, the form's currency differs from the debt currency, and the share is
        ' 500. The four currency-purchase entries of 500 are added before the credit below.
        If M.id = 1 And Not forma_pago_peso.Moneda.TienenMismaBase(monedaDeuda) Then
            CompraYUsaMonedaExtranjera(importe, monedaDeuda, M, conciliado)
        End If


        '310723
        'USO SIEMPRE O EL PRIMER OBJETO O SI LO PAGO EN PESO
        'EN EL EL METODO ANTERIOR QUE COMPRA MONEDA EXTRANJERA
        'ASIENTA TRES DIARIOS, EL PRIMERO COMPRANDO EN PESOS LA MONEDA EXTRANJERA
        'EL SEGUNDO COMPRANDO LA MONEDA EXTRANJERA USANDO LA CANTIDAD DE PESOS
        'Y EL TERCERO PAGO LA MONEDA EXTRANJERA CON LA MONEDA EXTRANJERA QUE SE COMPRO
        'ENTONCES YA QUE SE VA A PAGAR SIEMPRE CON LA PRIMER FORMA DE PAGO DEBEMOS ASENTAR SIEMPRE
        'UN DIARIO (EL TERCERO) PARA DEJARLO UTILIZANDO LA MONEDA Y LA CUENTA QUE CORRESPONDE
        'YA SABEMOS QUE EN FEHACIENTE TAMBIEN PODEMOS COMPRAR Y PAGARTODO EN PESOS.

        Diario = Diario.Clone
        ' The clone keeps the supplier debit's date, process and flags. Only the account and sides
        ' change, so the payment credit always equals the debit.
        With Diario
            .cuenta_id = forma_pago_peso.cuenta_id
            .debe = 0
            .haber = importe
        End With
        If Diario.v_Importe <> 0 Then
            lstDiario.Add(Diario)
        End If

    End Sub

    ''' <summary>
    ''' Adds two balanced debit/credit pairs of the same amount: one on the account described as
    ''' MONEDA EXTRANJERA, and one on the first cash or METAL payment form in the debt's currency
    ''' base. All four are dated with the payment order's confirmation date and carry the branch's
    ''' entity.
    ''' </summary>
    Private Shared Sub CompraYUsaMonedaExtranjera(deuda As Decimal, monedaDeuda As modEntities.moneda, M As modEntities.moneda, Optional concilAzul As Boolean? = Nothing)
        Dim myDiario As New modEntities.libro_diario()
        Dim conciliado As Boolean
        If concilAzul Is Nothing Then
            conciliado = Factura.conciliado
        Else
            conciliado = concilAzul.Value
        End If
        ' Where never returns Nothing, so only the Count check decides.
        Dim efectivos = modEntities.ClsEnumerados.Instancia.Formas_Pago.Where(Function(f) (f.tipo = "EFECTIVO" Or f.tipo = "METAL") And f.Moneda.TienenMismaBase(monedaDeuda))
        If efectivos IsNot Nothing AndAlso efectivos.Count > 0 Then
            Dim fp As modEntities.forma_pago = efectivos.First
            ' Matches by description, ignoring case. First throws if none exists.
            Dim tipo_moneda As Integer = modEntities.ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.descripcion.ToUpper = "MONEDA EXTRANJERA").ToList().First.id
            ' A zero amount adds none of the four entries.
            myDiario = New modEntities.libro_diario(tipo_moneda, deuda, 0, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If myDiario.v_Importe <> 0 Then lstDiario.Add(myDiario)
            myDiario = New modEntities.libro_diario(tipo_moneda, 0, deuda, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If myDiario.v_Importe <> 0 Then lstDiario.Add(myDiario)
            myDiario = New modEntities.libro_diario(fp.cuenta_id, deuda, 0, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If myDiario.v_Importe <> 0 Then lstDiario.Add(myDiario)
            myDiario = New modEntities.libro_diario(fp.cuenta_id, 0, deuda, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, modEntities.ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If myDiario.v_Importe <> 0 Then lstDiario.Add(myDiario)
        Else
            ' Throws when there is no cash or METAL form in the debt's base; the whole run then
            ' stops before posting.
            Throw New Exception("No se pudo efectuar la compra de moneda al registrar el pago.")
        End If
    End Sub

#End Region
End Class
