Imports System.Globalization

Public Class libro_diario
    Inherits EntidadBase

    Public Const vNombreAdicPagoProvID As String = "pago_prov_id"

    Public Property id As Integer
    Public Property fechahora As Date
    Public Property vencimiento As Date
    Public Property cuenta_id As Integer
    Public Property debe As Decimal
    Public Property haber As Decimal
    Public Property conciliado As Boolean
    Public Property reg_real As Boolean
    Public Property proceso_id As Integer
    Public Property entidad_id As Integer
    Public Property moneda_id As Integer
    Public Property sucursal_id As Integer
    Public Property comprobante As String = ""
    Public Property cuota As Integer
    Public Property cuotas As Integer
    Public Property corte As Integer

    Private _adicionales As New AdicionalesFila
    ''' <summary>The extra values set with setAdicional, as stored in the row.</summary>
    Public Property adicional As String
        Get
            Return _adicionales.Texto
        End Get
        Set(value As String)
            _adicionales = AdicionalesFila.Leer(value)
        End Set
    End Property

    ''' <summary>The amount taken from this entry in a selection (payment order being built).</summary>
    <NoColumna> Public Property vImporteModificado As Decimal
    <NoColumna> Public Property vComprobante As String = ""
    <NoColumna> Public Property vDetalle As String = ""
    ''' <summary>Ids of the entries summed in a grouped row (FillListGenerico agrupado).</summary>
    <NoColumna> Public Property group_concat_id As String = ""
    ''' <summary>The payment order line this entry was rebuilt from (0: none).</summary>
    <NoColumna> Public Property lineaid As Integer

    Public Sub New()
    End Sub

    Public Sub New(cuenta_id As Integer, debe As Decimal, haber As Decimal, conciliado As Boolean, vencimiento As Date, proceso_id As Integer,
                   entidad_id As Integer, moneda_id As Integer, reg_real As Boolean, Optional comprobante As String = "", Optional cuota As Integer = 0, Optional cuotas As Integer = 0)
        Me.cuenta_id = cuenta_id
        Me.debe = debe
        Me.haber = haber
        Me.conciliado = conciliado
        Me.vencimiento = vencimiento
        Me.proceso_id = proceso_id
        Me.entidad_id = entidad_id
        Me.moneda_id = moneda_id
        Me.reg_real = reg_real
        Me.comprobante = If(comprobante, "")
        Me.cuota = cuota
        Me.cuotas = cuotas
    End Sub

    Public Sub New(cuenta_id As Integer, debe As Decimal, haber As Decimal, conciliado As Boolean, vencimiento As Date, proceso_id As Integer,
                   entidad_id As Integer, moneda_id As Integer, sucursal_id As Integer, reg_real As Boolean, comprobante As String, cuota As Integer, cuotas As Integer)
        Me.New(cuenta_id, debe, haber, conciliado, vencimiento, proceso_id, entidad_id, moneda_id, reg_real, comprobante, cuota, cuotas)
        Me.sucursal_id = sucursal_id
    End Sub

    Public Function FillBylibro_diario(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

#Region "Calculados"
    ''' <summary>Debit balance of the entry (debe - haber).</summary>
    Public ReadOnly Property v_Importe As Decimal
        Get
            Return debe - haber
        End Get
    End Property

    ''' <summary>Credit balance of the entry (haber - debe): what is owed to the supplier.</summary>
    Public ReadOnly Property v_ImporteAcreedor As Decimal
        Get
            Return haber - debe
        End Get
    End Property

    Public ReadOnly Property cuota_cuotas As String
        Get
            Return cuota & "/" & cuotas
        End Get
    End Property

    Public ReadOnly Property v_Moneda As String
        Get
            Return If(Moneda.nombre, "")
        End Get
    End Property

    ''' <summary>The supplier payment that produced the entry (extra value pago_prov_id), 0 if none.</summary>
    Public ReadOnly Property vAdiPagoProvID As Integer
        Get
            Return CInt(Val(_adicionales.Valor(vNombreAdicPagoProvID)))
        End Get
    End Property

    ''' <summary>The invoice of the entry's process (0 if none).</summary>
    Public ReadOnly Property factura_id As Integer
        Get
            If proceso_id = 0 Then Return 0
            Return Proceso.Factura.id
        End Get
    End Property

    ''' <summary>The voucher of the entry's process: its invoice, otherwise its expense.</summary>
    Public ReadOnly Property comprobante_id As Integer
        Get
            If proceso_id = 0 Then Return 0
            If Proceso.Factura.id > 0 Then Return Proceso.Factura.id
            Return Proceso.Gasto.id
        End Get
    End Property

    ''' <summary>Another live payment order that has taken this entry in one of its lines, Nothing if none.</summary>
    Public ReadOnly Property vOrdenPagoAsociadaPorAnticipo As orden_pago
        Get
            If id = 0 Then Return Nothing
            Dim l = Listar(Of orden_pago)("SELECT op.* FROM orden_pago op JOIN orden_pago_linea l ON l.orden_pago_id = op.id " &
                                          "WHERE l.libro_diario_id = @id AND IFNULL(op.anulado, 0) = 0 AND IFNULL(op.proceso_id, 0) <> @proc LIMIT 1",
                                          Nothing, "@id", id, "@proc", proceso_id)
            Return l.FirstOrDefault
        End Get
    End Property

    Public Sub setAdicional(nombre As String, valor As Object)
        _adicionales.Poner(nombre, valor)
    End Sub

    Public Function Clone() As libro_diario
        Dim c = CType(MemberwiseClone(), libro_diario)
        c._adicionales = AdicionalesFila.Leer(_adicionales.Texto)
        Return c
    End Function
#End Region

#Region "Navegacion"
    Private _Cuenta As cuenta
    Private _Cuenta_k As Integer
    Public Property Cuenta As cuenta
        Get
            Return Navegacion.Uno(_Cuenta, _Cuenta_k, cuenta_id)
        End Get
        Set(value As cuenta)
            _Cuenta = value : _Cuenta_k = -1
        End Set
    End Property

    Private _Moneda As moneda
    Private _Moneda_k As Integer
    Public Property Moneda As moneda
        Get
            Return Navegacion.Uno(_Moneda, _Moneda_k, moneda_id)
        End Get
        Set(value As moneda)
            _Moneda = value : _Moneda_k = -1
        End Set
    End Property

    Private _Entidad As entidad
    Private _Entidad_k As Integer
    Public Property Entidad As entidad
        Get
            Return Navegacion.Uno(_Entidad, _Entidad_k, entidad_id)
        End Get
        Set(value As entidad)
            _Entidad = value : _Entidad_k = -1
        End Set
    End Property

    Private _Proceso As proceso
    Private _Proceso_k As Integer
    Public Property Proceso As proceso
        Get
            Return Navegacion.Uno(_Proceso, _Proceso_k, proceso_id)
        End Get
        Set(value As proceso)
            _Proceso = value : _Proceso_k = -1
        End Set
    End Property

    Private _Sucursal As sucursal
    Private _Sucursal_k As Integer
    Public Property Sucursal As sucursal
        Get
            Return Navegacion.Uno(_Sucursal, _Sucursal_k, sucursal_id)
        End Get
        Set(value As sucursal)
            _Sucursal = value : _Sucursal_k = -1
        End Set
    End Property

    Private _Banco_Conciliacion As banco_conciliacion
    ''' <summary>The bank reconciliation of this entry (a new one when it is not reconciled).</summary>
    Public Property Banco_Conciliacion As banco_conciliacion
        Get
            Return Navegacion.UnoPor(_Banco_Conciliacion, "libro_diario_id", id)
        End Get
        Set(value As banco_conciliacion)
            _Banco_Conciliacion = value
        End Set
    End Property

    Private _Forma_pago As forma_pago
    ''' <summary>The payment form that posts on the entry's account.</summary>
    Public Property Forma_pago As forma_pago
        Get
            If _Forma_pago Is Nothing Then
                _Forma_pago = New forma_pago
                If cuenta_id > 0 Then _Forma_pago.CargarDonde("cuenta_id = @c ORDER BY id", Nothing, Nothing, "@c", cuenta_id)
            End If
            Return _Forma_pago
        End Get
        Set(value As forma_pago)
            _Forma_pago = value
        End Set
    End Property

    Private _ChequeMovimiento As cheque_movimiento
    ''' <summary>The cheque movement posted with this entry (a new one when none).</summary>
    Public Property ChequeMovimiento As cheque_movimiento
        Get
            If _ChequeMovimiento Is Nothing Then
                _ChequeMovimiento = New cheque_movimiento
                If id > 0 Then _ChequeMovimiento.CargarDonde("libro_diario_id = @id ORDER BY id DESC", Nothing, Nothing, "@id", id)
            End If
            Return _ChequeMovimiento
        End Get
        Set(value As cheque_movimiento)
            _ChequeMovimiento = value
        End Set
    End Property

    Private _Libro_Iva_Linea As libro_iva_linea
    ''' <summary>The VAT book line of this entry (a new one when none).</summary>
    Public Property Libro_Iva_Linea As libro_iva_linea
        Get
            If _Libro_Iva_Linea Is Nothing Then
                _Libro_Iva_Linea = New libro_iva_linea
                If id > 0 Then _Libro_Iva_Linea.CargarDonde("libro_diario_id = @id", Nothing, Nothing, "@id", id)
            End If
            Return _Libro_Iva_Linea
        End Get
        Set(value As libro_iva_linea)
            _Libro_Iva_Linea = value
        End Set
    End Property
#End Region

#Region "Consultas"
    Public Shared Function FillListByProceso(proceso_id As Integer, conn As MySqlConnection) As List(Of libro_diario)
        Return Listar(Of libro_diario)("SELECT * FROM libro_diario WHERE proceso_id = @p ORDER BY id", conn, "@p", proceso_id)
    End Function

    Public Shared Function FillListByProcesoIds(proceso_ids As List(Of Integer), conn As MySqlConnection) As List(Of libro_diario)
        If proceso_ids Is Nothing OrElse proceso_ids.Count = 0 Then Return New List(Of libro_diario)
        Dim pars As New List(Of Object)
        Dim sql = "SELECT * FROM libro_diario WHERE proceso_id IN (" & ListaParametros("@p", proceso_ids, pars) & ") ORDER BY id"
        Return Listar(Of libro_diario)(sql, conn, pars.ToArray)
    End Function

    ''' <summary>Builds "@p0, @p1, ..." for an IN list and adds the pairs to pars.</summary>
    Friend Shared Function ListaParametros(prefijo As String, valores As IEnumerable(Of Integer), pars As List(Of Object)) As String
        Dim nombres As New List(Of String)
        Dim i = pars.Count
        For Each v In valores.Distinct
            Dim n = prefijo & i
            nombres.Add(n)
            pars.Add(n) : pars.Add(v)
            i += 1
        Next
        If nombres.Count = 0 Then Return "NULL"
        Return String.Join(", ", nombres)
    End Function

    ''' <summary>
    ''' The supplier's (entity's) unpaid entries on its supplier accounts (children of the parent
    ''' account CUENTA MADRE PROVEEDOR, or the given account), due in [desde, hasta]. Each entry's
    ''' debe includes what settled (confirmed, not voided) payment orders already paid of it; the
    ''' entries left with no balance, and the entries that payment orders and their payments post
    ''' to cancel debt (and the reversals of voided orders), are not returned. reg_real and
    ''' conciliado filter only when given.
    ''' </summary>
    Public Shared Function FillListDeudaPendienteProv(entidad_id As Integer, desde As Date, hasta As Date, reg_real As Boolean?, conciliado As Boolean?, cuenta_id As Integer) As List(Of libro_diario)
        Dim pars As New List(Of Object) From {"@ent", entidad_id, "@desde", desde, "@hasta", hasta}
        Dim sql = "SELECT ld.id, ld.fechahora, ld.vencimiento, ld.cuenta_id, ld.debe + IFNULL(pg.pagado, 0) AS debe, ld.haber, ld.conciliado, ld.reg_real, " &
                  "ld.proceso_id, ld.entidad_id, ld.moneda_id, ld.sucursal_id, ld.comprobante, ld.cuota, ld.cuotas, ld.corte, ld.adicional " &
                  "FROM libro_diario ld " &
                  "LEFT JOIN (SELECT l.libro_diario_id, SUM(l.importe) AS pagado FROM orden_pago_linea l JOIN orden_pago op ON op.id = l.orden_pago_id " &
                  "           WHERE IFNULL(op.proceso_id, 0) > 0 AND IFNULL(op.anulado, 0) = 0 GROUP BY l.libro_diario_id) pg ON pg.libro_diario_id = ld.id " &
                  "WHERE ld.entidad_id = @ent AND ld.vencimiento BETWEEN @desde AND @hasta " &
                  "AND NOT (ld.proceso_id > 0 AND ld.proceso_id IN (SELECT proceso_id FROM orden_pago WHERE IFNULL(proceso_id, 0) > 0 " &
                  "     UNION SELECT anulado FROM orden_pago WHERE IFNULL(anulado, 0) > 0 " &
                  "     UNION SELECT proceso_id FROM pago_prov WHERE IFNULL(proceso_id, 0) > 0)) " &
                  "AND ROUND(ld.haber - ld.debe - IFNULL(pg.pagado, 0), 2) <> 0 "
        If cuenta_id > 0 Then
            sql &= "AND ld.cuenta_id = @cta "
            pars.Add("@cta") : pars.Add(cuenta_id)
        Else
            sql &= "AND ld.cuenta_id IN (SELECT id FROM cuenta WHERE madre_id = @madre) "
            pars.Add("@madre") : pars.Add(CuentaMadreProveedorId())
        End If
        If reg_real.HasValue Then
            sql &= "AND ld.reg_real = @real "
            pars.Add("@real") : pars.Add(reg_real.Value)
        End If
        If conciliado.HasValue Then
            sql &= "AND ld.conciliado = @conc "
            pars.Add("@conc") : pars.Add(conciliado.Value)
        End If
        sql &= "ORDER BY ld.vencimiento, ld.cuota, ld.id"
        Return Listar(Of libro_diario)(sql, Nothing, pars.ToArray)
    End Function

    Private Shared Function CuentaMadreProveedorId() As Integer
        Return CInt(Val(Navegacion.ValorParametro("CUENTA MADRE PROVEEDOR", 21100000, "Cuenta madre de deuda con el proveedor (pasivo)")))
    End Function

    ''' <summary>
    ''' Entries on the given accounts, filtered by each argument that is given (dates on the due
    ''' date, entity, process, conciliado, reg_real, voucher, processes), leaving out the ids in
    ''' lstIdsExcluidos. agrupado sums the entries of one voucher (voucher, account, instalment,
    ''' flags, currency, entity) into one row whose id is the first and group_concat_id lists
    ''' them all, whatever process posted them: the line that applies an advance is posted under
    ''' the payment order's process with the advance's voucher, and nets against it. soloConSaldo
    ''' keeps rows whose balance is not zero; soloSaldoAcreedor those with haber over debe,
    ''' soloSaldoDeudor those with debe over haber. soloConProceso and
    ''' soloSinProceso filter on proceso_id; ordenDescendente sorts newest due date first.
    ''' </summary>
    Public Shared Function FillListGenerico(conn As MySqlConnection, lstCuentaIds As List(Of Integer), Optional desde As Date? = Nothing, Optional hasta As Date? = Nothing,
                                            Optional entidad_id As Integer = 0, Optional proceso_id As Integer = 0, Optional conciliado As Boolean? = Nothing, Optional reg_real As Boolean? = Nothing,
                                            Optional agrupado As Boolean = False, Optional soloConSaldo As Boolean = False, Optional soloSaldoAcreedor As Boolean = False, Optional soloSaldoDeudor As Boolean = False,
                                            Optional lstIdsExcluidos As List(Of Integer) = Nothing, Optional comprobante As String = "",
                                            Optional soloConProceso As Boolean = False, Optional soloSinProceso As Boolean = False, Optional ordenDescendente As Boolean = False,
                                            Optional lstProcesoIds As List(Of Integer) = Nothing) As List(Of libro_diario)
        Dim pars As New List(Of Object)
        Dim w As New List(Of String)
        If lstCuentaIds IsNot Nothing AndAlso lstCuentaIds.Count > 0 Then w.Add("cuenta_id IN (" & ListaParametros("@c", lstCuentaIds, pars) & ")")
        If desde.HasValue AndAlso desde.Value <> Date.MinValue Then w.Add("vencimiento >= @desde") : pars.Add("@desde") : pars.Add(desde.Value.Date)
        If hasta.HasValue AndAlso hasta.Value <> Date.MinValue Then w.Add("vencimiento < @hasta") : pars.Add("@hasta") : pars.Add(hasta.Value.Date.AddDays(1))
        If entidad_id > 0 Then w.Add("entidad_id = @ent") : pars.Add("@ent") : pars.Add(entidad_id)
        If proceso_id > 0 Then w.Add("proceso_id = @proc") : pars.Add("@proc") : pars.Add(proceso_id)
        If conciliado.HasValue Then w.Add("conciliado = @conc") : pars.Add("@conc") : pars.Add(conciliado.Value)
        If reg_real.HasValue Then w.Add("reg_real = @real") : pars.Add("@real") : pars.Add(reg_real.Value)
        If lstIdsExcluidos IsNot Nothing AndAlso lstIdsExcluidos.Count > 0 Then w.Add("id NOT IN (" & ListaParametros("@x", lstIdsExcluidos, pars) & ")")
        If Not String.IsNullOrEmpty(comprobante) Then w.Add("comprobante = @comp") : pars.Add("@comp") : pars.Add(comprobante)
        If soloConProceso Then w.Add("proceso_id > 0")
        If soloSinProceso Then w.Add("IFNULL(proceso_id, 0) = 0")
        If lstProcesoIds IsNot Nothing AndAlso lstProcesoIds.Count > 0 Then w.Add("proceso_id IN (" & ListaParametros("@pr", lstProcesoIds, pars) & ")")
        Dim donde = If(w.Count > 0, " WHERE " & String.Join(" AND ", w), "")

        Dim sql As String
        If agrupado Then
            sql = "SELECT MIN(id) AS id, GROUP_CONCAT(id ORDER BY id) AS group_concat_id, MIN(fechahora) AS fechahora, MIN(vencimiento) AS vencimiento, cuenta_id, " &
                  "SUM(debe) AS debe, SUM(haber) AS haber, conciliado, reg_real, MIN(proceso_id) AS proceso_id, entidad_id, moneda_id, MIN(sucursal_id) AS sucursal_id, comprobante, cuota, " &
                  "MAX(cuotas) AS cuotas, MIN(corte) AS corte, MIN(adicional) AS adicional FROM libro_diario" & donde &
                  " GROUP BY comprobante, cuenta_id, cuota, conciliado, reg_real, moneda_id, entidad_id"
        Else
            sql = "SELECT *, '' AS group_concat_id FROM libro_diario" & donde
        End If
        sql = "SELECT * FROM (" & sql & ") t WHERE 1 = 1"
        If soloConSaldo Then sql &= " AND ROUND(debe - haber, 2) <> 0"
        If soloSaldoAcreedor Then sql &= " AND ROUND(haber - debe, 2) > 0"
        If soloSaldoDeudor Then sql &= " AND ROUND(debe - haber, 2) > 0"
        sql &= If(ordenDescendente, " ORDER BY vencimiento DESC, id DESC", " ORDER BY vencimiento, id")

        Dim lista As New List(Of libro_diario)
        For Each fila As DataRow In Consultar(sql, conn, Nothing, pars.ToArray).Rows
            Dim ld As New libro_diario
            ld.CargarFila(fila)
            ld.group_concat_id = If(IsDBNull(fila("group_concat_id")), "", CStr(fila("group_concat_id")))
            lista.Add(ld)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Balance (debe - haber) of the account from the entries recorded before the date; only the
    ''' entity's when filtrarEntidad, only the given conciliado when given.
    ''' </summary>
    Public Shared Function getSaldoAFecha(conn As MySqlConnection, cuenta_id As Integer, fecha As Date, Optional filtrarEntidad As Boolean = False,
                                          Optional entidad_id As Integer = 0, Optional conciliado As Boolean? = Nothing) As Decimal
        Dim pars As New List(Of Object) From {"@c", cuenta_id, "@f", fecha}
        Dim sql = "SELECT IFNULL(SUM(debe - haber), 0) FROM libro_diario WHERE cuenta_id = @c AND IFNULL(fechahora, vencimiento) < @f"
        If filtrarEntidad Then sql &= " AND entidad_id = @e" : pars.Add("@e") : pars.Add(entidad_id)
        If conciliado.HasValue Then sql &= " AND conciliado = @conc" : pars.Add("@conc") : pars.Add(conciliado.Value)
        Dim v = Escalar(sql, conn, Nothing, pars.ToArray)
        Return If(v Is Nothing, 0D, CDec(v))
    End Function
