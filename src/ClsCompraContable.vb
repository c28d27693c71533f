' Builds and posts the general-journal entry for a purchase invoice: goods or expense lines, VAT
' and luxury-tax credits, other invoice taxes, the supplier debt (split by payment installment
' where there are payment details), foreign-currency debt and petty-cash settlement. Each of the
' three public entry points stores the invoice, session and options in Shared fields and clears
' the shared line list. It then calls the Asentar helpers, which append libro_diario lines to that
' list, and hands the list to libro_diario.AsientoContableTodo on the session connection and
' transaction. Cheque movements are saved after posting, because they copy the id of the journal
' line linked to them while the lines were built. All state is Shared, so each call replaces what
' the previous one left.
Imports MySql.Data.MySqlClient
Imports modEntidad
Imports modEntities
Imports modFiscal


''' <summary>
''' All members are Shared and work on the invoice stored by the latest entry-point call.
''' </summary>
Public Class ClsCompraContable
    Inherits ClsMain

    Private Shared _Factura As factura
    ''' <summary>
    ''' Invoice being posted; set at the start of each entry point and read by every helper. Reading
    ''' it before any set yields a fresh empty factura.
    ''' </summary>
    Private Shared Property Factura() As factura
        Get
            If _Factura Is Nothing Then
                _Factura = New factura
            End If
            Return _Factura
        End Get
        Set(ByVal value As factura)
            _Factura = value
        End Set
    End Property

    Private Shared _Diario As libro_diario
    ''' <summary>
    ''' Scratch slot for the line a helper is building: the helper assigns it and then adds it to
    ''' lstDiario, and the next helper call overwrites it.
    ''' </summary>
    Private Shared Property Diario() As libro_diario
        Get
            If _Diario Is Nothing Then
                _Diario = New libro_diario
            End If
            Return _Diario
        End Get
        Set(ByVal value As libro_diario)
            _Diario = value
        End Set
    End Property


    ''' <summary>
    ''' Lazily resolves the purchases-of-goods account from the parameter of that name and caches
    ''' it. A placeholder New cuenta is cached first. If the value is not numeric or no account has
    ''' that id, the empty cuenta stays cached and every later read returns it without retrying.
    ''' </summary>
    Public Shared ReadOnly Property CuentaCompras() As cuenta
        Get
            If _CuentaCompras Is Nothing Then
                Dim cta_id As String
                _CuentaCompras = New cuenta
                cta_id = parametro.GetValor("CUENTA COMPRAS BIENES DE CAMBIO", "62200001", "Cuenta para compra de bienes de cambio")
                If IsNumeric(cta_id) Then
                    Dim c As cuenta
                    c = ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = cta_id)
                    If c IsNot Nothing Then
                        _CuentaCompras = c
                    End If
                End If
            End If
            Return _CuentaCompras
        End Get
    End Property

    Private Shared _CuentaCompras As cuenta

    ''' <summary>
    ''' Same lazy, cached lookup as CuentaCompras, for the labour (services) purchases parameter;
    ''' AsentarLinea uses it for work-order lines.
    ''' </summary>
    Public Shared ReadOnly Property CuentaCompraManoObra() As cuenta
        Get
            If _CuentaCompraManoObra Is Nothing Then
                Dim cta_id As String

                _CuentaCompraManoObra = New cuenta
                cta_id = parametro.GetValor("CUENTA COMPRAS MANO DE OBRA", "62100002", "Cuenta para compra de mano de obra (servicios)")
                If IsNumeric(cta_id) Then
                    Dim c As cuenta
                    c = ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = cta_id)
                    If c IsNot Nothing Then
                        _CuentaCompraManoObra = c
                    End If
                End If
            End If
            Return _CuentaCompraManoObra
        End Get
    End Property

    Private Shared _CuentaCompraManoObra As cuenta

    ''' <summary>
    ''' Same lookup for the materials purchases parameter; AsentarLinea uses it for material-order
    ''' lines.
    ''' </summary>
    Public Shared ReadOnly Property CuentaCompraMaterial() As cuenta
        Get
            If _CuentaCompraMaterial Is Nothing Then
                Dim cta_id As String

                _CuentaCompraMaterial = New cuenta
                cta_id = parametro.GetValor("CUENTA COMPRAS MATERIALES", "62100001", "Cuenta para compra de materiales")
                If IsNumeric(cta_id) Then
                    Dim c As cuenta
                    c = ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = cta_id)
                    If c IsNot Nothing Then
                        _CuentaCompraMaterial = c
                    End If
                End If
            End If
            Return _CuentaCompraMaterial
        End Get
    End Property

    Private Shared _CuentaCompraMaterial As cuenta


    Private Shared _OrdenPago As orden_pago
    ''' <summary>
    ''' Payment order set by CompraContableAzul; a Nothing set there reads back as a fresh
    ''' orden_pago. PagoPorCajaChica takes its proceso_id from it, and CompraYUsaMonedaExtranjera
    ''' takes its confirmado date.
    ''' </summary>
    Public Shared Property OrdenPago() As orden_pago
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

    ''' <summary>
    ''' Parent account of supplier debt, resolved like CuentaCompras except that the parameter value
    ''' goes through CInt before comparing. Its default is the same id that CompraContable,
    ''' AsentarProveedor and AsentarDeudaReal use directly as madre_id.
    ''' </summary>
    Public Shared ReadOnly Property CuentaMadreProveedor() As cuenta
        Get
            If _CuentaMadreProveedor Is Nothing Then
                Dim cta_id As String
                _CuentaMadreProveedor = New cuenta
                cta_id = parametro.GetValor("CUENTA MADRE PROVEEDOR", "21100000", "Cuenta madre de deuda con proveedores (Pasivo).", ClsEnumerados.Acceso.Lectura_Escritura_Pantalla, "CONTABLE")
                If IsNumeric(cta_id) Then
                    Dim c As cuenta
                    c = ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = CInt(cta_id))
                    If c IsNot Nothing Then
                        _CuentaMadreProveedor = c
                    End If
                End If
            End If
            Return _CuentaMadreProveedor
        End Get
    End Property
    Private Shared _CuentaMadreProveedor As cuenta


    Private Shared _lstDiario As List(Of libro_diario)
    ''' <summary>
    ''' Lines of the entry under construction. Entry points assign Nothing and the getter then
    ''' creates a new list, so the list returned by an earlier CompraContableAzul call is not
    ''' cleared by the next call.
    ''' </summary>
    Private Shared Property lstDiario() As List(Of libro_diario)
        Get
            If _lstDiario Is Nothing Then _lstDiario = New List(Of libro_diario)
            Return _lstDiario
        End Get
        Set(ByVal value As List(Of libro_diario))
            _lstDiario = value
        End Set
    End Property
    ''' <summary>
    ''' Payment forms for CompraContableAzul. A Nothing assigned there reads as an empty list, which
    ''' skips PagoPorCajaChica.
    ''' </summary>
    Public Shared Property lstFormaPago() As List(Of forma_pago)
        Get
            If _lstFormaPago Is Nothing Then _lstFormaPago = New List(Of forma_pago)
            Return _lstFormaPago
        End Get
        Set(ByVal value As List(Of forma_pago))
            _lstFormaPago = value
        End Set
    End Property
    Private Shared _lstFormaPago As List(Of forma_pago)


    Private Shared _lst_Moneda As List(Of moneda)
    ''' <summary>
    ''' Currencies that get supplier lines in CompraContableAzul. Nothing reads as an empty list,
    ''' and then no supplier lines are built.
    ''' </summary>
    Private Shared Property lst_Moneda() As List(Of moneda)
        Get
            If _lst_Moneda Is Nothing Then _lst_Moneda = New List(Of moneda)
            Return _lst_Moneda
        End Get
        Set(ByVal value As List(Of moneda))
            _lst_Moneda = value
        End Set
    End Property

    ''' <summary>
    ''' Single-pass posting: walks every invoice line, then taxes, then one supplier credit, and
    ''' posts without RedondearAsiento. Line, VAT, tax and supplier entries are added even when
    ''' their amount is zero; only discount lines skip zero amounts.
    ''' </summary>
    Public Shared Sub CompraContable(ByVal unaFactura As factura, ByVal M As moneda, ByVal VariableSesion As ClsVariablesSesion)
        ' Stored globally first because the tax lines read the branch, and the posting reads the
        ' connection and transaction, from ClsVariablesSesion.Instancia.
        ClsVariablesSesion.Instancia = VariableSesion
        Factura = unaFactura
        ' Nothing makes the lstDiario getter start a new list for this entry.
        lstDiario = Nothing
        Dim oAsiento As New libro_diario
        Dim cuentaId As Integer = 0
        ' Starts as the default id of the purchases-of-goods parameter. It is the fallback account
        ' for each line and the account that discounts credit.
        Dim cuentaIdBonif As Integer = 62200001
        Dim debe As Decimal = 0
        Dim haber As Decimal = 0
        Dim bonif As Decimal

        For Each oLinea As factura_linea In Factura.lst_FacturaLinea
            'compra de mercaderias
            debe = oLinea.v_PrecioSinIva * oLinea.cantidad
            ' The debit is net unit price times quantity, e.g. 100 × 3 gives 300. A line with no
            ' expense type, service or cheque keeps the fallback account.
            oAsiento = New libro_diario(cuentaIdBonif, debe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
            'cuenta del libro
            If oLinea.gasto_tipo_id > 0 Then
                oAsiento.cuenta_id = oLinea.Gasto_tipo.cuenta_id
            ElseIf oLinea.servicio_id > 0 Then
                oAsiento.cuenta_id = oLinea.Servicio.cuenta_id
            ElseIf oLinea.Cheque_Movimiento.Cheque.id > 0 Then
                ' Links the cheque movement to this journal line so that, after posting, the
                ' movement can take the line's id.
                oLinea.Cheque_Movimiento.LibroDiario = oAsiento
                If oLinea.Cheque_Movimiento.Cheque.pertenece = "PROPIO" Then
                    oAsiento.cuenta_id = oLinea.Cheque_Movimiento.Cheque.Banco_Sucursal_Cuenta.cuenta_id
                Else
                    ' Third-party cheques use the account of the first payment form of either
                    ' third-party cheque type; if there is none, the fallback account stays.
                    Dim fp As forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = "CHEQUE TERCERO" OrElse x.tipo = "E-CHEQ CHEQUE TERCERO")
                    If fp IsNot Nothing Then
                        oAsiento.cuenta_id = fp.cuenta_id
                    End If
                End If
            End If
            lstDiario.Add(oAsiento)

            'iva compra
            If Factura.conciliado Then
                ' VAT credit is posted only on conciliated invoices, to the IVA CREDITO account
                ' for the line's rate; the line's own entity wins over the invoice's.
                cuentaId = impuesto.getCuentaId("IVA", "CREDITO", oLinea.iva)
                debe = oLinea.v_montoIva
                Dim entidad_id As Integer = IIf(oLinea.entidad_id > 0, oLinea.entidad_id, Factura.entidad_id)
                oAsiento = New libro_diario(cuentaId, debe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, entidad_id, M.id, Factura.v_real, Factura.nro_factura)
                lstDiario.Add(oAsiento)
            End If

            If oLinea.bonificacion <> 0 Then
                bonif = oLinea.v_BonificacionSinIva
                ' Discount credit dated today rather than the invoice date; a zero amount is not
                ' added.
                oAsiento = New libro_diario(cuentaIdBonif, 0, bonif, Factura.conciliado, ClsMain.FechaHoy, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
                If oAsiento.v_Importe <> 0 Then lstDiario.Add(oAsiento)

                If Factura.conciliado Then
                    Dim entidad_id As Integer = IIf(oLinea.entidad_id > 0, oLinea.entidad_id, Factura.entidad_id)
                    ' Reverses the discount's VAT on the same VAT account as the line's rate.
                    oAsiento = New libro_diario(impuesto.getCuentaId("IVA", "CREDITO", oLinea.iva), 0, oLinea.v_iva_bonificacion, Factura.conciliado, ClsMain.FechaHoy, Factura.proceso_id, entidad_id, M.id, True, Factura.nro_factura)
                    If oAsiento.v_Importe <> 0 Then lstDiario.Add(oAsiento)
                End If
            End If
        Next

        'asiento impuestos a pagar
        For Each oImp As factura_impuesto In Factura.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
            ' Rows whose EstadoFila is D are skipped.
            debe = oImp.importe
            cuentaId = oImp.Impuesto.cuenta_id
            'si es un debito le saco el signo y lo hago haber
            If oImp.Impuesto.tipo = "DEBITO" Then debe = debe * -1
            ' Worked case: importe 50 on a DEBITO tax posts debe -50, haber 0. The entity is the
            ' session branch's, not the supplier's.
            oAsiento = New libro_diario(cuentaId, debe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True, "")
            oAsiento.comprobante = Factura.nro_factura
            lstDiario.Add(oAsiento)
        Next


        'asiento del proveedor
        cuentaId = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(M)).ToList.First.id
        ' The account is the first child of parent 21100000 whose currency shares M's base; First
        ' throws InvalidOperationException when none matches. The supplier is credited the full
        ' invoice total.
        haber = Factura.v_TotalFactura
        oAsiento = New libro_diario(cuentaId, 0, haber, Factura.conciliado, ClsMain.FechaHoy, Factura.proceso_id, Factura.entidad_id, M.id, Factura.conciliado, "")
        oAsiento.comprobante = Factura.nro_factura
        ' Due date is the invoice date, while the entry itself carries today's date.
        oAsiento.vencimiento = Factura.fecha
        lstDiario.Add(oAsiento)

        ' Posting must come before the cheque loop below.
        libro_diario.AsientoContableTodo(lstDiario, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)

        ' Copies the id of the linked journal line into each cheque movement and saves the
        ' movement in the same transaction.
        For Each cm In Factura.lst_FacturaLinea.Where(Function(l) l.Cheque_Movimiento.Cheque.id > 0).ToList
            cm.Cheque_Movimiento.libro_diario_id = cm.Cheque_Movimiento.LibroDiario.id
            cm.Cheque_Movimiento.InsertUpdate(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
        Next

    End Sub

    ''' <summary>
    ''' Single-pass posting for the whole invoice in currency M. Rows whose EstadoFila is D are
    ''' skipped, and VAT is posted only for conciliated invoices whose tipo is not E. Discounts and
    ''' invoice taxes follow, then either payment-form credits (tipo_factura PAGO IMPUESTO) or the
    ''' supplier debt. The lines are rounded before posting.
    ''' </summary>
    Public Shared Sub CompraContable_nueva(ByVal unaFactura As factura, ByVal M As moneda, ByVal VariableSesion As ClsVariablesSesion)
        ClsVariablesSesion.Instancia = VariableSesion
        Factura = unaFactura
        lstDiario = Nothing

        'compras de materiales
        For Each oFl As factura_linea In Factura.lst_FacturaLinea
            If oFl.EstadoFila <> "D" Then
                AsentarLinea(oFl, M)

                If Factura.conciliado AndAlso Factura.tipo <> "E" Then AsentarIva(oFl, M)

                ' Discounts are posted only by this entry point; CompraContableAzul has no
                ' discount step.
                AsentarBonificaciones(oFl, M)
            End If
        Next

        'asiento impuestos a pagar
        AsentarFacturaImpuestos(M)

        ' A tax-payment invoice credits each payment's form account in place of the supplier.
        If unaFactura.tipo_factura = "PAGO IMPUESTO" Then
            ' azul receives Not v_real and the helper writes Not azul back as each line's real
            ' flag, so the lines keep the invoice's v_real; a non-real invoice takes the
            ' single-credit path in AsentarProveedor.
            AsentarFacturaTipoImpuesto(M, , Not Factura.v_real)
        Else
            AsentarProveedor(M, , Not Factura.v_real)
        End If
        ' Rounding must precede posting so the stored amounts are the balanced two-decimal ones.
        RedondearAsiento()

        libro_diario.AsientoContableTodo(lstDiario, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
        ' Runs after posting so the linked lines carry their ids.
        InsertarMovimientosCheques()

    End Sub
    ''' <summary>
    ''' Posts the entry for a purchase in two passes and returns the line list; with
    ''' soloDevolverLineas it only builds the line entries. Pass 1 (conciliado = 1) is the
    ''' conciliated part and pass 2 the non-conciliated part; an invoice that is not conciliated
    ''' jumps straight to pass 2. VAT, luxury-tax and invoice-tax lines come only in pass 1, while
    ''' lines and supplier debt come in each pass. A positive cuentaProvId replaces the supplier
    ''' parent account.
    ''' </summary>
    Public Shared Function CompraContableAzul(ByVal unaFactura As factura, ByVal M As moneda, ByVal lstMonedas As List(Of moneda), ByVal VariableSesion As ClsVariablesSesion, Optional ByVal azul As Boolean = False, Optional ByVal Orden_Pago As orden_pago = Nothing, Optional ByVal lst_FormaPago As List(Of forma_pago) = Nothing, Optional ByVal ExcluirIva As Boolean = False, Optional ByVal soloDevolverLineas As Boolean = False, Optional ByVal cuentaProvId As Integer = 0) As List(Of libro_diario)
        Dim mMadreProveedor As cuenta = CuentaMadreProveedor
        If cuentaProvId > 0 Then
            ' A cuentaProvId with no matching account leaves mMadreProveedor as Nothing, which
            ' AsentarProveedorVencimientos treats as the default parent.
            mMadreProveedor = ClsEnumerados.Instancia.Cuentas.Find(Function(x) x.id = cuentaProvId)
        End If
        ClsVariablesSesion.Instancia = VariableSesion
        Factura = unaFactura
        lst_Moneda = lstMonedas
        OrdenPago = Orden_Pago
        lstFormaPago = lst_FormaPago
        lstDiario = Nothing

        ' The process timestamp is the rate date for every dated conversion in this call.
        Dim fechaConfirmacionFactura = Factura.Proceso.fechahora
        '1ro azul dp white
        Dim conciliado As Integer = 1
        ' Conciliated invoice: pass 1 with concilAzul True, then pass 2 with False.
        ' Non-conciliated: the If below sets 2 on the first iteration, so the loop runs once.
        Do
            If Not Factura.conciliado Then
                conciliado = 2
            End If
            'compras de materiales
            For Each oFl In Factura.lst_FacturaLinea
                ' In pass 1 AsentarLinea deducts VAT and luxury tax from the line, because the two
                ' calls below post them on their own accounts.
                AsentarLinea(oFl, M, conciliado = 1, fechaConfirmacionFactura)

                If Not soloDevolverLineas Then
                    If conciliado = 1 Then AsentarIva(oFl, M, conciliado = 1, ExcluirIva:=ExcluirIva, fechaCotizacion:=fechaConfirmacionFactura)
                    If conciliado = 1 Then AsentarSuntuario(oFl, M, conciliado = 1, ExcluirIva:=ExcluirIva, fechaCotizacion:=fechaConfirmacionFactura)
                End If
            Next

            ' Invoice taxes go in once, in pass 1, and only when M shares the base of currency 1.
            If Not soloDevolverLineas Then
                'asiento impuestos a pagar
                If conciliado = 1 Then AsentarFacturaImpuestos(M, True, conciliado = 1, ExcluirIva:=ExcluirIva, fechaCotizacion:=fechaConfirmacionFactura)

                'asiento proveedor
                For Each oMon In lst_Moneda.Where(Function(mo) mo.id = M.id Or M.id = 1).ToList
                    ' With M = 1 every listed currency gets supplier lines; otherwise only the one
                    ' with M's id. Each is valued into M.
                    AsentarProveedorVencimientos(M, conciliado = 1, azul, oMon, mMadreProveedor, fechaConfirmacionFactura)
                    ' A petty-cash payment settles, inside the same entry, the debt just credited.
                    If lstFormaPago.Count > 0 Then
                        PagoPorCajaChica(M, conciliado = 1, oMon, fechaConfirmacionFactura)
                    End If
                Next
            End If

            conciliado = conciliado + 1
        Loop While conciliado <= 2

        If Not soloDevolverLineas Then
            ' Foreign-currency debt pairs are added once, after both passes, and always as
            ' non-conciliated.
            AsentarDeudaReal(M, fechaConfirmacionFactura)
            RedondearAsiento()

            libro_diario.AsientoContableTodo(lstDiario, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)

            InsertarMovimientosCheques()

            ' Runs after posting because it stores each excluded line's id.
            ExcluirLibroIva(lstDiario)
        End If

        ' Returns the shared list itself; a later call starts a new list rather than clearing this
        ' one.
        Return lstDiario
    End Function


#Region "Funciones auxiliares"

    ''' <summary>
    ''' Each amount of the entry at 2 decimals, halves away from zero as the screens show them (the
    ''' supplier owes the total as shown). The entry of each process balances in each currency, in
    ''' its conciliated and its non-conciliated part: the cents that rounding leaves between their
    ''' debits and credits go to the part's largest debit (negative in a credit note); a difference
    ''' of a cent or more stays.
    ''' </summary>
    Private Shared Sub RedondearAsiento()
        ' Worked case: debits 10.005 and 10.005 against a credit of 20.01 sum to 0, so diferencia
        ' is 0. After rounding the debits are 10.01 each, so resto is -0.01 and the first largest
        ' debit drops to 10.00, leaving 20.01 on each side.
        For Each grupo In lstDiario.GroupBy(Function(d) Tuple.Create(d.moneda_id, d.proceso_id, d.conciliado)).ToList
            ' Truncation keeps whole cents only: a pre-rounding imbalance of 0.018 keeps 0.01.
            Dim diferencia = Math.Truncate(grupo.Sum(Function(d) d.haber - d.debe) * 100) / 100
            For Each d In grupo
                d.debe = Math.Round(d.debe, 2, MidpointRounding.AwayFromZero) : d.haber = Math.Round(d.haber, 2, MidpointRounding.AwayFromZero)
            Next
            Dim resto = grupo.Sum(Function(d) d.haber - d.debe) - diferencia
            ' Ordering by absolute debit picks the largest one; a group with no debits is left as
            ' rounded.
            If resto <> 0 AndAlso grupo.Any(Function(d) d.debe <> 0) Then grupo.OrderByDescending(Function(d) Math.Abs(d.debe)).First.debe += resto
        Next
    End Sub

    ''' <summary>
    ''' Builds the debit for one invoice line in pass concilAzul. The account comes from the
    ''' product's rubro, the expense type, the service or the cheque, with CuentaCompras as
    ''' fallback. On a real invoice, a line tied to an order is replaced by one line per material
    ''' order and per work order; otherwise the line itself is added when nonzero.
    ''' </summary>
    Private Shared Sub AsentarLinea(ByVal fl As factura_linea, ByVal M As moneda, Optional concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal fechaCotizacion As Date = Nothing)
        'compras de materiales
        Dim importe As Decimal = 0
        Dim conciliado As Boolean
        ' Without a pass state, conciliated invoices post net price times quantity, and others
        ' post raw price times quantity; RedondearAsiento rounds them.
        If concilAzul Is Nothing Then
            If Factura.conciliado Then
                importe = fl.v_PrecioSinIva * fl.cantidad
            Else
                importe = fl.precio * fl.cantidad
            End If
            conciliado = Factura.conciliado
        Else
            ' An omitted Date parameter equals Nothing, the default Date, so this branch means no
            ' rate date. IIf evaluates both arguments whatever M is.
            If fechaCotizacion = Nothing Then
                importe = IIf(M.id = 1, fl.v_Subtotal(concilAzul), fl.v_Subtotal(M, concilAzul))
                ' Pass 1 removes VAT and luxury tax, because AsentarIva and AsentarSuntuario post
                ' them; pass 2 keeps v_Subtotal as is.
                If concilAzul Then importe -= IIf(M.id = 1, fl.v_montoIvaPeso + fl.v_montoSuntuarioPeso, fl.v_montoIva(M) + fl.v_montoSuntuario(M))
            Else
                ' With a rate date, currency 1 values the line at that date, while other
                ' currencies use the undated subtotal in M.
                importe = IIf(M.id = 1, fl.v_SubtotalCotizadoAFecha(concilAzul, fechaCotizacion), fl.v_Subtotal(M, concilAzul))
                If concilAzul Then importe -= IIf(M.id = 1, fl.v_montoIvaPesoCotizadoAFecha(fechaCotizacion) + fl.v_montoSuntuarioPesoCotizadoAFecha(fechaCotizacion), fl.v_montoIva(M) + fl.v_montoSuntuario(M))
            End If
            conciliado = concilAzul
        End If
        Diario = New libro_diario(CuentaCompras.id, importe, 0, conciliado, Factura.fecha, Factura.proceso_id, Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
        'cuenta del libro
        If fl.vencimiento <> CDate("1900-01-01 00:00:00") Then Diario.vencimiento = fl.vencimiento
        ' A line's own entity overrides the supplier's.
        If fl.entidad_id > 0 Then Diario.entidad_id = fl.entidad_id

        If fl.producto_id > 0 Then
            Diario.cuenta_id = fl.Producto.Rubro.cuenta_id
        ElseIf fl.gasto_tipo_id > 0 Then
            Diario.cuenta_id = fl.Gasto_tipo.cuenta_id
            If fl.sucursal_id > 0 Then Diario.sucursal_id = fl.sucursal_id
        ElseIf fl.servicio_id > 0 Then
            Diario.cuenta_id = fl.Servicio.cuenta_id
        ElseIf fl.Cheque_Movimiento.Cheque.id > 0 AndAlso fl.Cheque_Movimiento.LibroDiario.v_Importe = 0 Then
            ' Reached only while the cheque's linked line has no amount. So in
            ' CompraContableAzul's second pass, a cheque linked in the first pass with a nonzero
            ' amount keeps that link, and this line keeps CuentaCompras.
            fl.Cheque_Movimiento.LibroDiario = Diario
            If fl.Cheque_Movimiento.Cheque.pertenece = "PROPIO" Then
                Diario.cuenta_id = fl.Cheque_Movimiento.Cheque.Banco_Sucursal_Cuenta.cuenta_id
            Else
                Dim fp As forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(x) x.tipo = "CHEQUE TERCERO" OrElse x.tipo = "E-CHEQ CHEQUE TERCERO")
                If fp IsNot Nothing Then
                    Diario.cuenta_id = fp.cuenta_id
                End If
            End If
        End If

        ' And, not AndAlso, so both sides are evaluated. When the condition holds, the line itself
        ' is never added; only its order lines are.
        If fl.orden_id > 0 And Factura.v_real Then
            ' preguntar de si es real y si el comprobante no regitra pagos
            'filtrar por estando azul o blanco
            Dim importePst As Decimal = 0
            ' Order lines are posted only in the pass matching the invoice's own state: pass 1 for
            ' a conciliated invoice, the single pass otherwise, and in every case when concilAzul
            ' is Nothing.
            Dim mismoConcilAzul As Boolean = Factura.conciliado = conciliado
            If mismoConcilAzul Then
                ' With M = 1 every material order qualifies; otherwise only orders whose material
                ' currency shares M's base.
                For Each ol As factura_linea_orden In fl.lst_Factura_Linea_Orden.FindAll(Function(x) x.orden_material_id > 0 And (M.id = 1 Or x.Orden_material.Material.Moneda.TienenMismaBase(M)))
                    Dim linea As libro_diario = Diario.Clone
                    linea.cuenta_id = CuentaCompraMaterial.id
                    ' The order material's cantidad is taken as the amount, converted by the
                    ' material currency's Cotizar when the bases differ.
                    importePst = IIf(M.TienenMismaBase(ol.Orden_material.Material.Moneda), ol.Orden_material.cantidad, ol.Orden_material.Material.Moneda.Cotizar(ol.Orden_material.cantidad))
                    If concilAzul Then
                        ' Strips the tax share from a tax-inclusive amount: 121 with iva 21 and
                        ' suntuario 0 loses 121 × 21 / 121 = 21, leaving 100. A Nothing concilAzul
                        ' counts as false here.
                        importePst -= (importePst * (fl.iva + fl.suntuario)) / (100 + fl.iva + fl.suntuario)
                    End If
                    linea.debe = importePst : linea.haber = 0
                    Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
                    linea.entidad_id = entidad_id
                    If linea.v_Importe <> 0 Then lstDiario.Add(linea)
                Next
                ' Same split for work orders, using vCosto and the currency of the work price.
                For Each ol As factura_linea_orden In fl.lst_Factura_Linea_Orden.FindAll(Function(x) x.orden_trabajo_id > 0 And (M.id = 1 Or x.Orden_trabajo.Trabajo_precio.Moneda.TienenMismaBase(M)))
                    Dim linea As libro_diario = Diario.Clone
                    linea.cuenta_id = CuentaCompraManoObra.id
                    importePst = IIf(M.TienenMismaBase(ol.Orden_trabajo.Trabajo_precio.Moneda), ol.Orden_trabajo.vCosto, ol.Orden_trabajo.Trabajo_precio.Moneda.Cotizar(ol.Orden_trabajo.vCosto))
                    If concilAzul Then
                        importePst -= (importePst * (fl.iva + fl.suntuario)) / (100 + fl.iva + fl.suntuario)
                    End If
                    linea.debe = importePst : linea.haber = 0
                    Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
                    linea.entidad_id = entidad_id
                    If linea.v_Importe <> 0 Then lstDiario.Add(linea)
                Next
            End If
        Else
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
        End If
    End Sub
    ''' <summary>
    ''' Posts one line's VAT credit as a debit on the IVA CREDITO account for the line's rate; a
    ''' rate of 0 looks up the 21 account instead. The line is added even at zero, and its
    ''' conciliado flag is the invoice's, not the pass's. ExcluirIva flags its IVA-book line for
    ''' ExcluirLibroIva.
    ''' </summary>
    Private Shared Sub AsentarIva(ByVal fl As factura_linea, ByVal M As moneda, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal ExcluirIva As Boolean = False, Optional ByVal fechaCotizacion As Date = Nothing)
        'iva compra
        Dim cuentaId As Integer = impuesto.getCuentaId("IVA", "CREDITO", IIf(fl.iva = 0, 21, fl.iva))
        Dim debe As Decimal = 0
        If concilAzul Is Nothing Then
            If fechaCotizacion = Nothing Then
                debe = fl.v_montoIvaPeso
            Else
                debe = fl.v_montoIvaPesoCotizadoAFecha(fechaCotizacion)
            End If
        Else
            If fechaCotizacion = Nothing Then
                ' Currency 1 takes the Peso amount; other currencies take the amount in M,
                ' undated.
                debe = IIf(M.id = 1, fl.v_montoIvaPeso, fl.v_montoIva(M))
            Else
                debe = IIf(M.id = 1, fl.v_montoIvaPesoCotizadoAFecha(fechaCotizacion), fl.v_montoIva(M))
            End If
        End If
        Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
        Diario = New libro_diario(cuentaId, debe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, entidad_id, M.id, Factura.v_real, Factura.nro_factura)
        lstDiario.Add(Diario)
        If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True
    End Sub
    ''' <summary>
    ''' Luxury-tax counterpart of AsentarIva, run only when the line has a suntuario rate. It books
    ''' to the invoice's entity and uses the line's due date when set. A zero line is not added, so
    ''' its exclusion flag never reaches ExcluirLibroIva.
    ''' </summary>
    Private Shared Sub AsentarSuntuario(ByVal fl As factura_linea, ByVal M As moneda, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal ExcluirIva As Boolean = False, Optional ByVal fechaCotizacion As Date = Nothing)
        'suntuario 
        If fl.suntuario <> 0 Then
            Dim cuentaId As Integer = impuesto.getCuentaId("SUNTUARIO", "CREDITO", fl.suntuario)
            Dim debe As Decimal = 0
            If concilAzul Is Nothing Then
                If fechaCotizacion = Nothing Then
                    debe = fl.v_montoSuntuarioPeso
                Else
                    debe = fl.v_montoSuntuarioPesoCotizadoAFecha(fechaCotizacion)
                End If
            Else
                If fechaCotizacion = Nothing Then
                    debe = IIf(M.id = 1, fl.v_montoSuntuarioPeso, fl.v_montoSuntuario(M))
                Else
                    debe = IIf(M.id = 1, fl.v_montoSuntuarioPesoCotizadoAFecha(fechaCotizacion), fl.v_montoSuntuario(M))
                End If
            End If
            Diario = New libro_diario(cuentaId, debe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
            If fl.vencimiento <> CDate("1900-01-01 00:00:00") Then Diario.vencimiento = fl.vencimiento
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)

            If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True

        End If
    End Sub

    ''' <summary>
    ''' Credits the discount, net of VAT, to CuentaCompras. For conciliated invoices it also credits
    ''' the discount's VAT back to the IVA CREDITO account for the line rate. Zero lines are
    ''' skipped, and the real flag is passed as True whatever the invoice.
    ''' </summary>
    Private Shared Sub AsentarBonificaciones(ByVal fl As factura_linea, ByVal M As moneda, Optional ByVal ExcluirIva As Boolean = False)

        'BONIFICACION 
        If fl.bonificacion <> 0 Then

            Dim bonif As Decimal
            bonif = fl.v_BonificacionSinIva
            Diario = New libro_diario(CuentaCompras.id, 0, bonif, Factura.conciliado, Factura.fecha, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
            If fl.vencimiento <> CDate("1900-01-01 00:00:00") Then Diario.vencimiento = fl.vencimiento
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)

            If Factura.conciliado Then
                Dim entidad_id As Integer = IIf(fl.entidad_id > 0, fl.entidad_id, Factura.entidad_id)
                Diario = New libro_diario(impuesto.getCuentaId("IVA", "CREDITO", fl.iva), 0, fl.v_iva_bonificacion, Factura.conciliado, Factura.fecha, Factura.proceso_id, entidad_id, M.id, True, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
                If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Debits each invoice tax row whose EstadoFila is not D, but only when M shares the base of
    ''' currency 1, so an invoice posted in another base gets no tax lines. In pass mode with M ≠ 1,
    ''' importe is converted from currency 1 into M, at the rate date when one is given.
    ''' </summary>
    Private Shared Sub AsentarFacturaImpuestos(ByVal M As moneda, Optional ByVal AsentarProveedor As Boolean = False, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal ExcluirIva As Boolean = False, Optional ByVal fechaCotizacion As Date = Nothing)
        If M.TienenMismaBase(New moneda(1)) Then
            'asiento impuestos a pagar
            For Each oImp As factura_impuesto In Factura.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
                Dim cuentaId As Integer = oImp.Impuesto.cuenta_id

                Dim debe As Decimal = 0
                If concilAzul Is Nothing Then
                    debe = oImp.importe
                Else
                    If fechaCotizacion = Nothing Then
                        debe = IIf(M.id = 1, oImp.importe, M.CotizarDePeso(oImp.importe))

                    Else
                        debe = IIf(M.id = 1, oImp.importe, M.CotizarDePesoAFecha(oImp.importe, fechaCotizacion))
                    End If
                End If


                'si es un debito le saco el signo y lo hago haber
                If oImp.Impuesto.tipo = "DEBITO" Then debe = debe * -1
                ' Booked to the session branch's entity; zero lines are not added.
                Diario = New libro_diario(cuentaId, debe, 0, Factura.conciliado, Factura.fecha, Factura.proceso_id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)

                If ExcluirIva Then Diario.Libro_Iva_Linea.excluir = True

            Next
        End If
    End Sub
    ''' <summary>
    ''' Credits the supplier on the first supplier child account in M's base. Without a pass state
    ''' the amount is the invoice total. With concilAzul given, the account follows monedaDeuda, and
    ''' the total in that currency is converted to currency 1 and then into M.
    ''' </summary>
    Private Shared Sub AsentarProveedor(ByVal M As moneda, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal azul As Boolean = False, Optional ByVal monedaDeuda As moneda = Nothing, Optional ByVal pd As pago_detalle = Nothing)
        'asiento del proveedor
        Dim cuentaId As Integer = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(M)).ToList.First.id
        Dim haber As Decimal = 0
        Dim vencimiento As Date = IIf(Factura.vencimiento = CDate("1900-01-01 00:00:00"), Factura.fecha, Factura.vencimiento)

        If concilAzul Is Nothing Then
            haber = Factura.v_TotalFactura
        Else
            cuentaId = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(monedaDeuda)).ToList.First.id
            haber = M.CotizarDePeso(monedaDeuda.Cotizar(Factura.v_TotalFactura(monedaDeuda, concilAzul)))
        End If

        ' One credit per payment detail, only in the no-pass, non-azul case without pd. Each
        ' credit carries the detail's due date, its cuota, and the count of details with cuota >
        ' 0; e.g. two details of 500 give two 500 credits, each out of 2.
        If concilAzul Is Nothing AndAlso Not azul AndAlso pd Is Nothing AndAlso Factura.lst_PagoDetalle.Count > 0 Then
            Dim cants = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count

            For Each oPagoDet As pago_detalle In Factura.lst_PagoDetalle
                Dim importeProv As Decimal
                ' Details in another currency base go through the detail currency to currency 1,
                ' then into M.
                If M.TienenMismaBase(oPagoDet.Forma_pago.Moneda) Then
                    importeProv = oPagoDet.importe
                Else
                    importeProv = M.CotizarDePeso(oPagoDet.Forma_pago.Moneda.Cotizar(oPagoDet.importe))
                End If
                Dim oDiario = New libro_diario(cuentaId, 0, importeProv, Factura.conciliado, oPagoDet.vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura, oPagoDet.cuota, cants)
                If oDiario.v_Importe <> 0 Then lstDiario.Add(oDiario)
            Next
        Else
            ' Otherwise one credit, due on the invoice due date, or on the invoice date when that
            ' is 1900-01-01. A given pd stamps its cuota and the cuota count.
            Diario = New libro_diario(cuentaId, 0, haber, Factura.conciliado, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura)
            If pd IsNot Nothing Then
                Diario.cuota = pd.cuota
                Diario.cuotas = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
            End If
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
        End If
    End Sub
    ''' <summary>
    ''' For PAGO IMPUESTO invoices: credits each payment's form account with that payment's amount,
    ''' all due on the invoice due date or, failing that, the invoice date.
    ''' </summary>
    Private Shared Sub AsentarFacturaTipoImpuesto(ByVal M As moneda, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal azul As Boolean = False, Optional ByVal monedaDeuda As moneda = Nothing, Optional ByVal pd As pago_detalle = Nothing)
        'asiento del proveedor
        Dim cuentaId As Integer
        Dim haber As Decimal = 0
        Dim vencimiento As Date = IIf(Factura.vencimiento = CDate("1900-01-01 00:00:00"), Factura.fecha, Factura.vencimiento)


        For Each oPago As pago In Factura.lst_Pago
            cuentaId = oPago.Forma_pago.cuenta_id
            haber = oPago.importe
            Diario = New libro_diario(cuentaId, 0, haber, Factura.conciliado, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura)
            If pd IsNot Nothing Then
                Diario.cuota = pd.cuota
                Diario.cuotas = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
            End If
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
        Next
    End Sub
    ''' <summary>
    ''' Credits the supplier debt for pass concilAzul in currency monedaDeuda, valued into M at
    ''' fechaCotizacion when one is given. Without a pass state the invoice total in M is used and
    ''' monedaDeuda becomes M.
    ''' </summary>
    Private Shared Sub AsentarProveedorVencimientos(ByVal M As moneda, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal azul As Boolean = False, Optional ByVal monedaDeuda As moneda = Nothing, Optional ByVal cuentaProv As cuenta = Nothing, Optional ByVal fechaCotizacion As Date = Nothing)
        'asiento del proveedor
        Dim haber As Decimal = 0
        Dim conciliado As Boolean
        Dim vencimiento As Date = IIf(Factura.vencimiento = CDate("1900-01-01 00:00:00"), Factura.fecha, Factura.vencimiento)

        If concilAzul Is Nothing Then
            If fechaCotizacion = Nothing Then
                haber = Factura.v_TotalFactura
            Else
                haber = Factura.vTotalFacturaAFecha(fechaCotizacion)
            End If
            conciliado = Factura.conciliado
            monedaDeuda = M
        Else
            If fechaCotizacion = Nothing Then
                haber = M.CotizarDePeso(monedaDeuda.Cotizar(Factura.v_TotalFactura(monedaDeuda, concilAzul)))
            Else
                haber = M.CotizarDePesoAFecha(monedaDeuda.CotizarAFecha(Factura.v_TotalFactura(monedaDeuda, concilAzul), fechaCotizacion), fechaCotizacion)
            End If
            conciliado = concilAzul
        End If


        Dim cid As Integer = 0
        Dim list As List(Of cuenta)
        ' The default parent, or a cuentaProv equal to it, resolves to the first imputable child
        ' of that parent whose currency shares monedaDeuda's base. Any other cuentaProv is used as
        ' given, and no match throws with the account id in the message.
        If cuentaProv Is Nothing OrElse cuentaProv.id = CuentaMadreProveedor.id Then
            list = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreProveedor.id AndAlso c.Moneda.TienenMismaBase(monedaDeuda) AndAlso c.imputable = "S").ToList
            If list IsNot Nothing AndAlso list.Count > 0 Then
                cid = list.First.id
            End If
        Else
            cid = cuentaProv.id
        End If
        If cid = 0 Then
            Throw New Exception("No se encontró la cuenta de Proveedor " & If(cuentaProv Is Nothing, CuentaMadreProveedor.id, cuentaProv.id))
        End If

        ' azul gives one line, whose real flag is Not azul, i.e. False.
        If azul Then
            Diario = New libro_diario(cid, 0, haber, conciliado, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura)
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
        ElseIf Factura.lst_PagoDetalle.Count > 0 AndAlso concilAzul = Factura.conciliado AndAlso haber <> 0 Then
            ' Installments run only when the pass equals the invoice's state and the total is
            ' nonzero; a Nothing concilAzul compares as Nothing, which counts as false. Only
            ' details in monedaDeuda's base are posted, each replacing the total: details of 300
            ' and 700 give two credits instead of one of 1000.
            For Each oPagoDet As pago_detalle In Factura.lst_PagoDetalle.Where(Function(det) det.Forma_pago.Moneda.TienenMismaBase(monedaDeuda)).ToList
                If M.TienenMismaBase(oPagoDet.Forma_pago.Moneda) Then
                    haber = oPagoDet.importe
                Else
                    If fechaCotizacion = Nothing Then
                        haber = M.CotizarDePeso(monedaDeuda.Cotizar(oPagoDet.importe))
                    Else
                        haber = M.CotizarDePesoAFecha(monedaDeuda.CotizarAFecha(oPagoDet.importe, fechaCotizacion), fechaCotizacion)
                    End If
                End If
                Dim cants = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
                Diario = New libro_diario(cid, 0, haber, conciliado, oPagoDet.vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura, oPagoDet.cuota, cants)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
            Next
        Else
            ' Single credit on the invoice due date, or on the invoice date when that is
            ' 1900-01-01.
            Diario = New libro_diario(cid, 0, haber, conciliado, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, Not azul, Factura.nro_factura)
            If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
        End If
    End Sub


    ''' <summary>
    ''' Must run after AsentarContableTodo's posting: it copies into each cheque movement the id of
    ''' the journal line linked in AsentarLinea and saves the movement in the session transaction.
    ''' </summary>
    Private Shared Sub InsertarMovimientosCheques()
        For Each cm In Factura.lst_FacturaLinea.Where(Function(l) l.Cheque_Movimiento.Cheque.id > 0).ToList
            cm.Cheque_Movimiento.libro_diario_id = cm.Cheque_Movimiento.LibroDiario.id
            cm.Cheque_Movimiento.InsertUpdate(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
        Next
    End Sub
    ''' <summary>
    ''' Records IVA-book exclusions for lines flagged by ExcluirIva. It finds the IVA book for the
    ''' period of the current date-time, creating one for the session's company when the lookup
    ''' leaves id 0. Each flagged line then gets a libro_iva_linea with time, user, journal-line id
    ''' and book id, plus a log row. It needs the lines' ids, so it runs after posting.
    ''' </summary>
    Private Shared Sub ExcluirLibroIva(lstDiario As List(Of libro_diario))
        If lstDiario.Exists(Function(x) x.Libro_Iva_Linea.excluir) Then
            Dim fecha = ClsMain.FechaHora
            Dim libroIva As New libro_iva
            libroIva.FillByPeriodo(ClsVariablesSesion.Instancia.getConn, fecha)
            If libroIva.id = 0 Then
                libroIva.empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                libroIva.Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
            End If

            For Each ld In lstDiario.FindAll(Function(x) x.Libro_Iva_Linea.excluir)
                With ld.Libro_Iva_Linea
                    .fechahora = fecha
                    .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                    .libro_diario_id = ld.id
                    .libro_iva_id = libroIva.id
                    .Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                    Dim ms As String = "EXCLUIR IVA COMPRA de " + Factura.v_PrefijoTipoNro + ". Usuario: " + ClsVariablesSesion.Instancia.Usuario.AyN
                    Dim l As New log("EXCLUIR IVA COMPRA", "libro_iva_linea", ld.Libro_Iva_Linea.libro_diario_id, ms)
                    l.Insert(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles each extra-currency row of the invoice: every row when M is 1, otherwise only rows
    ''' in M. It posts a debit on the account described MONEDA EXTRANJERA and an equal credit on the
    ''' supplier child account in that row's currency base. Each pair balances by itself and is
    ''' non-conciliated. First throws when no account has that description.
    ''' </summary>
    Private Shared Sub AsentarDeudaReal(ByVal M As moneda, Optional ByVal fechaCotizacion As Date = Nothing)
        'monedas extra
        Dim cuentaId As Integer = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.descripcion.ToUpper = "MONEDA EXTRANJERA").ToList.First.id
        Dim vencimiento As Date = IIf(Factura.vencimiento = CDate("1900-01-01 00:00:00"), Factura.fecha, Factura.vencimiento)
        For Each oMon As factura_extra In Factura.lst_FacturaExtra.Where(Function(fex) fex.moneda_id = M.id Or M.id = 1).ToList
            'vencimiento moneda
            Dim debe As Decimal = 0
            ' With payment details there is one pair per detail, carrying its due date and cuota:
            ' all details when M is 1, otherwise those in the row's currency base. Without details
            ' there is one pair for the row's Peso amount converted into M.
            If Factura.lst_PagoDetalle.Count > 0 Then
                For Each pagoDet As pago_detalle In Factura.lst_PagoDetalle.Where(Function(det) det.Forma_pago.Moneda.TienenMismaBase(oMon.Moneda) Or M.id = 1).ToList
                    If M.TienenMismaBase(pagoDet.Forma_pago.Moneda) Then
                        debe = pagoDet.importe
                    Else
                        If fechaCotizacion = Nothing Then
                            debe = M.CotizarDePeso(oMon.Moneda.Cotizar(pagoDet.importe))
                        Else
                            debe = M.CotizarDePesoAFecha(oMon.Moneda.CotizarAFecha(pagoDet.importe, fechaCotizacion), fechaCotizacion)
                        End If
                    End If

                    Dim cants = Factura.lst_PagoDetalle.FindAll(Function(x) x.cuota > 0).Count
                    Diario = New libro_diario(cuentaId, debe, 0, False, pagoDet.vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura, pagoDet.cuota, cants)
                    If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)

                    Dim cta = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(oMon.Moneda)).ToList.First.id
                    Diario = New libro_diario(cta, 0, debe, False, pagoDet.vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura, pagoDet.cuota, cants)
                    If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
                Next
            Else
                If fechaCotizacion = Nothing Then
                    debe = M.CotizarDePeso(oMon.v_ImportePeso)
                Else
                    debe = M.CotizarDePesoAFecha(oMon.v_ImportePesoAFecha(fechaCotizacion), fechaCotizacion)
                End If
                Diario = New libro_diario(cuentaId, debe, 0, False, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)

                Diario = New libro_diario(ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = 21100000 And c.Moneda.TienenMismaBase(oMon.Moneda)).ToList.First.id, 0, debe, False, vencimiento, Factura.proceso_id, Factura.entidad_id, M.id, True, Factura.nro_factura)
                If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Settles the debt with the first listed payment form. It debits the imputable supplier child
    ''' account, in M's base or, with a pass state, monedaDeuda's, for the invoice total under the
    ''' payment order's process. A clone of that debit then credits the same amount to the payment
    ''' form's account. First throws when no supplier child matches.
    ''' </summary>
    Private Shared Sub PagoPorCajaChica(ByVal M As moneda, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing, Optional ByVal monedaDeuda As moneda = Nothing, Optional ByVal fechaCotizacion As Date = Nothing)
        Dim cuentaId As Integer = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreProveedor.id And c.Moneda.TienenMismaBase(M) AndAlso c.imputable = "S").ToList.First.id
        Dim haber As Decimal = 0
        Dim conciliado As Boolean
        Dim vencimiento As Date = IIf(Factura.vencimiento = CDate("1900-01-01 00:00:00"), Factura.fecha, Factura.vencimiento)

        If concilAzul Is Nothing Then
            If fechaCotizacion = Nothing Then
                haber = Factura.v_TotalFactura
            Else
                haber = Factura.vTotalFacturaAFecha(fechaCotizacion)
            End If
            conciliado = Factura.conciliado
            monedaDeuda = M
        Else
            cuentaId = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.madre_id = CuentaMadreProveedor.id And c.Moneda.TienenMismaBase(monedaDeuda) AndAlso c.imputable = "S").ToList.First.id
            If fechaCotizacion = Nothing Then
                haber = M.CotizarDePeso(monedaDeuda.Cotizar(Factura.v_TotalFactura(monedaDeuda, concilAzul)))
            Else
                haber = M.CotizarDePesoAFecha(monedaDeuda.CotizarAFecha(Factura.v_TotalFactura(monedaDeuda, concilAzul), fechaCotizacion), fechaCotizacion)
            End If
            conciliado = concilAzul
        End If

        Diario = New libro_diario(cuentaId, haber, 0, conciliado, vencimiento, OrdenPago.proceso_id, Factura.entidad_id, M.id, Factura.v_real, Factura.nro_factura)
        If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)

        ' First throws on an empty list; CompraContableAzul calls this only when lstFormaPago has
        ' items.
        Dim FP As forma_pago = lstFormaPago.First
        'compraYUsaMonedaExtranjera es ara la moneda local
        If M.id = 1 And Not FP.Moneda.TienenMismaBase(monedaDeuda) Then
            ' When M is 1 and the payment form's currency base differs from the debt's, the
            ' currency purchase and use lines are added between the debit and the credit.
            CompraYUsaMonedaExtranjera(haber, monedaDeuda, M, conciliado)
        End If

        'Inicializo diario con las monedas que no son la nacional (para la i ra crear la fila en la libro_diario_valor)
        Diario = Diario.Clone
        With Diario
            .cuenta_id = FP.cuenta_id
            .debe = 0
            .haber = haber
        End With
        If Diario.v_Importe <> 0 Then lstDiario.Add(Diario)
    End Sub
    ''' <summary>
    ''' Adds the purchase and use of foreign currency for amount deuda. It posts a debit and a
    ''' credit of deuda on the MONEDA EXTRANJERA account, then a debit and a credit of deuda on the
    ''' account of the first EFECTIVO or METAL payment form in monedaDeuda's base. All four lines
    ''' are dated at the payment order's confirmation and booked to the branch's entity, so each
    ''' account's pair nets to zero.
    ''' </summary>
    Private Shared Sub CompraYUsaMonedaExtranjera(ByVal deuda As Decimal, ByVal monedaDeuda As moneda, ByVal M As moneda, Optional ByVal concilAzul As Nullable(Of Boolean) = Nothing)
        Dim diario = New libro_diario

        Dim conciliado As Boolean
        If concilAzul Is Nothing Then
            conciliado = Factura.conciliado
        Else
            conciliado = concilAzul
        End If

        'compra de moneda 
        Dim query As IEnumerable(Of forma_pago) = ClsEnumerados.Instancia.Formas_Pago.Where(Function(f) (f.tipo = "EFECTIVO" Or f.tipo = "METAL") And f.Moneda.TienenMismaBase(monedaDeuda))
        ' Without such a payment form nothing is added and an exception is thrown.
        If query IsNot Nothing AndAlso query.Count > 0 Then
            Dim fp As forma_pago = query.First
            Dim cta_ME As Integer = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.descripcion.ToUpper = "MONEDA EXTRANJERA").ToList.First.id

            diario = New libro_diario(cta_ME, deuda, 0, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If diario.v_Importe <> 0 Then lstDiario.Add(diario)

            diario = New libro_diario(cta_ME, 0, deuda, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If diario.v_Importe <> 0 Then lstDiario.Add(diario)

            'uso de moneda
            diario = New libro_diario(fp.cuenta_id, deuda, 0, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If diario.v_Importe <> 0 Then lstDiario.Add(diario)
            diario = New libro_diario(fp.cuenta_id, 0, deuda, conciliado, OrdenPago.confirmado, OrdenPago.proceso_id, ClsVariablesSesion.Instancia.Sucursal.entidad_id, M.id, True)
            If diario.v_Importe <> 0 Then lstDiario.Add(diario)
        Else
            Throw New Exception("No se pudo efectuar la compra de moneda al registrar el pago.")
        End If
    End Sub
#End Region

End Class
