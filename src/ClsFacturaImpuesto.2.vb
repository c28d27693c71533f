' Handles tax-payment invoices: it saves the invoice, its lines and its payments, lists
' collecting-agency suppliers, adjusts payment signs and due dates on screen, and reverses an
' invoice with an accounting counter-entry. GuardarPagoImpuesto saves the process, the invoice and
' its lines, then calls PersistirPagosImpuesto and CompraContable_nueva. PersistirPagosImpuesto
' reads Me.Factura rather than an argument, so Me.Factura must be the same invoice that was passed
' to GuardarPagoImpuesto. The entity properties create an empty object on first read, so callers
' never get Nothing from them. AnularFactura runs inside its own session transaction unless the
' caller passes one in.
Imports modEntities
Imports modFiscal
Imports modFunciones
Imports modTarjeta
Imports modTesoreria
Imports modReportes
Imports modPermisos
Imports modEstilos
Imports MySql.Data.MySqlClient
Imports modRecursos
Imports System.Data.OleDb
Imports System.Windows.Forms

''' <summary>
''' getConn, gettrn and FechaHora are called through Me but are not declared here, so they come from
''' ClsMain.
''' </summary>
Public Class ClsFacturaImpuesto
    Inherits ClsMain

    'Atributos
    '#############################################################################
#Region "Atributos"
    Dim lstDiario As List(Of libro_diario)
    Private _Factura As factura
    Private _FacturaLinea As factura_linea
    Private _Pago As pago
    Private _Proveedor As proveedor
    Private _descripcionLog As String
    Private _iFiscal As modFiscal.ClsFiscal
    Private _Fiscal As fiscal
    Private _FiscalLote As fiscal_lote
    ''' <summary>
    ''' Starts as an empty list, but the setter accepts Nothing, so the getter checks for Nothing
    ''' again.
    ''' </summary>
    Private _lstNCAnticipos As New List(Of factura)
    ''' <summary>
    ''' One tooltip instance is kept for the object's lifetime and reused by every
    ''' AdecuarVencimiento call.
    ''' </summary>
    Private ttpVencimiento As New ToolTip

#End Region
    '#############################################################################
    'Sub y Funciones
    '#############################################################################
#Region "Sub y Funciones"