#End Region

#Region "Asientos"
    ''' <summary>
    ''' Posts the entries that carry an amount (zero lines are left out) as new journal lines, in the
    ''' transaction: each one gets a new id, also a copy (Clone) of a posted entry, as reversals are.
    ''' </summary>
    Public Shared Sub AsientoContable(lst As List(Of libro_diario), conn As MySqlConnection, trn As MySqlTransaction)
        If lst Is Nothing Then Exit Sub
        For Each ld In lst.Where(Function(l) l.debe <> 0 OrElse l.haber <> 0)
            ld.id = 0
        Next
        AsientoContableTodo(lst, False, True, conn, trn)
    End Sub

    ''' <summary>Saves every entry of the list (new ones inserted, the others updated), in the transaction.</summary>
    Public Shared Sub AsientoContableTodo(lst As List(Of libro_diario), conn As MySqlConnection, trn As MySqlTransaction)
        AsientoContableTodo(lst, True, True, conn, trn)
    End Sub

    ''' <summary>
    ''' Saves the entries of the list in the transaction: new ones (id 0) are inserted; those with an
    ''' id are updated when actualizarExistentes (left as they are otherwise); entries with no amount
    ''' are saved only when incluirCeros. Entries without a date-time or branch take the server's
    ''' now and the session's branch.
    ''' </summary>
    Public Shared Sub AsientoContableTodo(lst As List(Of libro_diario), incluirCeros As Boolean, actualizarExistentes As Boolean, conn As MySqlConnection, trn As MySqlTransaction)
        If lst Is Nothing Then Exit Sub
        Dim ahora As Date = Date.MinValue
        For Each ld In lst
            If Not incluirCeros AndAlso ld.debe = 0 AndAlso ld.haber = 0 Then Continue For
            If ld.id > 0 AndAlso Not actualizarExistentes Then Continue For
            If ld.fechahora = Date.MinValue Then
                If ahora = Date.MinValue Then ahora = ClsMain.FechaHora
                ld.fechahora = ahora
            End If
            If ld.sucursal_id = 0 AndAlso ClsVariablesSesion.Instancia.Sucursal IsNot Nothing Then ld.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            ld.InsertUpdate(conn, trn)
        Next
    End Sub
#End Region

End Class

''' <summary>Named extra values of a row (libro_diario, orden_pago_linea), kept as text "name=value;...".</summary>
Friend Class AdicionalesFila
    Private ReadOnly _valores As New Dictionary(Of String, String)

    Public Sub Poner(nombre As String, valor As Object)
        Dim s As String
        If valor Is Nothing OrElse IsDBNull(valor) Then
            s = ""
        ElseIf TypeOf valor Is Date Then
            s = CDate(valor).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        ElseIf TypeOf valor Is Boolean Then
            s = If(CBool(valor), "1", "0")
        ElseIf TypeOf valor Is IFormattable Then
            s = CType(valor, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
        Else
            s = valor.ToString
        End If
        _valores(nombre) = s.Replace(";", ",").Replace("=", "-")
    End Sub

    Public Function Valor(nombre As String) As String
        Dim s As String = Nothing
        If _valores.TryGetValue(nombre, s) Then Return s
        Return ""
    End Function

    Public Function Tiene(nombre As String) As Boolean
        Return _valores.ContainsKey(nombre)
    End Function

    Public Function Entero(nombre As String) As Integer
        Return CInt(Val(Valor(nombre)))
    End Function

    Public Function Fecha(nombre As String) As Date
        Dim d As Date
        If Date.TryParseExact(Valor(nombre), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return Date.MinValue
    End Function

    Public Function Logico(nombre As String) As Boolean
        Dim s = Valor(nombre)
        Return s = "1" OrElse s.ToUpper = "TRUE"
    End Function

    Public ReadOnly Property Texto As String
        Get
            Return String.Join(";", _valores.Select(Function(kv) kv.Key & "=" & kv.Value))
        End Get
    End Property

    Public Shared Function Leer(texto As String) As AdicionalesFila
        Dim a As New AdicionalesFila
        If Not String.IsNullOrEmpty(texto) Then
            For Each par In texto.Split(";"c)
                Dim i = par.IndexOf("="c)
                If i > 0 Then a._valores(par.Substring(0, i)) = par.Substring(i + 1)
            Next
        End If
        Return a
    End Function
End Class

''' <summary>Lazy loading of navigation properties of the entities, and the text of a setting.</summary>
Friend Module Navegacion
    ''' <summary>The text of a setting (parametro.GetValor gives the text or the row).</summary>
    Friend Function ValorParametro(nombre As String, valorDefecto As Object, descripcion As String) As String
        Dim v As Object = parametro.GetValor(nombre, valorDefecto, descripcion)
        If v Is Nothing Then Return ""
        If TypeOf v Is String Then Return CStr(v)
        Return CStr(v.valor)
    End Function

    ''' <summary>
    ''' The row of T with the given id, loaded into campo (an empty T when id is 0). clave is the id
    ''' campo was loaded for (-1: a caller set it); a loaded one is read again when the id changes.
    ''' </summary>
    Friend Function Uno(Of T As {EntidadBase, New})(ByRef campo As T, ByRef clave As Integer, id As Integer) As T
        If campo Is Nothing OrElse (clave >= 0 AndAlso clave <> id) Then
            campo = New T
            If id > 0 Then campo.Cargar(id, Nothing)
            clave = id
        End If
        Return campo
    End Function

    ''' <summary>The first row of T whose columna equals valor, loaded once into campo (an empty T when none).</summary>
    Friend Function UnoPor(Of T As {EntidadBase, New})(ByRef campo As T, columna As String, valor As Integer) As T
        If campo Is Nothing Then
            campo = New T
            If valor > 0 Then campo.CargarDonde(columna & " = @v ORDER BY id DESC", Nothing, Nothing, "@v", valor)
        End If
        Return campo
    End Function

    ''' <summary>The rows of T whose columna equals id, loaded once into campo.</summary>
    Friend Function Hijos(Of T As {EntidadBase, New})(ByRef campo As List(Of T), columna As String, id As Integer) As List(Of T)
        If campo Is Nothing Then
            If id > 0 Then
                campo = EntidadBase.Listar(Of T)("SELECT * FROM " & GetType(T).Name & " WHERE " & columna & " = @id ORDER BY id", Nothing, "@id", id)
            Else
                campo = New List(Of T)
            End If
        End If
        Return campo
    End Function
End Module
