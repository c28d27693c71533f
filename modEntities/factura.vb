''' <summary>
''' An invoice, credit/debit note or tax-payment voucher (tipo_factura "COMPRA", "NC COMPRA",
''' "ND COMPRA", "PAGO IMPUESTO", ...). Line prices are stored VAT-inclusive.
''' </summary>
Public Class factura
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nro_factura As String = ""
    Public Property fecha As Date
    Public Property vencimiento As Date = CDate("1900-01-01 00:00:00")
    ''' <summary>Letter of the voucher: A, B, C, E, M, T, X...</summary>
    Public Property tipo As String = ""
    Public Property tipo_factura As String = ""
    Public Property conciliado As Boolean
    Public Property entidad_id As Integer
    Public Property proceso_id As Integer
    Public Property sucursal_id As Integer
    Public Property usuario_id As Integer
    Public Property pto_vta_id As Integer
    ''' <summary>The invoice this one was made from (or its counterpart of the other colour).</summary>
    Public Property factura_id As Integer
    Public Property observacion As String = ""
    Public Property anulado As Boolean
    Public Property entrega_local As Boolean
    Public Property excluir_control_remito As Boolean
    Public Property adicionales As String = ""

    ''' <summary>Marked in a list by the user (the mark and who set it go to adicionales).</summary>
    <NoColumna> Public Property marcado As Boolean

    Public Function FillByfactura(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

#Region "Adicionales"

    Public Function getAdicional(clave As String) As String
        Return Adic.Leer(adicionales, clave)
    End Function

    Public Sub setAdicional(clave As String, valor As Object)
        adicionales = Adic.Escribir(adicionales, clave, valor)
    End Sub

    ''' <summary>False for a ficticious voucher (one that posts nothing real); True when unset.</summary>
    <NoColumna> Public Property vRealAdic As Boolean
        Get
            Return Adic.LeerBoolean(adicionales, "real", True)
        End Get
        Set(value As Boolean)
            setAdicional("real", value)
        End Set
    End Property

    ''' <summary>1 when the invoice covers its orders/remitos only partially.</summary>
    <NoColumna> Public Property vFacturaParcialAdic As Integer
        Get
            Return CInt(Adic.LeerDecimal(adicionales, "factura_parcial"))
        End Get
        Set(value As Integer)
            setAdicional("factura_parcial", value)
        End Set
    End Property

    ''' <summary>Prices were typed VAT-inclusive.</summary>
    <NoColumna> Public Property vFacturaConIVAAdic As Boolean
        Get
            Return Adic.LeerBoolean(adicionales, "con_iva", True)
        End Get
        Set(value As Boolean)
            setAdicional("con_iva", value)
        End Set
    End Property

    ''' <summary>The due date was set by the user.</summary>
    <NoColumna> Public Property vCheckVencimientoAdic As Boolean
        Get
            Return Adic.LeerBoolean(adicionales, "check_vencimiento", False)
        End Get
        Set(value As Boolean)
            setAdicional("check_vencimiento", value)
        End Set
    End Property

    ''' <summary>Exchange rate of the currency the invoice was typed in.</summary>
    <NoColumna> Public Property vCotizacionAdic As Decimal
        Get
            Return Adic.LeerDecimal(adicionales, "cotizacion")
        End Get
        Set(value As Decimal)
            setAdicional("cotizacion", value)
        End Set
    End Property

    ''' <summary>Currency the invoice was typed in.</summary>
    <NoColumna> Public Property vMonedaCargaIdAdic As Integer
        Get
            Return CInt(Adic.LeerDecimal(adicionales, "moneda_carga_id"))
        End Get
        Set(value As Integer)
            setAdicional("moneda_carga_id", value)
            _vMonedaCargaAdic = Nothing
        End Set
    End Property

    Private _vMonedaCargaAdic As moneda
    Public ReadOnly Property vMonedaCargaAdic As moneda
        Get
            Return Adic.Relacion(_vMonedaCargaAdic, vMonedaCargaIdAdic)
        End Get
    End Property

    ''' <summary>Name of the currency the invoice was typed in (empty when unset).</summary>
    Public ReadOnly Property vMonedaCargaNombreAdic As String
        Get
            Return vMonedaCargaAdic.nombre
        End Get
    End Property

    ''' <summary>Whether the voucher posts real accounting (see vRealAdic).</summary>
    <NoColumna> Public Property v_real As Boolean
        Get
            Return vRealAdic
        End Get
        Set(value As Boolean)
            vRealAdic = value
        End Set
    End Property

    Public Function EsReal() As Boolean
        Return vRealAdic
    End Function

    Public Function EsFicticia() As Boolean
        Return Not EsReal()
    End Function

#End Region

#Region "Relaciones"

    Private _Proceso As proceso
    Public Property Proceso As proceso
        Get
            Return Adic.Relacion(_Proceso, proceso_id)
        End Get
        Set(value As proceso)
            _Proceso = value
        End Set
    End Property

    Private _Entidad As entidad
    Public Property Entidad As entidad
        Get
            Return Adic.Relacion(_Entidad, entidad_id)
        End Get
        Set(value As entidad)
            _Entidad = value
        End Set
    End Property

    ''' <summary>The entity of a sales voucher (its client).</summary>
    Public Property Cliente As entidad
        Get
            Return Entidad
        End Get
        Set(value As entidad)
            Entidad = value
        End Set
    End Property

    Private _Sucursal As sucursal
    Public Property Sucursal As sucursal
        Get
            Return Adic.Relacion(_Sucursal, sucursal_id)
        End Get
        Set(value As sucursal)
            _Sucursal = value
        End Set
    End Property

    Private _Pto_vta As pto_vta
    Public Property Pto_vta As pto_vta
        Get
            Return Adic.Relacion(_Pto_vta, pto_vta_id)
        End Get
        Set(value As pto_vta)
            _Pto_vta = value
        End Set
    End Property

    Private _Factura As factura
    ''' <summary>The invoice named by factura_id.</summary>
    Public Property Factura As factura
        Get
            Return Adic.Relacion(_Factura, factura_id)
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property

    Private _OrdenCompra As ordencompra
    ''' <summary>The purchase order invoiced by this invoice (ordencompra.factura_id = id).</summary>
    Public Property OrdenCompra As ordencompra
        Get
            If _OrdenCompra Is Nothing Then
                _OrdenCompra = New ordencompra
                If id > 0 Then _OrdenCompra.CargarDonde("factura_id = @id", Nothing, Nothing, "@id", id)
            End If
            Return _OrdenCompra
        End Get
        Set(value As ordencompra)
            _OrdenCompra = value
        End Set
    End Property

    Private _Comunicacion_linea As comunicacion_linea
    ''' <summary>The communication line that refers to this invoice.</summary>
    Public Property Comunicacion_linea As comunicacion_linea
        Get
            If _Comunicacion_linea Is Nothing Then
                _Comunicacion_linea = New comunicacion_linea
                If id > 0 Then _Comunicacion_linea.CargarDonde("factura_id = @id", Nothing, Nothing, "@id", id)
            End If
            Return _Comunicacion_linea
        End Get
        Set(value As comunicacion_linea)
            _Comunicacion_linea = value
        End Set
    End Property

    Private _lst_FacturaLinea As List(Of factura_linea)
    Public Property lst_FacturaLinea As List(Of factura_linea)
        Get
            If _lst_FacturaLinea Is Nothing Then
                Adic.Hijos(_lst_FacturaLinea, "factura_id", id)
                For Each fl In _lst_FacturaLinea
                    fl.Factura = Me
                Next
            End If
            Return _lst_FacturaLinea
        End Get
        Set(value As List(Of factura_linea))
            _lst_FacturaLinea = value
        End Set
    End Property

    Private _lst_FacturaImpuesto As List(Of factura_impuesto)
    Public Property lst_FacturaImpuesto As List(Of factura_impuesto)
        Get
            If _lst_FacturaImpuesto Is Nothing Then
                Adic.Hijos(_lst_FacturaImpuesto, "factura_id", id)
                For Each fi In _lst_FacturaImpuesto
                    fi.Factura = Me
                Next
            End If
            Return _lst_FacturaImpuesto
        End Get
        Set(value As List(Of factura_impuesto))
            _lst_FacturaImpuesto = value
        End Set
    End Property

    Private _lst_FacturaExtra As List(Of factura_extra)
    Public Property lst_FacturaExtra As List(Of factura_extra)
        Get
            Return Adic.Hijos(_lst_FacturaExtra, "factura_id", id)
        End Get
        Set(value As List(Of factura_extra))
            _lst_FacturaExtra = value
        End Set
    End Property

    Private _lst_Factura As List(Of factura)
    ''' <summary>The invoices made from this one (their factura_id is this id).</summary>
    Public Property lst_Factura As List(Of factura)
        Get
            If _lst_Factura Is Nothing Then
                _lst_Factura = If(id > 0, Listar(Of factura)("SELECT * FROM factura WHERE factura_id = @id AND id <> @id", Nothing, "@id", id), New List(Of factura))
            End If
            Return _lst_Factura
        End Get
        Set(value As List(Of factura))
            _lst_Factura = value
        End Set
    End Property

    Private _lst_Pago As List(Of pago)
    Public Property lst_Pago As List(Of pago)
        Get
            Return Adic.Hijos(_lst_Pago, "factura_id", id)
        End Get
        Set(value As List(Of pago))
            _lst_Pago = value
        End Set
    End Property

    Private _lst_PagoDetalle As List(Of pago_detalle)
    Public Property lst_PagoDetalle As List(Of pago_detalle)
        Get
            Return Adic.Hijos(_lst_PagoDetalle, "factura_id", id)
        End Get
        Set(value As List(Of pago_detalle))
            _lst_PagoDetalle = value
        End Set
    End Property

    Private _lst_OrdenPagoLinea As List(Of orden_pago_linea)
    Public Property lst_OrdenPagoLinea As List(Of orden_pago_linea)
        Get
            Return Adic.Hijos(_lst_OrdenPagoLinea, "factura_id", id)
        End Get
        Set(value As List(Of orden_pago_linea))
            _lst_OrdenPagoLinea = value
        End Set
    End Property

    Private _lst_MesaEntradaSeguimiento As List(Of mesa_entrada_seguimiento)
    Public Property lst_MesaEntradaSeguimiento As List(Of mesa_entrada_seguimiento)
        Get
            Return Adic.Hijos(_lst_MesaEntradaSeguimiento, "factura_id", id)
        End Get
        Set(value As List(Of mesa_entrada_seguimiento))
            _lst_MesaEntradaSeguimiento = value
        End Set
    End Property

    ''' <summary>The first live current-account payment of the invoice (a new one when none).</summary>
    Public ReadOnly Property vPrimerPagoCtaCte As pago
        Get
            Dim p = lst_Pago.Find(Function(x) x.EstadoFila <> "D" AndAlso x.Forma_pago.tipo = "CTA CTE")
            Return If(p, New pago)
        End Get
    End Property

#End Region

#Region "Valores calculados"

    Public ReadOnly Property AyNentidad As String
        Get
            Return Entidad.AyN
        End Get
    End Property

    Public ReadOnly Property vEntidadApeYNom As String
        Get
            Return AyNentidad
        End Get
    End Property

    Private _Usuario As usuario
    ''' <summary>The user who registered the invoice.</summary>
    Public ReadOnly Property v_Registro As String
        Get
            Return Adic.Relacion(_Usuario, usuario_id).AyN
        End Get
    End Property

    ''' <summary>Who marked the invoice and when (empty when it is not marked).</summary>
    Public ReadOnly Property v_Marcado As String
        Get
            Return getAdicional("marcado")
        End Get
    End Property

    ''' <summary>"SI" when the invoice is left out of the pending-remitos control.</summary>
    Public ReadOnly Property vExcluirControl As String
        Get
            Return If(excluir_control_remito, "SI", "NO")
        End Get
    End Property

    ''' <summary>The entity's CUIT, else its document number (the sales grid of FrmRegInfCompVentas).</summary>
    Public ReadOnly Property v_cuitOdni As String
        Get
            Return If(String.IsNullOrEmpty(Entidad.cuit), Entidad.nro_documento, Entidad.cuit)
        End Get
    End Property

    ''' <summary>FC, NC or ND followed by the letter, e.g. "FC A".</summary>
    Public ReadOnly Property v_PrefijoTipo As String
        Get
            Dim tf = If(tipo_factura, "").ToUpper
            Dim pref = If(tf.StartsWith("NC"), "NC", If(tf.StartsWith("ND"), "ND", If(tf = "PAGO IMPUESTO", "PI", "FC")))
            Return Trim(pref & " " & tipo)
        End Get
    End Property

    Public ReadOnly Property v_PrefijoTipoNro As String
        Get
            Return v_PrefijoTipo & " " & nro_factura
        End Get
    End Property

    Public ReadOnly Property vNroComprobanteContable As String
        Get
            Return v_PrefijoTipoNro
        End Get
    End Property

    ''' <summary>Name of the kind of voucher with its letter, e.g. "NOTA DE CRÉDITO A".</summary>
    Public ReadOnly Property v_TipoComprobante As String
        Get
            Dim tf = If(tipo_factura, "").ToUpper
            Dim nombre = If(tf.StartsWith("NC"), "NOTA DE CRÉDITO", If(tf.StartsWith("ND"), "NOTA DE DÉBITO", If(tf = "PAGO IMPUESTO", "PAGO IMPUESTO", "FACTURA")))
            Return Trim(nombre & " " & tipo)
        End Get
    End Property

    ''' <summary>Taxes of the invoice; DEBITO taxes subtract.</summary>
    Public ReadOnly Property v_TotalImpuestos As Decimal
        Get
            Return lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(x) x.v_ImpuestoImporte)
        End Get
    End Property

    Public ReadOnly Property v_TotalImpuestosCredito As Decimal
        Get
            Return lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D" AndAlso x.Impuesto.tipo = "CREDITO").Sum(Function(x) x.importe)
        End Get
    End Property

    Public ReadOnly Property v_TotalImpuestosDebito As Decimal
        Get
            Return lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D" AndAlso x.Impuesto.tipo = "DEBITO").Sum(Function(x) x.importe)
        End Get
    End Property

    ''' <summary>Taxes that are neither CREDITO nor DEBITO.</summary>
    Public ReadOnly Property v_TotalImpuestosOtro As Decimal
        Get
            Return lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D" AndAlso x.Impuesto.tipo <> "CREDITO" AndAlso x.Impuesto.tipo <> "DEBITO").Sum(Function(x) x.importe)
        End Get
    End Property

    ''' <summary>Lines without VAT and luxury tax, in pesos.</summary>
    Public ReadOnly Property v_TotalFacturaBruto As Decimal
        Get
            Return lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(x) x.vSubtotalSinIva)
        End Get
    End Property

    ''' <summary>VAT and luxury tax of the lines, in pesos (bruto + iva + taxes = total).</summary>
    Public ReadOnly Property v_TotalIva As Decimal
        Get
            Return lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(x) x.v_Subtotal() - x.vSubtotalSinIva)
        End Get
    End Property

    ''' <summary>Total of the invoice in pesos, lines plus taxes (the grids' Total column).</summary>
    Public ReadOnly Property v_TotalFactura As Decimal
        Get
            Return v_TotalFactura(Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Total of the invoice in pesos (lines plus taxes); with M, the part of the lines in M's
    ''' currency base, in M (taxes, kept in pesos, count only for pesos). With concilAzul only the
    ''' prices of that state count.
    ''' </summary>
    Public ReadOnly Property v_TotalFactura(M As moneda, Optional concilAzul As Nullable(Of Boolean) = Nothing) As Decimal
        Get
            Dim lineas = lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            If M Is Nothing OrElse M.id = 1 Then
                ' The invoice's taxes are posted with its conciliated side only (ClsCompraContable).
                Return lineas.Sum(Function(x) x.v_Subtotal(concilAzul)) + If(concilAzul Is Nothing OrElse concilAzul.Value, v_TotalImpuestos, 0D)
            End If
            Return lineas.Sum(Function(x) x.v_Subtotal(M, concilAzul))
        End Get
    End Property

    ''' <summary>Total in pesos with the exchange rates of the given date.</summary>
    Public Function vTotalFacturaAFecha(fecha As Date) As Decimal
        Return lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(x) x.v_SubtotalCotizadoAFecha(Nothing, fecha)) + v_TotalImpuestos
    End Function

    ''' <summary>The invoice is already in a payment order or a supplier payment.</summary>
    Public ReadOnly Property vPagadaProv As Boolean
        Get
            Return lst_OrdenPagoLinea.Count > 0 OrElse (proceso_id > 0 AndAlso Proceso.lstPagoProvProceso.Count > 0)
        End Get
    End Property

    Public Function getSourceLineas() As List(Of factura_linea)
        Return lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
    End Function

    ''' <summary>A copy of the invoice with its own lists (holding the same items).</summary>
    Public Function Clone() As factura
        Dim c = CType(MemberwiseClone(), factura)
        If _lst_FacturaLinea IsNot Nothing Then c._lst_FacturaLinea = New List(Of factura_linea)(_lst_FacturaLinea)
        If _lst_FacturaImpuesto IsNot Nothing Then c._lst_FacturaImpuesto = New List(Of factura_impuesto)(_lst_FacturaImpuesto)
        If _lst_FacturaExtra IsNot Nothing Then c._lst_FacturaExtra = New List(Of factura_extra)(_lst_FacturaExtra)
        If _lst_Pago IsNot Nothing Then c._lst_Pago = New List(Of pago)(_lst_Pago)
        If _lst_PagoDetalle IsNot Nothing Then c._lst_PagoDetalle = New List(Of pago_detalle)(_lst_PagoDetalle)
        If _lst_OrdenPagoLinea IsNot Nothing Then c._lst_OrdenPagoLinea = New List(Of orden_pago_linea)(_lst_OrdenPagoLinea)
        Return c
    End Function

#End Region

#Region "Numeración"

    ''' <summary>Another invoice of the same entity, kind and letter has this number.</summary>
    Public Function get_nroRepetido(excluirId As Integer) As Boolean
        Dim n = Escalar("SELECT COUNT(*) FROM factura WHERE nro_factura = @nro AND entidad_id = @ent AND tipo_factura = @tf AND tipo = @tipo AND id <> @id AND id <> @excl",
                        Nothing, Nothing, "@nro", nro_factura, "@ent", entidad_id, "@tf", tipo_factura, "@tipo", tipo, "@id", id, "@excl", excluirId)
        Return CInt(n) > 0
    End Function

    ''' <summary>Next number (last + 1) of the branch's point of sale for the letter and state.</summary>
    Public Function ReturnLastNro(sucursal_id As Integer, tipo As String, conciliado As Boolean, pto_vta_id As Integer) As Integer
        Dim n = Escalar("SELECT MAX(CAST(SUBSTRING_INDEX(nro_factura, '-', -1) AS UNSIGNED)) FROM factura " &
                        "WHERE sucursal_id = @suc AND tipo = @tipo AND conciliado = @conc AND pto_vta_id = @pv AND tipo_factura = @tf",
                        Nothing, Nothing, "@suc", sucursal_id, "@tipo", tipo, "@conc", conciliado, "@pv", pto_vta_id, "@tf", tipo_factura)
        Return If(n Is Nothing, 0, CInt(n)) + 1
    End Function

    ''' <summary>Next number (last + 1) of this entity's vouchers of the same kind and state.</summary>
    Public Function ReturnLastNroEntidad() As Integer
        Dim n = Escalar("SELECT MAX(CAST(SUBSTRING_INDEX(nro_factura, '-', -1) AS UNSIGNED)) FROM factura " &
                        "WHERE entidad_id = @ent AND tipo_factura = @tf AND conciliado = @conc",
                        Nothing, Nothing, "@ent", entidad_id, "@tf", tipo_factura, "@conc", conciliado)
        Return If(n Is Nothing, 0, CInt(n)) + 1
    End Function

    ''' <summary>
    ''' The letters of voucher that a supplier with condicionProveedor can issue to a buyer with
    ''' condicionEmpresa: a registered (RESPONSABLE INSCRIPTO) supplier issues A to a registered
    ''' buyer and B to others; a monotributista or exempt supplier issues C.
    ''' </summary>
    Public Shared Function getTipoDeFactura(condicionProveedor As String, condicionEmpresa As String, incluirM As Boolean, incluirE As Boolean, incluirX As Boolean, incluirTicket As Boolean, incluirR As Boolean) As List(Of String)
        Dim lst As New List(Of String)
        Dim prov = If(condicionProveedor, "").ToUpper
        Dim emp = If(condicionEmpresa, "").ToUpper
        If prov.Contains("INSCRIPTO") Then
            If emp.Contains("INSCRIPTO") Then
                lst.Add("A")
                If incluirM Then lst.Add("M")
            Else
                lst.Add("B")
            End If
        Else
            lst.Add("C")
        End If
        If incluirE Then lst.Add("E")
        If incluirX Then lst.Add("X")
        If incluirTicket Then lst.Add("T")
        If incluirR Then lst.Add("R")
        Return lst
    End Function

#End Region

#Region "Consultas"

    Public Shared Function FillList(conn As MySqlConnection) As List(Of factura)
        Return Listar(Of factura)("SELECT * FROM factura ORDER BY fecha, id", conn)
    End Function

    ''' <summary>The vouchers of an entity of one kind; soloVigentes leaves out voided ones.</summary>
    Public Shared Function FillListByTipoEntidad(conn As MySqlConnection, entidad_id As Integer, tipo_factura As String, soloVigentes As Boolean) As List(Of factura)
        Return Listar(Of factura)("SELECT * FROM factura WHERE entidad_id = @ent AND tipo_factura = @tf" &
                                  If(soloVigentes, " AND (anulado = 0 OR anulado IS NULL)", "") & " ORDER BY fecha DESC, id DESC",
                                  conn, "@ent", entidad_id, "@tf", tipo_factura)
    End Function

    Public Shared Function FillListByProcesoIds(procesoIds As List(Of Integer), conn As MySqlConnection) As List(Of factura)
        If procesoIds Is Nothing OrElse procesoIds.Count = 0 Then Return New List(Of factura)
        Dim pars As New List(Of Object)
        Dim nombres As New List(Of String)
        For i = 0 To procesoIds.Count - 1
            nombres.Add("@p" & i) : pars.Add("@p" & i) : pars.Add(procesoIds(i))
        Next
        Return Listar(Of factura)("SELECT * FROM factura WHERE proceso_id IN (" & String.Join(",", nombres) & ")", conn, pars.ToArray)
    End Function

    ''' <summary>
    ''' Search of vouchers. Each filter applies only when given: nro (part of the number), the date
    ''' range, the entity, the branch (unless todasSucursales), tipoEntidad ("PROVEEDOR": purchase
    ''' vouchers, "CLIENTE": the others), the user, estado ("BLANCO", "NEGRO" or "AMBOS"),
    ''' incluirAnuladas, the point of sale, tipo_factura, an account the voucher posted to, the
    ''' process, the letter, the source invoice, soloMarcadas and soloImpagas.
    ''' </summary>
    Public Shared Function FillListByParameters(conn As MySqlConnection, nro As String, desde As Date, hasta As Date, entidad_id As Integer,
                                                todasSucursales As Boolean, tipoEntidad As String, usuario_id As Integer, estado As String,
                                                incluirAnuladas As Boolean, sucursal_id As Integer, pto_vta_id As Integer, tipo_factura As String,
                                                cuenta_id As Integer, proceso_id As Integer, soloMarcadas As Boolean, producto_id As Integer,
                                                moneda_id As Integer, tipo As String, factura_id As Integer, soloImpagas As Boolean,
                                                soloConOrdenCompra As Boolean, Optional fechaVtoDesde As Object = Nothing, Optional fechaVtoHasta As Object = Nothing,
                                                Optional lstTipoFactura As Object = Nothing, Optional lstSucursales As Object = Nothing,
                                                Optional observacion As Object = Nothing, Optional limite As Object = Nothing) As List(Of factura)
        Dim w As New List(Of String) From {"1 = 1"}
        Dim p As New List(Of Object)
        If Not String.IsNullOrWhiteSpace(nro) Then w.Add("f.nro_factura LIKE @nro") : p.Add("@nro") : p.Add("%" & nro.Trim & "%")
        If desde <> Date.MinValue Then w.Add("f.fecha >= @desde") : p.Add("@desde") : p.Add(desde.Date)
        If hasta <> Date.MinValue Then w.Add("f.fecha < @hasta") : p.Add("@hasta") : p.Add(hasta.Date.AddDays(1))
        If entidad_id > 0 Then w.Add("f.entidad_id = @ent") : p.Add("@ent") : p.Add(entidad_id)
        If Not todasSucursales AndAlso sucursal_id > 0 Then w.Add("f.sucursal_id = @suc") : p.Add("@suc") : p.Add(sucursal_id)
        Select Case If(tipoEntidad, "").ToUpper
            Case "PROVEEDOR" : w.Add("(f.tipo_factura LIKE '%COMPRA%' OR f.tipo_factura = 'PAGO IMPUESTO')")
            Case "CLIENTE" : w.Add("NOT (f.tipo_factura LIKE '%COMPRA%' OR f.tipo_factura = 'PAGO IMPUESTO')")
        End Select
        If usuario_id > 0 Then w.Add("f.usuario_id = @usu") : p.Add("@usu") : p.Add(usuario_id)
        Select Case If(estado, "").ToUpper
            Case "BLANCO" : w.Add("f.conciliado = 1")
            Case "NEGRO" : w.Add("f.conciliado = 0")
        End Select
        If Not incluirAnuladas Then w.Add("(f.anulado = 0 OR f.anulado IS NULL)")
        If pto_vta_id > 0 Then w.Add("f.pto_vta_id = @pv") : p.Add("@pv") : p.Add(pto_vta_id)
        If Not String.IsNullOrEmpty(tipo_factura) Then w.Add("f.tipo_factura = @tf") : p.Add("@tf") : p.Add(tipo_factura)
        If cuenta_id > 0 Then w.Add("EXISTS (SELECT 1 FROM libro_diario ld WHERE ld.proceso_id = f.proceso_id AND ld.cuenta_id = @cta)") : p.Add("@cta") : p.Add(cuenta_id)
        If proceso_id > 0 Then w.Add("f.proceso_id = @proc") : p.Add("@proc") : p.Add(proceso_id)
        If soloMarcadas Then w.Add("f.adicionales LIKE '%marcado=%'")
        If producto_id > 0 Then w.Add("EXISTS (SELECT 1 FROM factura_linea fl WHERE fl.factura_id = f.id AND fl.producto_id = @prod)") : p.Add("@prod") : p.Add(producto_id)
        If moneda_id > 0 Then w.Add("EXISTS (SELECT 1 FROM factura_linea fl WHERE fl.factura_id = f.id AND fl.moneda_id = @mon)") : p.Add("@mon") : p.Add(moneda_id)
        If Not String.IsNullOrEmpty(tipo) Then w.Add("f.tipo = @tipo") : p.Add("@tipo") : p.Add(tipo)
        If factura_id > 0 Then w.Add("f.factura_id = @fac") : p.Add("@fac") : p.Add(factura_id)
        If soloImpagas Then w.Add("NOT EXISTS (SELECT 1 FROM orden_pago_linea opl WHERE opl.factura_id = f.id)")
        If soloConOrdenCompra Then w.Add("EXISTS (SELECT 1 FROM ordencompra oc WHERE oc.factura_id = f.id)")
        If fechaVtoDesde IsNot Nothing Then w.Add("f.vencimiento >= @vd") : p.Add("@vd") : p.Add(CDate(fechaVtoDesde))
        If fechaVtoHasta IsNot Nothing Then w.Add("f.vencimiento <= @vh") : p.Add("@vh") : p.Add(CDate(fechaVtoHasta))
        If lstTipoFactura IsNot Nothing Then
            Dim l = CType(lstTipoFactura, IEnumerable(Of String)).ToList
            w.Add("f.tipo_factura IN (" & String.Join(",", l.Select(Function(x, i) "@ltf" & i)) & ")")
            For i = 0 To l.Count - 1 : p.Add("@ltf" & i) : p.Add(l(i)) : Next
        End If
        If lstSucursales IsNot Nothing Then
            Dim l = CType(lstSucursales, IEnumerable(Of Integer)).ToList
            w.Add("f.sucursal_id IN (" & String.Join(",", l.Select(Function(x, i) "@lsu" & i)) & ")")
            For i = 0 To l.Count - 1 : p.Add("@lsu" & i) : p.Add(l(i)) : Next
        End If
        If observacion IsNot Nothing Then w.Add("f.observacion LIKE @obs") : p.Add("@obs") : p.Add("%" & CStr(observacion) & "%")
        Dim sql = "SELECT f.* FROM factura f WHERE " & String.Join(" AND ", w) & " ORDER BY f.fecha, f.id"
        If limite IsNot Nothing Then sql &= " LIMIT @lim" : p.Add("@lim") : p.Add(CInt(limite))
        Dim lst = Listar(Of factura)(sql, conn, p.ToArray)
        For Each f In lst
            f.marcado = f.getAdicional("marcado") <> ""
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Loads, for every invoice of the list, its process and entity and (conLineas) its lines and
    ''' taxes, with one query per table.
    ''' </summary>
    Public Shared Sub CargarRelaciones(lst As List(Of factura), conn As MySqlConnection, conLineas As Boolean)
        If lst Is Nothing OrElse lst.Count = 0 Then Return
        Dim ids = lst.Select(Function(f) f.id).Distinct.ToList
        Dim procIds = lst.Select(Function(f) f.proceso_id).Where(Function(x) x > 0).Distinct.ToList
        Dim entIds = lst.Select(Function(f) f.entidad_id).Where(Function(x) x > 0).Distinct.ToList
        Dim pp As New List(Of Object), pe As New List(Of Object), pf As New List(Of Object)
        Dim procesos = Listar(Of proceso)("SELECT * FROM proceso WHERE id " & EnIds(procIds, pp), conn, pp.ToArray)
        Dim entidades = Listar(Of entidad)("SELECT * FROM entidad WHERE id " & EnIds(entIds, pe), conn, pe.ToArray)
        Dim lineas As List(Of factura_linea) = Nothing, impuestos As List(Of factura_impuesto) = Nothing
        If conLineas Then
            Dim enFacturas = EnIds(ids, pf)
            lineas = Listar(Of factura_linea)("SELECT * FROM factura_linea WHERE factura_id " & enFacturas & " ORDER BY id", conn, pf.ToArray)
            impuestos = Listar(Of factura_impuesto)("SELECT * FROM factura_impuesto WHERE factura_id " & enFacturas & " ORDER BY id", conn, pf.ToArray)
        End If
        For Each f In lst
            Dim fac = f
            Dim pr = procesos.Find(Function(x) x.id = fac.proceso_id)
            If pr IsNot Nothing Then f._Proceso = pr
            Dim en = entidades.Find(Function(x) x.id = fac.entidad_id)
            If en IsNot Nothing Then f._Entidad = en
            If conLineas Then
                f._lst_FacturaLinea = lineas.FindAll(Function(x) x.factura_id = fac.id)
                f._lst_FacturaLinea.ForEach(Sub(x) x.Factura = fac)
                f._lst_FacturaImpuesto = impuestos.FindAll(Function(x) x.factura_id = fac.id)
                f._lst_FacturaImpuesto.ForEach(Sub(x) x.Factura = fac)
            End If
        Next
    End Sub

#End Region

End Class