#Region "Factura Imp"

    ''' <summary>
    ''' Lazy getter: reading the property before anything is assigned creates and keeps an empty
    ''' factura, so later reads return that same instance.
    ''' </summary>
    Public Property Factura() As factura
        Get
            If _Factura Is Nothing Then
                _Factura = New factura
            End If
            Return _Factura
        End Get
        Set(ByVal Value As factura)
            _Factura = Value
        End Set
    End Property

    Public Property FacturaLinea() As factura_linea
        Get
            If _FacturaLinea Is Nothing Then
                _FacturaLinea = New factura_linea
            End If
            Return _FacturaLinea
        End Get
        Set(ByVal Value As factura_linea)
            _FacturaLinea = Value
        End Set
    End Property

    Public Property Pago() As pago
        Get
            If _Pago Is Nothing Then
                _Pago = New pago
            End If
            Return _Pago
        End Get
        Set(ByVal Value As pago)
            _Pago = Value
        End Set
    End Property

    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(ByVal Value As proveedor)
            _Proveedor = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the entity properties, this one has no lazy default and returns Nothing until it is
    ''' set.
    ''' </summary>
    Public Property descripcionLog() As String
        Get
            Return _descripcionLog
        End Get
        Set(ByVal Value As String)
            _descripcionLog = Value
        End Set
    End Property

    ''' <summary>
    ''' Created on first use. GuardarPagoImpuesto only reaches it when renumbering a duplicate
    ''' number on a fiscal point of sale that is not EPSON_TICKET.
    ''' </summary>
    Public Property iFiscal() As modFiscal.ClsFiscal
        Get
            If _iFiscal Is Nothing Then
                _iFiscal = New modFiscal.ClsFiscal
            End If
            Return _iFiscal
        End Get
        Set(ByVal Value As modFiscal.ClsFiscal)
            _iFiscal = Value
        End Set
    End Property

    Public Property FiscalLote() As fiscal_lote
        Get
            If _FiscalLote Is Nothing Then
                _FiscalLote = New fiscal_lote
            End If
            Return _FiscalLote
        End Get
        Set(ByVal Value As fiscal_lote)
            _FiscalLote = Value
        End Set
    End Property

    Public Property Fiscal() As fiscal
        Get
            If _Fiscal Is Nothing Then
                _Fiscal = New fiscal
            End If
            Return _Fiscal
        End Get
        Set(ByVal Value As fiscal)
            _Fiscal = Value
        End Set
    End Property

    ''' <summary>
    ''' Retorna la lista de proveedores recaudadores.
    ''' Según el modelo de datos, la categoría padre se llama 'ORGANISMOS RECAUDADORES'
    ''' y sus categorías hijas (recursivamente) también se incluyen.
    ''' </summary>
    Public Function ListaProveedoresRecaudadores() As List(Of proveedor)
        Dim lstResultado As New List(Of proveedor)
        Dim lstCategorias = ClsEnumerados.Instancia.Proveedor_Categorias
        ' The name is trimmed and uppercased before comparing, so extra spaces or lowercase in the
        ' stored name still match. If several categories match, the first one wins.
        Dim categoriaPadre = lstCategorias.FirstOrDefault(Function(c) c.categoria.Trim.ToUpper = "ORGANISMOS RECAUDADORES")
        ' With no parent category, an empty list is returned and the database is not queried.
        If categoriaPadre Is Nothing Then
            Return lstResultado
        Else
            Dim lstCategoriaIds As New List(Of Integer)
            lstCategoriaIds.Add(categoriaPadre.id)
            ' Collects the parent id plus every descendant id. For example, parent 5 with children
            ' 7 and 9, where 9 has child 12, gives [5, 7, 9, 12].
            lstCategoriaIds.AddRange(ObtenerCategoriasHijas(lstCategorias, categoriaPadre.id))
            ' Only the category id list narrows this query; the other filter arguments are passed
            ' as empty strings, zero or False.
            lstResultado = modEntities.proveedor.FillListByFilter(Me.getConn, "", "", "", 0, "", False, lstCategoriaIds)
        End If
        ' Sorted by razon_social before returning. The empty-list case returns earlier without
        ' sorting.
        Return lstResultado.OrderBy(Function(x) x.razon_social).ToList
    End Function

    ''' <summary>
    ''' Devuelve recursivamente todos los IDs de categorías hijas
    ''' para una categoría padre dada, usando la lista de categorías.
    ''' </summary>
    Private Function ObtenerCategoriasHijas(ByVal lstCategorias As List(Of proveedor_categoria), ByVal padreId As Integer) As List(Of Integer)
        ' Walks the tree depth-first, so each child id comes right before its own descendants. It
        ' expects padre_id links to form a tree without cycles.
        Dim lstIds As New List(Of Integer)
        Dim lstHijas = lstCategorias.Where(Function(c) c.padre_id = padreId).ToList
        For Each hija In lstHijas
            lstIds.Add(hija.id)
            ' Recursion stops at categories that no other category names as padre_id.
            lstIds.AddRange(ObtenerCategoriasHijas(lstCategorias, hija.id))
        Next
        Return lstIds
    End Function

    ''' <summary>
    ''' Notas de Crédito con saldo disponible del mismo proveedor.
    ''' </summary>
    Public Property lstNCAnticipos() As List(Of factura)
        Get
            If _lstNCAnticipos Is Nothing Then
                _lstNCAnticipos = New List(Of factura)
            End If
            Return _lstNCAnticipos
        End Get
        Set(ByVal Value As List(Of factura))
            _lstNCAnticipos = Value
        End Set
    End Property

    Public Sub ImprimirFacturaImpuesto()

        ' The report is loaded from Me.Factura, not from a parameter, and the form is opened
        ' non-modally with Show.
        Dim frm As New FrmConsultaReports
        Dim rpt = New rptFacturaCompra

        rpt.CargarDatos(Me.Factura)
        frm.ReportViewer1.Report = rpt
        frm.ReportViewer1.RefreshReport()
        frm.Show()

    End Sub

    ''' <summary>
    ''' Persiste factura y líneas de facturación.
    ''' </summary>
    ''' <param name="Factura"></param>
    Public Sub GuardarPagoImpuesto(ByVal Factura As factura)

        ' The session connection and transaction are used for the invoice row itself. Other writes
        ' in this method use Me.getConn and Me.gettrn.
        Dim Cn = ClsVariablesSesion.Instancia.getConn
        Dim Trn = ClsVariablesSesion.Instancia.getTrn

        Try

            With Factura

                ' An existing invoice ("U") keeps its process and only refreshes number, date and
                ' observation. Any other state builds a new process from type, number, date and
                ' observation.
                If Factura.EstadoFila = "U" Then
                    .Proceso.comprobante = .nro_factura
                    .Proceso.fecha_operacion = .fecha
                    .Proceso.observacion = .observacion

                Else
                    .Proceso = New proceso(.tipo_factura, .nro_factura, .fecha, .observacion)
                End If

                ' The id returned by InsertUpdate is stored and then set again from Proceso.id two
                ' lines below.
                .proceso_id = .Proceso.InsertUpdate(Me.getConn, Me.gettrn)

                .entrega_local = True
                .proceso_id = .Proceso.id

                'Verifico si el comprobante está repetido
                If .get_nroRepetido(0) Then

                    With .Pto_vta
                        ' Fiscal points of sale with a configured fiscal printer take the
                        ' printer's last generated number plus one. EPSON_TICKET asks its own
                        ' class; every other brand goes through iFiscal.
                        If .vEsFiscal AndAlso .PtoVtaFiscal.pto_vta_id > 0 Then
                            If .PtoVtaFiscal.marca = "EPSON_TICKET" Then
                                Dim iEPSON As New ClsFiscalEPSONTICKET(Factura.Pto_vta)
                                ' The number is passed to CerosAIzq with width 8 and filler "0",
                                ' then joined to vNro with a "-".
                                Factura.nro_factura = Factura.Pto_vta.vNro & "-" & FuncUtiles.CerosAIzq(iEPSON.BuscarUltimoNroGenerado(Factura.tipo, "FACTURA") + 1, 8, "0", True)
                            Else
                                Factura.nro_factura = Factura.Pto_vta.vNro & "-" & FuncUtiles.CerosAIzq(iFiscal.getUltimoNroFactura(Factura) + 1, 8, "0", True)
                            End If
                        Else
                            ' The non-fiscal branch uses ReturnLastNro's value as returned, with
                            ' no +1, filtered by branch, type, conciliado and point of sale.
                            Factura.nro_factura = Factura.Pto_vta.vNro & "-" & FuncUtiles.CerosAIzq(Factura.ReturnLastNro(Factura.sucursal_id, Factura.tipo, Factura.conciliado, Factura.pto_vta_id), 8, "0", True)
                        End If
                    End With

                    .Proceso.comprobante = .nro_factura
                    .Proceso.InsertUpdate(Me.getConn, Me.gettrn)

                End If

                ' The invoice is saved only after its number is final, so the stored number and
                ' the process comprobante agree.
                .InsertUpdate(Cn, Trn)

                For Each Linea In .lst_FacturaLinea
                    ' Lines take the invoice id after InsertUpdate, so new invoices link their
                    ' lines to the just-saved row.
                    Linea.factura_id = .id

                    'Se carga el moneda_id. Esto se modificará cuando se aplique la multimoneda
                    If Linea.moneda_id = 0 Then Linea.moneda_id = 1

                    ' Lines marked "D" are deleted. Every other state is inserted or updated.
                    If Linea.EstadoFila = "D" Then Linea.Delete(Me.getConn, Me.gettrn) Else Linea.InsertUpdate(Me.getConn, Me.gettrn)
                Next

            End With

            ' Payment rows and the accounting entry are written only when at least one payment is
            ' not marked deleted. An invoice with no payments saves just the invoice and its
            ' lines.
            If Not Factura.lst_Pago Is Nothing AndAlso Factura.lst_Pago.Any(Function(p) p.EstadoFila <> "D") Then

                PersistirPagosImpuesto()

                Dim unaMoneda As New moneda
                ' Uses the first currency in the enumerated list; First throws if that list is
                ' empty.
                unaMoneda = ClsEnumerados.Instancia.lst_Moneda.First

                ClsCompraContable.CompraContable_nueva(Factura, unaMoneda, ClsVariablesSesion.Instancia)
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' inner. This method neither commits nor rolls back, so the caller owns the
            ' transaction.
            Throw New Exception("GuardarPagoImpuesto: " & ex.Message, ex)
        End Try

    End Sub

    Private Sub PagoImpuestoContable(ByVal unaFactura As factura)
        ' Por el momento no se implementa movimientos contables ni débito automáticos de otras cuentas en el pago de impuestos
    End Sub

    '#############################################################################
    'Pagos

    ''' <summary>
    ''' Persiste los pagos recibidos y sus billetes.
    ''' </summary>
    ''' <param name="Factura"></param>
    Private Sub PersistirPagosImpuestoIA(ByVal Factura As factura)

        ' Same payment-and-banknote loop as PersistirPagosImpuesto, but without per-type child
        ' rows, and it takes the invoice as an argument.
        Dim Cn = ClsVariablesSesion.Instancia.getConn
        Dim Trn = ClsVariablesSesion.Instancia.getTrn

        Dim ahora As Date = Now

        ' A missing payment list ends the method with nothing written.
        If Factura.lst_Pago Is Nothing Then Exit Sub

        Dim l_Pago As IEnumerator(Of pago)
        Dim Pago_i As pago

        ' Deleted payments are filtered out before iterating.
        l_Pago = Factura.lst_Pago.Where(Function(x) x.EstadoFila <> "D").GetEnumerator

        'Repetitiva de pagos de la factura
        While l_Pago.MoveNext

            Pago_i = l_Pago.Current

            Try

                Pago_i.factura_id = Factura.id
                Pago_i.proceso_id = Factura.proceso_id
                Pago_i.Insert(Cn, Trn)

                'Billete
                If HasProperty(Pago_i, "v_lst_Billete") AndAlso Pago_i.v_lst_Billete IsNot Nothing Then
                    For Each billete In Pago_i.v_lst_Billete
                        billete.InsertUpdate(Cn, Trn)

                        'billetes_movimiento
                        Dim movi_billete As New billete_movimiento
                        ' A change-giving payment (vuelto) moves banknotes out of the till as
                        ' "EGRESO". Every other payment brings them in as "INGRESO".
                        movi_billete.tipo = If(Pago_i.vuelto = True, "EGRESO", "INGRESO")
                        movi_billete.proceso_id = Factura.proceso_id
                        movi_billete.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        movi_billete.billete_id = billete.id

                        movi_billete.Insert(Cn, Trn)
                    Next
                End If

            Catch ex As Exception
                ' The error names the payment id when it can be read, or "<sin id>" otherwise, and
                ' keeps the original exception as inner.
                Throw New Exception("Error PersistirPagosImpuesto - Pago ID: " & If(Pago_i IsNot Nothing AndAlso HasProperty(Pago_i, "id"), Pago_i.id.ToString, "<sin id>") & " - " & ex.Message, ex)

            End Try

        End While

    End Sub

    ''' <summary>
    ''' Persiste los pagos recibidos y calcula los gastos.
    ''' </summary>
    Public Sub PersistirPagosImpuesto()
        ' One timestamp is taken up front, so every movement written in this run shares the same
        ' fechahora.
        Dim ahora As Date = Me.FechaHora
        Dim fact = Me.Factura
        ' Card cost calculation messages are gathered here and shown together in one warning after
        ' the loop.
        Dim errores As String = ""
        Dim calculosTarjeta As New ClsCalculos(ClsVariablesSesion.Instancia)
        ' Requires Me.Factura.lst_Pago to be non-null. Payments marked "D" are skipped.
        For Each Pago_i In fact.lst_Pago.FindAll(Function(x) x.EstadoFila <> "D")

            Pago_i.factura_id = fact.id
            Pago_i.proceso_id = fact.proceso_id
            ' The payment is inserted first so that Pago_i.id exists for every child row written
            ' below.
            Pago_i.Insert(Me.getConn, Me.gettrn)


            ' Dispatch is by uppercased payment type and the first match wins. The cheque branch
            ' uses Contains, so any type that includes "CHEQUE" lands there.
            If Pago_i.Forma_pago.tipo.ToUpper = "TARJETA" Then

                'CUPONES DE TARJETA
                Pago_i.PagoTarjeta.fecha = fact.fecha
                Pago_i.PagoTarjeta.pago_id = Pago_i.id
                ' The coupon's due date is its collection date as computed by FechadeCobro.
                Pago_i.PagoTarjeta.vencimiento = Pago_i.PagoTarjeta.FechadeCobro
                Pago_i.PagoTarjeta.pago_tarjeta_id = Pago_i.PagoTarjeta.Pago_Tarjeta.id
                Pago_i.PagoTarjeta.Insert(Me.getConn, Me.gettrn)

                'Si el pago tiene un lote asociado, persisto el último número de posnet generado
                If Pago_i.PagoTarjeta.Lote_.posnet_id > 0 Then
                    ClsPago.GuardarUltimoPosnet(Pago_i.PagoTarjeta.Lote_.posnet_id)
                End If

                'CLAVE FORANEA
                Dim mov As New movimiento_comprobante
                mov.fechahora = ahora
                mov.pago_tarjeta_id = Pago_i.PagoTarjeta.id
                mov.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                mov.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                mov.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                mov.proceso_id = Pago_i.proceso_id
                mov.caja_operacion_id = fact.Proceso.caja_operacion_id

                mov.Insert(Me.getConn, Me.gettrn)

                'INSERTO LOS GASTOS DE TARJETA
                Try
                    ' The calculation fills lst_TarjetaCuponGastos. Each cost whose perception has
                    ' id 0 gets that perception inserted first, so the cost row can point to it.
                    Dim resCalcular = calculosTarjeta.CalcularGastosCupon(Pago_i.PagoTarjeta)
                    For Each gastosTarjeta In Pago_i.PagoTarjeta.lst_TarjetaCuponGastos
                        If gastosTarjeta.tarjeta_percepcion_id = 0 Then
                            gastosTarjeta.tarjeta_percepcion_id = gastosTarjeta.Tarjeta_Percepcion.Insert(Me.getConn, Me.gettrn)
                        End If
                        gastosTarjeta.Insert(Me.getConn, Me.gettrn)
                    Next
                    ' Any non-blank message from the calculation is added to errores instead of
                    ' stopping the save.
                    If resCalcular.Trim <> "" Then
                        errores += resCalcular & vbNewLine
                    End If
                Catch ex As Exception

                End Try

            ElseIf Pago_i.Forma_pago.tipo.ToUpper.Contains("CHEQUE") Then 'CHEQUES

                ' The cheque is inserted first, and its returned id becomes the movement's
                ' cheque_id.
                Pago_i.ChequeMovimiento.cheque_id = Pago_i.ChequeMovimiento.Cheque.Insert(Me.getConn, Me.gettrn)
                Pago_i.ChequeMovimiento.pago_id = Pago_i.id
                Pago_i.ChequeMovimiento.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                Pago_i.ChequeMovimiento.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                Pago_i.ChequeMovimiento.fechahora = ahora
                Pago_i.ChequeMovimiento.caja_operacion_id = fact.Proceso.caja_operacion_id
                Pago_i.ChequeMovimiento.Insert(Me.getConn, Me.gettrn)

            ElseIf Pago_i.Forma_pago.tipo.ToUpper = "CTA CTE" Then

                Pago_i.PagoCtaCte.pago_id = Pago_i.id
                Pago_i.PagoCtaCte.Insert(Me.getConn, Me.gettrn)

            ElseIf Pago_i.Forma_pago.tipo.ToUpper = "VALE" Then

                Pago_i.PagoVale.pago_id = Pago_i.id
                Pago_i.PagoVale.Insert(Me.getConn, Me.gettrn)

                ' Vale lines are inserted only after the vale itself, because each line needs
                ' PagoVale.id.
                For Each l As pago_vale_linea In Pago_i.PagoVale.lstPagoValeLinea
                    l.pago_vale_id = Pago_i.PagoVale.id
                    l.Insert(Me.getConn, Me.gettrn)
                Next

                Dim mov As New movimiento_comprobante
                mov.fechahora = ahora
                mov.pago_vale_id = Pago_i.PagoVale.id
                mov.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                mov.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                mov.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                mov.proceso_id = Pago_i.proceso_id
                mov.caja_operacion_id = fact.Proceso.caja_operacion_id

                mov.Insert(Me.getConn, Me.gettrn)

            ElseIf Pago_i.Forma_pago.tipo.ToUpper = "RETENCION" Then

                '------------------
                ' RETENCIONES
                '------------------

                Pago_i.PagoRetencion.pago_id = Pago_i.id
                Pago_i.PagoRetencion.Insert(Me.getConn, Me.gettrn)

            ElseIf Pago_i.Forma_pago.tipo.ToUpper = "CUENTA DIGITAL" Or Pago_i.Forma_pago.tipo.ToUpper = "PAGOTIC" Then

                ' Both digital payment types share the PagoDigital child row.
                Pago_i.PagoDigital.pago_id = Pago_i.id
                Pago_i.PagoDigital.Insert(Me.getConn, Me.gettrn)

            End If

            'Ahora los billetes del pago
            For Each Billete In Pago_i.v_lst_Billete

                Billete.InsertUpdate(Me.getConn, Me.gettrn)

                'Guardo el movimiento del billete
                Dim movi_billete As New billete_movimiento

                If Pago_i.vuelto = True Then
                    movi_billete.tipo = "EGRESO"
                Else
                    movi_billete.tipo = "INGRESO"
                End If

                movi_billete.proceso_id = fact.proceso_id
                movi_billete.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                movi_billete.billete_id = Billete.id
                movi_billete.Insert(Me.getConn, Me.gettrn)
            Next

            '---------------
            'Transferencia 
            '---------------
            If Pago_i.PagoCuenta.banco_sucursal_cuenta_id > 0 OrElse Pago_i.Forma_pago.tipo.ToUpper = "TRANSFERENCIA CRUZADA" OrElse Pago_i.Forma_pago.tipo.ToUpper = "MERCADOPAGO QR" Then

                Pago_i.PagoCuenta.pago_id = Pago_i.id
                Pago_i.PagoCuenta.Insert(Me.getConn, Me.gettrn)

                ' Only "TRANSFERENCIA A RENDIR" also gets a cash-movement row tied to the account
                ' payment.
                If Pago_i.Forma_pago.tipo.ToUpper = "TRANSFERENCIA A RENDIR" Then

                    'CLAVE FORANEA
                    Dim mov As New movimiento_comprobante
                    mov.fechahora = ahora
                    mov.pago_cuenta_id = Pago_i.PagoCuenta.id
                    mov.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    mov.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                    mov.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                    mov.proceso_id = Pago_i.proceso_id
                    mov.caja_operacion_id = fact.Proceso.caja_operacion_id

                    mov.Insert(Me.getConn, Me.gettrn)

                End If

                If Pago_i.Forma_pago.tipo.ToUpper = "TRANSFERENCIA CRUZADA" Then
                    'Creo la orden de pago ACÁ
                    Pago_i.PagoCuenta.orden_pago_id = 0
                    GenerarOrdenPagoProveedor(Pago_i, Factura)
                End If

            End If

        Next
        ' The warning lists the invoice number followed by every collected cupon message.
        If errores.Trim <> "" Then
            errores = "** Errores de Cálculos de Cupones - Factura Nro " & fact.nro_factura & " **" & vbNewLine & vbNewLine & errores
            MessageBox.Show(errores, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

#End Region

#Region "Funciones Contables"


    ''' <returns>Cuenta de solo imputación (facil o identificadora) que recibe el impuesto</returns>
    Private Function ObtenerCuentaGastoImpuesto(ByVal fl As factura_linea) As String
        ' tipo_impuesto is read by reflection. A known tax type returns its own fixed account
        ' code; an unknown value, or a line without that property, gets the same fallback code.
        Dim tipoImpuesto As String = ""
        If HasProperty(fl, "tipo_impuesto") Then
            tipoImpuesto = CStr(GetObjectProperty(fl, "tipo_impuesto")).ToUpper
            Select Case tipoImpuesto
                Case "GANANCIAS"
                    Return "5.01.01.01"
                Case "IIBB"
                    Return "5.02.02.01"
                Case "CONTRIBUCION_PATRONAL"
                    Return "5.03.01.01"
                Case Else
                    Return "5.99.99.01"
            End Select
        Else
            Return "5.99.99.01"
        End If
    End Function

    ''' <returns>Cuenta de IVA según alícuota</returns> 
    Private Function ObtenerCuentaIVA(fl As factura_linea) As String
        ' Returns one fixed account code whatever the line's rate.
        Return "2.01.01.01"
    End Function

    ''' <returns>Cuenta de cobro según forma de pago</returns>
    Private Function ObtenerCuentaPorFormaPago(p As pago) As String

    End Function
    ''' <returns>Cuenta contable asociada al proveedor</returns>
    Private Function ObtenerCuentaProveedor(proveedor_id As Integer) As String

    End Function

    ''' <summary>
    ''' Retorna la suma de todos los pagos vinculados a la factura impuesto.
    ''' </summary>
    Private Function TotalPagosFactura(f As factura) As Decimal
        ' No payment list gives 0. Otherwise it sums importe over the payments not marked "D": for
        ' example 100, 50 (deleted) and 30 give 130.
        If f.lst_Pago Is Nothing Then Return 0D
        Return f.lst_Pago.Where(Function(p) p.EstadoFila <> "D").Sum(Function(p) If(HasProperty(p, "importe"), GetDecimalProperty(p, "importe"), 0D))
    End Function

    ''' <summary>
    ''' Calcula el importe total a pagar en una factura que no trae la propiedad Total.
    ''' Suma el importe_total de cada línea y el iva si existe.
    ''' </summary>
    ''' <param name="f">Factura a calcular</param>
    ''' <returns>Importe total calculado</returns>
    Private Function CalcularTotalFactura(f As factura) As Decimal
        ' A Total property on the invoice wins outright, with no rounding. Otherwise the total is
        ' built from the lines.
        If HasProperty(f, "Total") Then
            Return GetDecimalProperty(f, "Total")
        End If
        Dim total As Decimal = 0D
        If f.lst_FacturaLinea IsNot Nothing Then
            For Each linea As factura_linea In f.lst_FacturaLinea
                If linea.EstadoFila <> "D" Then
                    ' Each live line adds importe_total, or importe if importe_total is absent,
                    ' plus iva_importe when present.
                    If HasProperty(linea, "importe_total") Then
                        total += GetDecimalProperty(linea, "importe_total")
                    ElseIf HasProperty(linea, "importe") Then
                        total += GetDecimalProperty(linea, "importe")
                    End If
                    If HasProperty(linea, "iva_importe") Then
                        total += GetDecimalProperty(linea, "iva_importe")
                    End If
                End If
            Next
        End If
        ' Rounds half away from zero, so 100.005 + 21 = 121.005 becomes 121.01.
        Return Math.Round(total, 2, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' Reflection by exact, case-sensitive name over public properties. A Nothing object reports
    ''' False.
    ''' </summary>
    Private Function HasProperty(obj As Object, propName As String) As Boolean
        If obj Is Nothing Then Return False
        Return obj.GetType().GetProperty(propName) IsNot Nothing
    End Function

    Private Function GetObjectProperty(obj As Object, propName As String) As Object
        If obj Is Nothing Then Return Nothing
        Dim prop = obj.GetType().GetProperty(propName)
        If prop Is Nothing Then Return Nothing
        Return prop.GetValue(obj, Nothing)
    End Function

    ''' <summary>
    ''' Missing properties, Nothing values and values that Convert.ToDecimal rejects all read as 0.
    ''' </summary>
    Private Function GetDecimalProperty(obj As Object, propName As String) As Decimal
        Dim val = GetObjectProperty(obj, propName)
        If val Is Nothing Then Return 0D
        Try
            Return Convert.ToDecimal(val)
        Catch ex As Exception
            Return 0D
        End Try
    End Function

    '#############################################################################

    ''' <summary>Crea la Orden de Pago de las facturas pagadas con transferencia bancaria</summary>
    Private Sub GenerarOrdenPagoProveedor(lp As pago, f As factura)
        Try


        Catch ex As Exception
            Throw
        End Try

    End Sub
    Private Sub InsertarMovimientosCheques()

    End Sub

#End Region

    'Actualizar grilla
    Public Sub ActualizarGrilla(ByVal dgv As DataGridView)

        ' Binds the grid to the current invoice's line source. Reading Me.Factura creates an empty
        ' invoice if none is set.
        dgv.DataSource = Me.Factura.getSourceLineas

    End Sub

    Public Sub AdecuarImportePago()

        'Modificación del importe del pago
        With Me.Factura

            ' Keeps signs consistent: credit notes carry negative amounts and every other type
            ' positive ones. For example, a credit note at 500 becomes -500 and an invoice at -200
            ' becomes 200. Zero is left unchanged.
            If (.tipo_factura = "NOTA DE CREDITO" And Me.Pago.importe > 0) Or _
                (.tipo_factura <> "NOTA DE CREDITO" And Me.Pago.importe < 0) Then

                Me.Pago.importe *= -1

                'Ademas si es un cheque

                If Me.Pago.Forma_pago.tipo = "CHEQUE TERCERO" OrElse Me.Pago.Forma_pago.tipo.ToUpper = "E-CHEQ CHEQUE TERCERO" Then
                    ' For third-party cheques, the cheque amount follows the flipped payment
                    ' amount so both keep the same sign.
                    Me.Pago.ChequeMovimiento.Cheque.importe = Me.Pago.importe
                End If

            End If

        End With

    End Sub

#Region "Vencimientos"

    Public Sub AdecuarVencimiento(ByRef dtpVencimiento As DateTimePicker, ByVal fechaFactura As Date, ByVal actualizarPorCtaCte As Boolean)
        ' The on-screen value is read before MinDate is changed, so the comparison below uses what
        ' the user had.
        Dim vtoEnPantalla As Date = dtpVencimiento.Value
        dtpVencimiento.MinDate = fechaFactura.Date

        ' The override applies only when the caller asks for it and there is a live "CTA CTE"
        ' payment whose aplicable contains "CLIENTE". Factura.lst_Pago must not be Nothing.
        Dim enPantallaEsVtoDeFactura As Boolean = If(actualizarPorCtaCte = True, Factura.lst_Pago.Exists(Function(x) x.EstadoFila <> "D" AndAlso x.Forma_pago.tipo = "CTA CTE" AndAlso x.Forma_pago.aplicable.ToUpper.Contains("CLIENTE")), False)

        If enPantallaEsVtoDeFactura Then
            Dim vtoFactura As Date = Factura.vPrimerPagoCtaCte.vencimiento

            ' 1) Si en pantalla NO es el vto de la factura, lo pisamos sin importar quién lo puso
            If vtoEnPantalla <> vtoFactura Then
                ' The picker is overwritten with the first cuenta corriente payment's due date.
                ' The tooltip tells the user why and stays for 4000 ms.
                dtpVencimiento.Value = vtoFactura
                ' Alerta
                ttpVencimiento.IsBalloon = False
                ttpVencimiento.ToolTipTitle = "Vencimiento actualizado por Cta Cte"
                ttpVencimiento.ToolTipIcon = ToolTipIcon.Info
                ttpVencimiento.ShowAlways = True
                ttpVencimiento.Show("Se cambió al vencimiento de la cuenta corriente.", dtpVencimiento, 4000)
            End If
        End If

    End Sub


#End Region

#Region "Lotes/Fiscales"

    Public Sub PersistirLotesTarjetas()

        Dim ClsLote As New ClsLote

        'Lista de lotes para controlar que no se genere más de un lote con el mismo numero
        Dim lstLotes As New List(Of lote)

        'Asigna lotes, creando o no, al pago_tarjeta
        For Each pag In Factura.lst_Pago.Where(Function(p) p.Forma_pago.tipo.ToLower.Contains("tarjeta"))

            ' Coupons that already have a lote_id are left as they are.
            If pag.PagoTarjeta.lote_id = 0 Then

                'Si el lote ya fue creado ya en la lista que controla esto
                Dim ls As lote = lstLotes.Find(Function(l) l Is pag.PagoTarjeta.Lote_)

                If ls Is Nothing Then 'Si el lote no fue creado todavia, lo inserto

                    'Si el nro de lote es cero, es que es el que genera el sistema
                    If pag.PagoTarjeta.Lote_.nro_lote > 0 Then
                        ClsLote.Lote = pag.PagoTarjeta.Lote_
                        ClsLote.PersistirLote(Me.getConn, Me.gettrn)

                        'anoto el lote en la lista
                        lstLotes.Add(pag.PagoTarjeta.Lote_)
                    Else
                        Continue For
                    End If

                Else
                    ClsLote.Lote = ls
                End If

                'Asigno el lote al cupón
                pag.PagoTarjeta.lote_id = ClsLote.Lote.id
                pag.PagoTarjeta.lote = ClsLote.Lote.nro_lote

            End If

        Next

    End Sub

    Public Sub PersistirLoteFiscal()
        With Me.Factura
            'Si es factura fiscal debo tener el lote cargado
            If (.tipo = "T" OrElse (.Pto_vta.vEsFiscal And Not (.Pto_vta.v_FEWebService))) AndAlso .conciliado Then
                If Me.FiscalLote.id = 0 Then
                    Throw New Exception("Los lotes fiscales estan deshabilitados")
                End If
            End If
        End With

    End Sub

#End Region

    Public Function AnularFactura(Optional ByRef _tran As MySqlTransaction = Nothing)

        ' If the user lacks this permission, the function reaches its end without a Return and
        ' yields Nothing rather than False.
        If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "ANULAR FACTURA PAGO IMPUESTO", True, "", "Creado dinamicamente, agregar descripcion") Then
            Dim FuncionRetorno = False
            Dim caja_operacion_id As Integer = 0

            'Verificamos si hay que controlar que la caja esté abierta
            If caja.UsaControlDeCaja() Then

                Dim operacion = modTesoreria.ClsCaja.OperacionQueAfectaACaja(ClsVariablesSesion.Instancia.Sucursal)
                If operacion Is Nothing OrElse operacion.id = 0 Then
                    Return False
                End If

                caja_operacion_id = operacion.id
            End If

            'Valido el parametro obligatorio
            Dim observacion = ""
            If observacion = "" Then
                ' The reason is mandatory: cancelling the dialog returns False before any
                ' transaction starts. The entered text comes back in Tag.
                Dim frmMotivo As New FrmIngresar("Indique el motivo de la anulación.", "Motivo", "", "V"c, 0D, True, True)
                ClsEstilo.AplicarEstilo(frmMotivo, ClsVariablesSesion.Instancia)
                With frmMotivo
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        observacion = .Tag
                    Else
                        Return False
                    End If
                End With
            End If


            Using cmd As New MySqlCommand

                'Inicio de transacción
                If _tran Is Nothing Then ClsVariablesSesion.Instancia.IniciarTrn()

                Try

                    With Me.Factura

                        'Verifico que haya pagos con cupones de tarjeta
                        If .lst_Pago.Exists(Function(x) x.Forma_pago.tipo = "TARJETA") Then
                            If MessageBox.Show("La factura contiene pagos con Tarjeta. Estos cupones serán eliminados. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Throw New Exception("Operación cancelada.")
                            End If
                        End If

                        'Verifico que haya pagos con cheques
                        If .lst_Pago.Exists(Function(x) x.Forma_pago.tipo.Contains("CHEQUE")) Then
                            If MessageBox.Show("La factura contiene pagos con Cheques. Estos cheques serán eliminados. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Throw New Exception("Operación cancelada.")
                            End If
                        End If

                        If .lst_FacturaLinea.Exists(Function(x) x.Cheque_Movimiento.cheque_id > 0) Then
                            If MessageBox.Show("La nota de débito contiene un cheque rechazado. Se va a deshacer el movimiento de rechazo del cheque. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Throw New Exception("Operación cancelada.")
                            End If
                        End If

                        ' The log and process text include number, date, entity, total and the
                        ' reason typed by the user.
                        Dim obs As String = "ANULACION FACTURA PAGO IMPUESTO " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura & ". Motivo: " & observacion
                        Dim log_anul = New modEntities.log("ANULACION FACTURA PAGO IMPUESTO", "factura", obs)
                        log_anul.setAdicional("id", .id)
                        log_anul.Insert(Me.getConn, Me.gettrn)

                        'Creo un proceso en el libro diario para luego anular asiento contable
                        Dim procesoAnulacion As New proceso("ANULACION FACTURA PAGO IMPUESTO", .nro_factura, .fecha, "")
                        procesoAnulacion.observacion = obs
                        procesoAnulacion.caja_operacion_id = caja_operacion_id
                        procesoAnulacion.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id

                        ' The new annulment process's id returned by Insert is stored in anulado
                        ' and saved by the Update call below.
                        .anulado = procesoAnulacion.Insert(Me.getConn, Me.gettrn)

                        procesoAnulacion.lst_libro_diario = libro_diario.FillListByProceso(.proceso_id, Me.getConn)
                        Dim la As New List(Of libro_diario)

                        ' Every journal row of the original process is cloned with debe and haber
                        ' negated, id 0 so it inserts as new, and the annulment process as owner.
                        ' For example, debe 100 becomes -100, so the two entries cancel out.
                        For Each ld In procesoAnulacion.lst_libro_diario
                            Dim l As libro_diario = ld.Clone
                            l.haber *= -1
                            l.debe *= -1
                            l.id = 0
                            l.proceso_id = procesoAnulacion.id
                            la.Add(l)
                        Next

                        libro_diario.AsientoContableTodo(la, Me.getConn, Me.gettrn)

                        .Update(Me.getConn, Me.gettrn)

                        ' Every payment has its card coupon movements and coupon, its cheque
                        ' movements and cheque deleted, whatever the payment type.
                        For Each uPnAV As pago In .lst_Pago

                            '---------------------------------------------
                            'Pago con Tarjeta
                            '---------------------------------------------
                            For Each mc In uPnAV.PagoTarjeta.lst_MovimientoComprobante
                                mc.Delete(Me.getConn, Me.gettrn)
                            Next

                            uPnAV.PagoTarjeta.Delete(Me.getConn, Me.gettrn)

                            '---------------------------------------------
                            'Pago con cheques
                            '---------------------------------------------
                            For Each ch_mov In uPnAV.ChequeMovimiento.Cheque.lstChequeMovimiento
                                ch_mov.Delete(Me.getConn, Me.gettrn)
                            Next

                            uPnAV.ChequeMovimiento.Cheque.Delete(Me.getConn, Me.gettrn)

                            ' A transfer that produced a payment order gets that order annulled
                            ' through ClsLiquidacionProv.
                            If uPnAV.PagoCuenta.id > 0 AndAlso uPnAV.PagoCuenta.orden_pago_id > 0 Then

                                Dim ClsLiqP As New ClsLiquidacionProv
                                ClsLiqP.OrdenPago = uPnAV.PagoCuenta.OrdenPago
                                ClsLiqP.AnularOrdenDePago()

                            End If

                        Next

                    End With

                    ' With its own transaction, the method commits and returns True. On error it
                    ' rolls back, shows the message and returns False.
                    If _tran Is Nothing Then ClsVariablesSesion.Instancia.getTrn.Commit()
                    FuncionRetorno = True

                Catch ex As Exception
                    If _tran Is Nothing Then
                        ClsVariablesSesion.Instancia.getTrn.Rollback()
                        MessageBox.Show(ex.Message)
                    Else
                        ' With a caller's transaction, only the message is rethrown, leaving
                        ' rollback to the caller.
                        Throw New Exception(ex.Message)
                    End If
                End Try

            End Using
            Return FuncionRetorno
        End If
    End Function
#End Region
End Class
