' Saves and voids tax-payment purchase invoices and their payments, and holds small UI helpers
' used while such an invoice is edited. GuardarPagoImpuesto writes the process record, a fresh
' number when the current one is repeated, the invoice and its lines, then calls
' PersistirPagosImpuesto and the accounting entry. PersistirPagosImpuesto reads the Factura
' property rather than a parameter, so that property must hold the same invoice and already carry
' its id and proceso_id. AnularFactura logs the voiding, records a voiding process, posts negated
' copies of the original journal entries and deletes card and cheque records inside one
' transaction. The entity properties create an empty object on first read, and the save path
' neither commits nor rolls back.
Imports modEntities
Imports modFiscal
Imports modFunciones
Imports modReportes
Imports modTesoreria
Imports modPermisos
Imports modEstilos
Imports Telerik.Reporting
Imports modReportes.Reportes
Imports MySql.Data.MySqlClient

Public Class ClsFacturaImpuesto
    Inherits ClsMain

    Private lstDiario As List(Of libro_diario)

    Private _Factura As factura
    ''' <summary>
    ''' The getter creates an empty factura on first read, so callers never receive Nothing;
    ''' assigning Nothing makes the next read create a new empty one. FacturaLinea, Pago, Proveedor,
    ''' iFiscal, FiscalLote and Fiscal follow the same pattern.
    ''' </summary>
    Public Property Factura() As factura
        Get
            If _Factura Is Nothing Then _Factura = New factura
            Return _Factura
        End Get
        Set(ByVal value As factura)
            _Factura = value
        End Set
    End Property

    Private _FacturaLinea As factura_linea
    Public Property FacturaLinea() As factura_linea
        Get
            If _FacturaLinea Is Nothing Then _FacturaLinea = New factura_linea
            Return _FacturaLinea
        End Get
        Set(ByVal value As factura_linea)
            _FacturaLinea = value
        End Set
    End Property

    Private _Pago As pago
    Public Property Pago() As pago
        Get
            If _Pago Is Nothing Then _Pago = New pago
            Return _Pago
        End Get
        Set(ByVal value As pago)
            _Pago = value
        End Set
    End Property

    Private _Proveedor As proveedor
    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _descripcionLog As String
    Public Property descripcionLog() As String
        Get
            Return _descripcionLog
        End Get
        Set(value As String)
            _descripcionLog = value
        End Set
    End Property

    Private _iFiscal As ClsFiscal
    ''' <summary>
    ''' Used by GuardarPagoImpuesto to read the last number issued by a fiscal printer whose marca
    ''' is not EPSON_TICKET.
    ''' </summary>
    Public Property iFiscal As ClsFiscal
        Get
            If _iFiscal Is Nothing Then _iFiscal = New ClsFiscal
            Return _iFiscal
        End Get
        Set(value As ClsFiscal)
            _iFiscal = value
        End Set
    End Property

    Private _FiscalLote As fiscal_lote
    ''' <summary>
    ''' PersistirLoteFiscal checks this lot's id; when no lot was assigned, the lazily created
    ''' object is the one checked.
    ''' </summary>
    Public Property FiscalLote() As fiscal_lote
        Get
            If _FiscalLote Is Nothing Then _FiscalLote = New fiscal_lote
            Return _FiscalLote
        End Get
        Set(ByVal value As fiscal_lote)
            _FiscalLote = value
        End Set
    End Property

    Private _Fiscal As fiscal
    Public Property Fiscal() As fiscal
        Get
            If _Fiscal Is Nothing Then _Fiscal = New fiscal
            Return _Fiscal
        End Get
        Set(ByVal value As fiscal)
            _Fiscal = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the suppliers whose category is the one named ORGANISMOS RECAUDADORES or any
    ''' category below it, sorted by razon_social. The name match ignores surrounding spaces and
    ''' letter case. When no category matches, an empty list is returned without querying. Example:
    ''' if that category has id 10, its children are 11 and 12, and 12 has child 13, the id list
    ''' passed to FillListByFilter is 10, 11, 12, 13.
    ''' </summary>
    Public Function ListaProveedoresRecaudadores() As List(Of proveedor)
        Dim listaProv As New List(Of proveedor)()
        Dim lstCategorias As List(Of proveedor_categoria) = modEntities.ClsEnumerados.Instancia.Proveedor_Categorias

        ' Buscar la categoría "Organismos Recaudadores"
        Dim categoriaOrganismoRecau = lstCategorias.FirstOrDefault(Function(c) c.categoria.Trim().ToUpper() = "ORGANISMOS RECAUDADORES")

        If categoriaOrganismoRecau Is Nothing Then
            Return listaProv ' No existe la categoría
        End If

        ' Obtener IDs de categorías: la principal y todas las hijas recursivamente
        Dim idsCategorias As New List(Of Integer)
        idsCategorias.Add(categoriaOrganismoRecau.id)
        idsCategorias.AddRange(ObtenerCategoriasHijas(lstCategorias, categoriaOrganismoRecau.id))

        ' Obtener proveedores que estén en las categorías encontradas
        Return proveedor.FillListByFilter(getConn, "", "", "", 0, "", False, idsCategorias).OrderBy(Function(x) x.razon_social).ToList()
    End Function

    ''' <summary>
    ''' Collects descendant ids depth-first: each child's id is added before the ids of its own
    ''' children. It relies on padre_id links forming a tree; a category reachable from itself would
    ''' recurse until the stack overflows. A parent with no children yields an empty list.
    ''' </summary>
    Private Function ObtenerCategoriasHijas(lstCategorias As List(Of proveedor_categoria), padreId As Integer) As List(Of Integer)
        Dim idsHijas As New List(Of Integer)
        ' Buscar hijos directos
        Dim hijos = lstCategorias.Where(Function(c) c.padre_id = padreId).ToList()
        For Each hijo In hijos
            idsHijas.Add(hijo.id)
            ' Buscar hijos del hijo (recursividad)
            idsHijas.AddRange(ObtenerCategoriasHijas(lstCategorias, hijo.id))
        Next
        Return idsHijas
    End Function

    Private _lstNCAnticipos As List(Of factura) = New List(Of factura)
    Public Property lstNCAnticipos() As List(Of factura)
        Get
            If _lstNCAnticipos Is Nothing Then _lstNCAnticipos = New List(Of factura)
            Return _lstNCAnticipos
        End Get
        Set(ByVal value As List(Of factura))
            _lstNCAnticipos = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the current Factura property into an rptFacturaCompra report and shows it in a
    ''' non-modal viewer window; the invoice is not saved first.
    ''' </summary>
    Public Sub ImprimirFacturaImpuesto()
        Dim frm As New FrmConsultaReports
        Dim rpt As New rptFacturaCompra
        rpt.CargarDatos(Me.Factura)
        frm.ReportViewer1.Report = rpt
        frm.ReportViewer1.RefreshReport()
        frm.Show()
    End Sub

    ''' <summary>
    ''' Order matters: the process record is saved first because the invoice stores its id, then the
    ''' invoice, whose id the lines and payments copy, then payments and the accounting entry.
    ''' Payment persistence reads the Factura property, not this parameter, so callers set that
    ''' property to the same invoice. Errors are rethrown with the method name prefixed and the
    ''' original kept as inner exception.
    ''' </summary>
    Public Sub GuardarPagoImpuesto(ByVal Factura As factura)

        Dim thisConn As MySqlConnection = ClsVariablesSesion.Instancia.getConn()
        Dim thisTrn As MySqlTransaction = ClsVariablesSesion.Instancia.getTrn()
        Try
            With Factura

                ' An invoice marked "U" already has a process record, so only its number, date and
                ' note are refreshed; other invoices get a new process built from type, number,
                ' date and note.
                If Factura.EstadoFila = "U" Then
                    .Proceso.comprobante = .nro_factura
                    .Proceso.fecha_operacion = .fecha
                    .Proceso.observacion = .observacion
                Else
                    .Proceso = New proceso(.tipo_factura, .nro_factura, .fecha, .observacion)
                End If
                .proceso_id = .Proceso.InsertUpdate(Me.getConn, Me.gettrn)

                .entrega_local = True
                ' proceso_id is taken again from the process entity after InsertUpdate, so it
                ' matches the id the entity now holds.
                .proceso_id = .Proceso.id
                ' When get_nroRepetido(0) reports the number as used, a new one is built from the
                ' point of sale's vNro, a hyphen and a sequence passed to CerosAIzq with width 8
                ' and fill "0". For a fiscal point of sale the sequence is the printer's last
                ' number plus one, read through the EPSON_TICKET class or through iFiscal;
                ' otherwise it comes from ReturnLastNro for branch, type, conciliado flag and
                ' point of sale. Example: last printer number 41 gives sequence 42.
                If (.get_nroRepetido(0)) Then
                    With .Pto_vta
                        If .vEsFiscal AndAlso .PtoVtaFiscal.pto_vta_id > 0 Then
                            If .PtoVtaFiscal.marca = "EPSON_TICKET" Then
                                'SI HUBIERA MAS FISCALES VER CLASE DE OTRA EMPRESA, POR AHORA ASI
                                Dim FiscalDeUso As New ClsFiscalEPSONTICKET(Factura.Pto_vta)
                                Factura.nro_factura = Factura.Pto_vta.vNro & "-" & CerosAIzq(FiscalDeUso.BuscarUltimoNroGenerado(Factura.tipo, Factura.tipo_factura) + 1, 8, "0", True)
                            Else
                                Factura.nro_factura = Factura.Pto_vta.vNro & "-" & CerosAIzq(iFiscal.getUltimoNroFactura(Factura) + 1, 8, "0", True)
                            End If
                        Else
                            Factura.nro_factura = Factura.Pto_vta.vNro & "-" & CerosAIzq(Factura.ReturnLastNro(Factura.sucursal_id, Factura.tipo, Factura.conciliado, Factura.pto_vta_id), 8, "0", True)
                        End If
                    End With
                    ' The process was saved with the old number, so it is saved again to carry the
                    ' new one.
                    .Proceso.comprobante = .nro_factura
                    .Proceso.InsertUpdate(Me.getConn, Me.gettrn)
                End If
                ' Saved after the process so proceso_id is filled, and before the lines so their
                ' factura_id can take .id.
                .InsertUpdate(thisConn, thisTrn)

                ' Lines marked "D" are deleted; the others are inserted when new and updated when
                ' they already exist, so a re-save of an existing invoice keeps one row per line.
                For Each FacturaLinea As factura_linea In .lst_FacturaLinea
                    FacturaLinea.factura_id = .id
                    If FacturaLinea.moneda_id = 0 Then
                        FacturaLinea.moneda_id = 1
                    End If
                    If FacturaLinea.EstadoFila = "D" Then FacturaLinea.Delete(Me.getConn, Me.gettrn) Else FacturaLinea.InsertUpdate(Me.getConn, Me.gettrn)
                Next

            End With

            ' Payments and the accounting entry are written only when at least one payment is not
            ' marked "D"; an invoice with no payments, or only deleted ones, skips both. The entry
            ' uses the first currency of lst_Moneda, and First throws if that list is empty.
            If Factura.lst_Pago IsNot Nothing Then

                If Factura.lst_Pago.Any(Function(p) p.EstadoFila <> "D") Then
                    PersistirPagosImpuesto()

                    'nuevo asiento contable
                    Dim m As New moneda
                    m = ClsEnumerados.Instancia.lst_Moneda.First
                    ClsCompraContable.CompraContable_nueva(Factura, m, ClsVariablesSesion.Instancia)

                End If
            End If

        Catch ex As Exception
            Throw New Exception("GuardarPagoImpuesto: " & ex.Message, ex)
        End Try


    End Sub

    Private Sub PagoImpuestoContable(ByVal unaFactura As factura)
    End Sub

    Private Sub PersistirPagosImpuestoIA(ByVal Factura As factura)

        Dim thisConn As MySqlConnection = ClsVariablesSesion.Instancia.getConn()
        Dim thisTrn As MySqlTransaction = ClsVariablesSesion.Instancia.getTrn()
        Dim AhoraFechaHora As DateTime = Now
        If Factura.lst_Pago IsNot Nothing Then

            For Each p As pago In Factura.lst_Pago.Where(Function(x) x.EstadoFila <> "D")
                Try

                    p.factura_id = Factura.id
                    p.proceso_id = Factura.proceso_id
                    p.Insert(thisConn, thisTrn)

                    ' Billetes persistence (solo si el objeto/propiedad existe)
                    If HasProperty(p, "v_lst_Billete") AndAlso p.v_lst_Billete IsNot Nothing Then
                        For Each b As billete In p.v_lst_Billete
                            b.InsertUpdate(thisConn, thisTrn)
                            Dim m As New billete_movimiento
                            m.tipo = If(p.vuelto, "EGRESO", "INGRESO")
                            m.proceso_id = Factura.proceso_id
                            m.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                            m.billete_id = b.id
                            m.Insert(thisConn, thisTrn)
                        Next
                    End If

                Catch innerEx As Exception
                    Throw New Exception("Error PersistirPagosImpuesto - Pago ID: " & If(p IsNot Nothing AndAlso HasProperty(p, "id"), p.id.ToString(), "<sin id>") & " - " & innerEx.Message, innerEx)

                End Try
            Next

        End If


    End Sub

    ''' <summary>
    ''' Inserts each payment of the Factura property not marked "D", copying the invoice's id and
    ''' proceso_id, then the detail record matching its payment type, its banknotes and, when it
    ''' applies, its bank-account record. Factura.id and proceso_id must already be set and lst_Pago
    ''' must not be Nothing. Card-coupon expense messages are gathered and shown in one warning at
    ''' the end instead of stopping the save.
    ''' </summary>
    Public Sub PersistirPagosImpuesto()

        ' Read once so every movement written in this call carries the same timestamp.
        Dim AhoraFechaHora As DateTime = ClsMain.FechaHora

        Dim lt_msg As String = ""
        Dim C As modTarjeta.ClsCalculos = New modTarjeta.ClsCalculos(ClsVariablesSesion.Instancia)

        With Factura

            For Each p As pago In .lst_Pago.FindAll(Function(x) x.EstadoFila <> "D")

                p.factura_id = .id
                p.proceso_id = .proceso_id
                p.Insert(Me.getConn, Me.gettrn)

                ' Types are compared upper-cased and in this order; the cheque test uses Contains,
                ' so a type such as "E-CHEQ CHEQUE TERCERO" falls into the cheque branch, while
                ' the other branches need an exact match. A type matching no branch writes only
                ' the pago row plus banknotes and any account data.
                If p.Forma_pago.tipo.ToUpper = "TARJETA" Then

                    ' The card record takes the invoice date, its collection date as vencimiento,
                    ' and the ids of the saved pago and of its Pago_Tarjeta.
                    p.PagoTarjeta.fecha = .fecha
                    p.PagoTarjeta.pago_id = p.id
                    p.PagoTarjeta.vencimiento = p.PagoTarjeta.FechadeCobro
                    p.PagoTarjeta.pago_tarjeta_id = p.PagoTarjeta.Pago_Tarjeta.id
                    p.PagoTarjeta.Insert(Me.getConn, Me.gettrn)

                    'posnet
                    If p.PagoTarjeta.Lote_.posnet_id > 0 Then
                        ClsPago.GuardarUltimoPosnet(p.PagoTarjeta.Lote_.posnet_id)
                    End If

                    ' An incoming movement ties the card payment to the invoice's process and to
                    ' that process's cash operation, stamped with the session branch and user.
                    Dim mc As New movimiento_comprobante
                    mc.fechahora = AhoraFechaHora
                    mc.pago_tarjeta_id = p.PagoTarjeta.id
                    mc.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    mc.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                    mc.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                    mc.proceso_id = p.proceso_id
                    mc.caja_operacion_id = .Proceso.caja_operacion_id
                    mc.Insert(Me.getConn, Me.gettrn)
                    ' CalcularGastosCupon returns a message, and a non-empty one is queued for the
                    ' final warning. Each expense row needs a tarjeta_percepcion_id, so a missing
                    ' one is created first. An exception here is swallowed: the remaining expense
                    ' rows of that payment are skipped but the save goes on.
                    Try
                        Dim s As String = C.CalcularGastosCupon(p.PagoTarjeta)
                        For Each tcg In p.PagoTarjeta.lst_TarjetaCuponGastos
                            If tcg.tarjeta_percepcion_id = 0 Then
                                tcg.tarjeta_percepcion_id = tcg.Tarjeta_Percepcion.Insert(Me.getConn, Me.gettrn)
                            End If
                            tcg.Insert(Me.getConn, Me.gettrn)
                        Next
                        If s.Trim <> "" Then
                            lt_msg = lt_msg & s & vbCrLf
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf p.Forma_pago.tipo.ToUpper.Contains("CHEQUE") Then
                    ' The cheque is inserted first and the value its Insert returns becomes
                    ' cheque_id, so the movement can point at it.
                    p.ChequeMovimiento.cheque_id = p.ChequeMovimiento.Cheque.Insert(Me.getConn, Me.gettrn)
                    p.ChequeMovimiento.pago_id = p.id
                    p.ChequeMovimiento.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    p.ChequeMovimiento.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                    p.ChequeMovimiento.fechahora = AhoraFechaHora
                    p.ChequeMovimiento.caja_operacion_id = .Proceso.caja_operacion_id
                    p.ChequeMovimiento.Insert(Me.getConn, Me.gettrn)

                ElseIf p.Forma_pago.tipo.ToUpper = "CTA CTE" Then

                    p.PagoCtaCte.pago_id = p.id
                    p.PagoCtaCte.Insert(Me.getConn, Me.gettrn)

                ElseIf p.Forma_pago.tipo.ToUpper = "VALE" Then

                    ' The voucher is inserted before its lines so they can copy its id; an
                    ' incoming movement is then recorded for it the same way as for cards.
                    p.PagoVale.pago_id = p.id
                    p.PagoVale.Insert(Me.getConn, Me.gettrn)
                    For Each pv As modEntities.pago_vale_linea In p.PagoVale.lstPagoValeLinea
                        pv.pago_vale_id = p.PagoVale.id
                        pv.Insert(Me.getConn, Me.gettrn)
                    Next
                    Dim mc As New movimiento_comprobante
                    mc.fechahora = AhoraFechaHora
                    mc.pago_vale_id = p.PagoVale.id
                    mc.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    mc.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                    mc.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                    mc.proceso_id = p.proceso_id
                    mc.caja_operacion_id = .Proceso.caja_operacion_id
                    mc.Insert(Me.getConn, Me.gettrn)

                ElseIf p.Forma_pago.tipo.ToUpper = "RETENCION" Then

                    p.PagoRetencion.pago_id = p.id
                    p.PagoRetencion.Insert(Me.getConn, Me.gettrn)

                ElseIf p.Forma_pago.tipo.ToUpper = "CUENTA DIGITAL" OrElse p.Forma_pago.tipo.ToUpper = "PAGOTIC" Then

                    p.PagoDigital.pago_id = p.id
                    p.PagoDigital.Insert(Me.getConn, Me.gettrn)

                End If

                'persistencia de billetes
                For Each b As billete In p.v_lst_Billete
                    b.InsertUpdate(Me.getConn, Me.gettrn)
                    Dim m As New billete_movimiento
                    If p.vuelto Then
                        m.tipo = "EGRESO"
                    Else
                        m.tipo = "INGRESO"
                    End If
                    m.proceso_id = .proceso_id
                    m.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    m.billete_id = b.id
                    m.Insert(Me.getConn, Me.gettrn)
                Next

                ' An account record is written when a bank account is set or for the two listed
                ' types. Because "TRANSFERENCIA A RENDIR" is not one of them, its movement below
                ' is recorded only when banco_sucursal_cuenta_id is above zero.
                If p.PagoCuenta.banco_sucursal_cuenta_id > 0 OrElse p.Forma_pago.tipo.ToUpper = "TRANSFERENCIA CRUZADA" OrElse p.Forma_pago.tipo.ToUpper = "MERCADOPAGO QR" Then

                    p.PagoCuenta.pago_id = p.id
                    p.PagoCuenta.Insert(Me.getConn, Me.gettrn)

                    If p.Forma_pago.tipo.ToUpper = "TRANSFERENCIA A RENDIR" Then

                        Dim mc As New movimiento_comprobante
                        mc.fechahora = AhoraFechaHora
                        mc.pago_cuenta_id = p.PagoCuenta.id
                        mc.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        mc.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                        mc.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESO", "INGRESO")
                        mc.proceso_id = p.proceso_id
                        mc.caja_operacion_id = .Proceso.caja_operacion_id
                        mc.Insert(Me.getConn, Me.gettrn)

                    End If

                    ' For a cross transfer the order link is cleared before
                    ' GenerarOrdenPagoProveedor runs.
                    If p.Forma_pago.tipo.ToUpper = "TRANSFERENCIA CRUZADA" Then

                        p.PagoCuenta.orden_pago_id = 0
                        GenerarOrdenPagoProveedor(p, Factura)
                    End If

                End If

            Next

            ' Collected coupon messages are shown once, headed with the invoice number, after the
            ' payments loop ends.
            If lt_msg.Trim <> "" Then
                lt_msg = "** Errores de Cálculos de Cupones - Factura Nro " & .nro_factura & " **" & vbCrLf & vbCrLf & lt_msg
                MessageBox.Show(lt_msg, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End With


    End Sub

    Private Function ObtenerCuentaGastoImpuesto(ByVal fl As factura_linea) As String
        ' Se supone que Impuestos es un tipo de gasto o que el item se factura como un "Producto" especial
        If HasProperty(fl, "tipo_impuesto") Then
            Dim tax_type = CStr(GetObjectProperty(fl, "tipo_impuesto")).ToUpper()
            Select Case tax_type
                Case "GANANCIAS"
                    Return "5.01.01.01" '  Impuesto a las Ganancias (Resultado del Ejercicio)
                Case "IIBB"
                    Return "5.02.02.01" ' Impuestos, Tasas y Contribuciones
                Case "CONTRIBUCION_PATRONAL"
                    Return "5.03.01.01" ' Cargas Sociales (si fuese la Contribución Patronal)
                Case Else
                    Return "5.99.99.01"
            End Select
        End If
        Return "5.99.99.01"  ' Por defecto o default
    End Function

    Private Function ObtenerCuentaIVA(ByVal fl As factura_linea) As String
        ' Se requiere un plan mas analitico de cuentas de IVA
        Return "2.01.01.01"
    End Function

    Private Function ObtenerCuentaPorFormaPago(ByVal p As pago) As String
    End Function

    Private Function ObtenerCuentaProveedor(ByVal proveedor_id As Integer) As String
    End Function

    Private Function TotalPagosFactura(ByVal f As factura) As Decimal
        If f.lst_Pago Is Nothing Then Return 0D
        Return f.lst_Pago.Where(Function(p) p.EstadoFila <> "D").Sum(Function(p) If(Me.HasProperty(p, "importe"), Me.GetDecimalProperty(p, "importe"), 0D))
    End Function

    Private Function CalcularTotalFactura(ByVal f As factura) As Decimal
        ' Intenta obtener Total directamente de la factura
        If Me.HasProperty(f, "Total") Then
            Return Me.GetDecimalProperty(f, "Total")
        End If

        Dim total As Decimal = 0D

        If f.lst_FacturaLinea IsNot Nothing Then
            For Each fl In f.lst_FacturaLinea
                If fl.EstadoFila <> "D" Then
                    If Me.HasProperty(fl, "importe_total") Then
                        total += Me.GetDecimalProperty(fl, "importe_total")
                    ElseIf Me.HasProperty(fl, "importe") Then
                        total += Me.GetDecimalProperty(fl, "importe")
                    End If

                    ' Ajustes específicos fiscales o descuento (si corresponde)
                    If Me.HasProperty(fl, "iva_importe") Then
                        total += Me.GetDecimalProperty(fl, "iva_importe")
                    End If
                End If
            Next
        End If

        Return Math.Round(total, 2, MidpointRounding.AwayFromZero)
    End Function

    ' Helpers genéricos para trabajar con entidades que pueden no tener las propiedades
    Private Function HasProperty(obj As Object, propName As String) As Boolean
        ' A property counts as present when GetType().GetProperty finds a public one with that
        ' name; a Nothing object has none.
        If obj Is Nothing Then Return False
        Return obj.GetType().GetProperty(propName) IsNot Nothing
    End Function

    Private Function GetObjectProperty(obj As Object, propName As String) As Object
        If obj Is Nothing Then Return Nothing
        Dim pi = obj.GetType().GetProperty(propName)
        If pi Is Nothing Then
            Return Nothing
        Else
            Return pi.GetValue(obj, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Turns a property value into Decimal, returning 0 when the object or property is missing, the
    ''' value is Nothing, or Convert.ToDecimal fails. Example: a value of "abc" gives 0 instead of
    ''' an exception.
    ''' </summary>
    Private Function GetDecimalProperty(obj As Object, propName As String) As Decimal
        Dim v = GetObjectProperty(obj, propName)
        If v Is Nothing Then Return 0D
        Try
            Return Convert.ToDecimal(v)
        Catch ex As Exception
            Return 0D
        End Try
    End Function

    Private Sub GenerarOrdenPagoProveedor(ByVal lp As pago, ByVal f As factura)
    End Sub

    Private Sub InsertarMovimientosCheques()
    End Sub

    ''' <summary>
    ''' Binds the grid to whatever Factura.getSourceLineas returns, replacing any previous data
    ''' source.
    ''' </summary>
    Public Sub ActualizarGrilla(ByVal dgv As DataGridView)

        dgv.DataSource = Factura.getSourceLineas

    End Sub

    ''' <summary>
    ''' Keeps the Pago sign consistent with the invoice type: a NOTA DE CREDITO needs a negative
    ''' amount and any other type a positive one, so a mismatched sign is flipped. Examples: credit
    ''' note with 150 becomes -150; invoice with -80 becomes 80; zero stays. For third-party cheque
    ''' payments the cheque amount is set to the flipped value so both match.
    ''' </summary>
    Public Sub AdecuarImportePago()
        With Factura

            If (.tipo_factura = "NOTA DE CREDITO" And Pago.importe > 0) Or ((.tipo_factura <> "NOTA DE CREDITO" And Pago.importe < 0)) Then
                Pago.importe *= (-1D)
                If Pago.Forma_pago.tipo = "CHEQUE TERCERO" OrElse Pago.Forma_pago.tipo.ToUpper = "E-CHEQ CHEQUE TERCERO" Then
                    Pago.ChequeMovimiento.Cheque.importe = Pago.importe
                End If

            End If

        End With
    End Sub

    ''' <summary>
    ''' One tooltip is kept for the class so repeated calls reuse it.
    ''' </summary>
    Private ttpVencimiento As New ToolTip
    ''' <summary>
    ''' Sets the picker's earliest date to the invoice date. When asked, and a payment not marked
    ''' "D" is CTA CTE with aplicable containing CLIENTE, the due date moves to
    ''' Factura.vPrimerPagoCtaCte's vencimiento and a tooltip shows for 4000 ms, but only if it
    ''' differs from the value read on entry. A due date earlier than the invoice date makes the
    ''' DateTimePicker throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub AdecuarVencimiento(ByRef dtpVencimiento As DateTimePicker, ByVal fechaFactura As Date, ByVal actualizarPorCtaCte As Boolean)
        Dim vAntVenc As Date = dtpVencimiento.Value
        dtpVencimiento.MinDate = fechaFactura.Date

        If actualizarPorCtaCte Then
            If Factura.lst_Pago.Exists(Function(x) x.EstadoFila <> "D" AndAlso x.Forma_pago.tipo = "CTA CTE" AndAlso x.Forma_pago.aplicable.ToUpper.Contains("CLIENTE")) Then
                Dim nva As Date = Factura.vPrimerPagoCtaCte.vencimiento
                If Not vAntVenc = nva Then
                    dtpVencimiento.Value = nva

                    Me.ttpVencimiento.IsBalloon = False
                    Me.ttpVencimiento.ToolTipTitle = "Vencimiento actualizado por Cta Cte"
                    Me.ttpVencimiento.ToolTipIcon = ToolTipIcon.Info
                    Me.ttpVencimiento.ShowAlways = True
                    Me.ttpVencimiento.Show("Se cambió al vencimiento de la cuenta corriente.", dtpVencimiento, 4000)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Gives card payments without a lote_id the id and number of a saved lot; payments whose type
    ''' contains "tarjeta" in any case are considered. Payments sharing the same Lote_ object,
    ''' compared by reference through lstLote, save it once. A lot with nro_lote of zero or less is
    ''' skipped and its payment keeps lote_id 0.
    ''' </summary>
    Public Sub PersistirLotesTarjetas()

        Dim lte As modTarjeta.ClsLote = New modTarjeta.ClsLote
        Dim lstLote As New List(Of lote)

        For Each PT In Factura.lst_Pago.Where(Function(pag) pag.Forma_pago.tipo.ToLower.Contains("tarjeta"))
            'LOTES
            If PT.PagoTarjeta.lote_id = 0 Then
                Dim lt = lstLote.Find(Function(x) x Is PT.PagoTarjeta.Lote_)
                If lt Is Nothing Then
                    If PT.PagoTarjeta.Lote_.nro_lote > 0 Then
                        lte.Lote = PT.PagoTarjeta.Lote_
                        lte.PersistirLote(getConn, gettrn)
                        lstLote.Add(PT.PagoTarjeta.Lote_)
                    Else
                        Continue For
                    End If
                Else
                    lte.Lote = lt
                End If
                PT.PagoTarjeta.lote_id = lte.Lote.id
                PT.PagoTarjeta.lote = lte.Lote.nro_lote
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only validates: for ticket invoices (tipo "T") or fiscal points of sale not using the FE web
    ''' service, a conciliado invoice needs a FiscalLote with a non-zero id, otherwise it throws.
    ''' Nothing is written.
    ''' </summary>
    Public Sub PersistirLoteFiscal()

        With Factura

            If .tipo = "T" OrElse (.Pto_vta.vEsFiscal And Not .Pto_vta.v_FEWebService) Then
                If .conciliado Then
                    If Me.FiscalLote.id = 0 Then
                        Throw New Exception("Los lotes fiscales estan deshabilitados")
                    End If
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Voids the current Factura after a permission check, an open cash operation when cash control
    ''' is on, and a reason typed by the user; cancelling the dialog or lacking a cash operation
    ''' returns False. With _tran Nothing it starts, commits or rolls back the session transaction
    ''' and shows the error; with _tran set it leaves the transaction to the caller and rethrows.
    ''' Returns True on success; when permission is refused no Return runs, so the result is
    ''' Nothing.
    ''' </summary>
    Public Function AnularFactura(Optional ByRef _tran As MySqlTransaction = Nothing)

        'AUTORIZACION Se puede anular
        If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "ANULAR FACTURA PAGO IMPUESTO", True, "", "Creado dinamicamente, agregar descripcion") Then

            Dim ret As Boolean = False
            Dim caja_operacion_id As Integer = 0
            If modEntities.caja.UsaControlDeCaja Then
                Dim operacion As modEntities.caja_operacion = modTesoreria.ClsCaja.OperacionQueAfectaACaja(ClsVariablesSesion.Instancia.Sucursal)
                If operacion Is Nothing OrElse operacion.id = 0 Then Return False
                caja_operacion_id = operacion.id
            End If
            Dim motivo As String = ""
            Dim frm As System.Windows.Forms.Form
            If motivo = "" Then
                ' The dialog places the typed reason in its Tag; only OK lets the voiding
                ' continue.
                Dim f = New FrmIngresar("Indique el motivo de la anulación.", "Motivo", "", "V"c, 0D, True, True)
                frm = f
                ClsEstilo.AplicarEstilo(frm, ClsVariablesSesion.Instancia)
                f = frm
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                    motivo = f.Tag
                Else
                    Return False
                End If
            End If


            Dim cmm As MySqlCommand = New MySqlCommand
            Try
                If _tran Is Nothing Then ClsVariablesSesion.Instancia.IniciarTrn()

                Try

                    With Factura

                        ' Each confirmation answered No throws "Operación cancelada.", which
                        ' reaches the catch below and is rolled back or rethrown like any other
                        ' error.
                        If .lst_Pago.Exists(Function(x) x.Forma_pago.tipo = "TARJETA") Then

                            If MessageBox.Show("La factura contiene pagos con Tarjeta. Estos cupones serán eliminados. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Throw New Exception("Operación cancelada.")
                            End If

                        End If

                        If .lst_Pago.Exists(Function(x) x.Forma_pago.tipo.Contains("CHEQUE")) Then

                            If MessageBox.Show("La factura contiene pagos con Cheques. Estos cheques serán eliminados. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Throw New Exception("Operación cancelada.")
                            End If

                        End If


                        ' Lines whose Cheque_Movimiento has a cheque_id trigger a third
                        ' confirmation before anything is written.
                        If .lst_FacturaLinea.Exists(Function(x) x.Cheque_Movimiento.cheque_id > 0) Then

                            If MessageBox.Show("La nota de débito contiene un cheque rechazado. Se va a deshacer el movimiento de rechazo del cheque. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Throw New Exception("Operación cancelada.")
                            End If

                        End If

                        ' One description serves both the log row, tagged with the invoice id, and
                        ' the voiding process's observation.
                        Dim descripcion As String = "ANULACION FACTURA PAGO IMPUESTO " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura & ". Motivo: " & motivo

                        Dim l As New log("ANULACION FACTURA PAGO IMPUESTO", "factura", descripcion)
                        l.setAdicional("id", .id)
                        l.Insert(Me.getConn(), Me.gettrn())

                        Dim p As New proceso("ANULACION FACTURA PAGO IMPUESTO", .nro_factura, .fecha, "")
                        p.observacion = descripcion
                        p.caja_operacion_id = caja_operacion_id
                        p.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id

                        ' The value p.Insert returns is stored in .anulado, and the Update call
                        ' further down writes it with the invoice. The original journal entries
                        ' are then loaded by the invoice's proceso_id.
                        .anulado = p.Insert(Me.getConn, Me.gettrn)
                        p.lst_libro_diario = libro_diario.FillListByProceso(.proceso_id, getConn)

                        Dim lst_libro_diario As New List(Of libro_diario)
                        ' Each original entry is cloned with debe and haber negated, id 0 so it is
                        ' inserted as new, and the voiding process's id. Example: an entry of debe
                        ' 1000, haber 0 gets a copy of debe -1000, haber 0, so the two cancel.
                        ' AsientoContableTodo writes the whole list; the originals are not
                        ' modified here.
                        For Each l_d In p.lst_libro_diario

                            Dim diario As libro_diario = l_d.Clone
                            diario.haber *= -1
                            diario.debe *= -1
                            diario.id = 0
                            diario.proceso_id = p.id
                            lst_libro_diario.Add(diario)

                        Next

                        libro_diario.AsientoContableTodo(lst_libro_diario, Me.getConn, Me.gettrn)

                        .Update(Me.getConn, Me.gettrn)

                        ' For every payment, whatever its type, card movements are deleted before
                        ' the card record and cheque movements before the cheque, so children go
                        ' before their parent. A payment whose account record has a payment order
                        ' also has that order voided through ClsLiquidacionProv.
                        For Each pago As pago In .lst_Pago

                            'ANULAR TRANSACCIONES' PAGO
                            For Each mov As movimiento_comprobante In pago.PagoTarjeta.lst_MovimientoComprobante
                                mov.Delete(Me.getConn, Me.gettrn)
                            Next
                            pago.PagoTarjeta.Delete(Me.getConn, Me.gettrn)
                            For Each mov As cheque_movimiento In pago.ChequeMovimiento.Cheque.lstChequeMovimiento
                                mov.Delete(Me.getConn, Me.gettrn)
                            Next
                            pago.ChequeMovimiento.Cheque.Delete(Me.getConn, Me.gettrn)

                            If pago.PagoCuenta.id > 0 Then
                                If pago.PagoCuenta.orden_pago_id > 0 Then
                                    Dim lp As New ClsLiquidacionProv With {
                                    .OrdenPago = pago.PagoCuenta.OrdenPago
                                        }
                                    lp.AnularOrdenDePago()
                                End If
                            End If

                        Next

                    End With

                    ' Committed here only when this method opened the transaction; otherwise the
                    ' caller commits.
                    If _tran Is Nothing Then
                        ClsVariablesSesion.Instancia.getTrn.Commit()
                    End If

                    ret = True

                Catch ex As Exception
                    If _tran Is Nothing Then
                        ClsVariablesSesion.Instancia.getTrn.Rollback()
                        MessageBox.Show(ex.Message)
                    Else
                        Throw New Exception(ex.Message)
                    End If
                End Try

            Finally
                If cmm IsNot Nothing Then cmm.Dispose()
            End Try

            Return ret

        End If

    End Function


End Class
