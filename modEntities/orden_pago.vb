''' <summary>A payment order to a supplier: the debts it cancels (lines), its payments and withholdings.</summary>
Public Class orden_pago
    Inherits EntidadBase

    Public Property id As Integer
    ''' <summary>
    ''' Counted per point of sale; ReturnLastNro gives the next one and vNroOrden pads it to eight
    ''' digits.
    ''' </summary>
    Public Property nro_orden As Integer
    ''' <summary>
    ''' 0 means no point of sale: vNroOrden then prints the bare number, and ReturnLastNro counts
    ''' such orders as one series.
    ''' </summary>
    Public Property pto_vta_id As Integer
    Public Property proveedor_id As Integer
    Public Property empresa_id As Integer
    Public Property fechahora As Date
    ''' <summary>When the payments were confirmed (settled).</summary>
    Public Property confirmado As Date
    ''' <summary>The settlement process (0: not settled yet).</summary>
    Public Property proceso_id As Integer
    ''' <summary>The voiding process (0: not voided).</summary>
    Public Property anulado As Integer
    Public Property observaciones As String = ""
    Public Property comunicacion_linea_id As Integer

    ''' <summary>The account payment that a cross transfer of this order pays into (0: none).</summary>
    <NoColumna> Public Property npPagoCuentaId As Integer

    Public Sub New()
        ' Marks the order as new; lst_OrdenPagoRetencion loads no rows while EstadoFila is N, and
        ' FillByorden_pago and Cargadas clear the mark on loaded orders.
        EstadoFila = "N"
    End Sub

    Public Function FillByorden_pago(id As Integer, conn As MySqlConnection) As Boolean
        Dim ok = Cargar(id, conn)
        ' On a failed load the mark stays as it was, so an order built by New still counts as new.
        If ok Then EstadoFila = ""
        Return ok
    End Function

    ''' <summary>The number with its point of sale, e.g. "0003-00000125".</summary>
    Public ReadOnly Property vNroOrden As String
        Get
            ' Example: nro_orden 125 pads to 00000125 and gets the point of sale's vNro plus a
            ' hyphen in front; numbers beyond eight digits print in full.
            If pto_vta_id > 0 Then Return PtoVta.vNro & "-" & nro_orden.ToString("00000000")
            Return nro_orden.ToString("00000000")
        End Get
    End Property

    Public ReadOnly Property ProvRazonSocial As String
        Get
            ' Goes through Proveedor, so it reads the supplier that property resolves for
            ' proveedor_id.
            Return Proveedor.razon_social
        End Get
    End Property

#Region "Navegacion"
    Private _Proveedor As proveedor
    Private _Proveedor_k As Integer
    Public Property Proveedor As proveedor
        Get
            ' Navegacion.Uno gets the cached field, its key and proveedor_id; every setter in this
            ' region that has a key stores -1 in it after assigning the field.
            Return Navegacion.Uno(_Proveedor, _Proveedor_k, proveedor_id)
        End Get
        Set(value As proveedor)
            _Proveedor = value : _Proveedor_k = -1
            ' Among the setters here only this one copies the new object's id into its column, and
            ' a Nothing value leaves proveedor_id as it was; Proceso, ProcesoAnulado, PtoVta and
            ' Comunicacion_linea never change proceso_id, anulado, pto_vta_id or
            ' comunicacion_linea_id.
            If value IsNot Nothing Then proveedor_id = value.id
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

    Private _ProcesoAnulado As proceso
    Private _ProcesoAnulado_k As Integer
    Public Property ProcesoAnulado As proceso
        Get
            ' Keyed on anulado, which holds the voiding process's id rather than a flag.
            Return Navegacion.Uno(_ProcesoAnulado, _ProcesoAnulado_k, anulado)
        End Get
        Set(value As proceso)
            _ProcesoAnulado = value : _ProcesoAnulado_k = -1
        End Set
    End Property

    Private _PtoVta As pto_vta
    Private _PtoVta_k As Integer
    Public Property PtoVta As pto_vta
        Get
            Return Navegacion.Uno(_PtoVta, _PtoVta_k, pto_vta_id)
        End Get
        Set(value As pto_vta)
            _PtoVta = value : _PtoVta_k = -1
        End Set
    End Property

    Private _Comunicacion_linea As comunicacion_linea
    Private _Comunicacion_linea_k As Integer
    Public Property Comunicacion_linea As comunicacion_linea
        Get
            Return Navegacion.Uno(_Comunicacion_linea, _Comunicacion_linea_k, comunicacion_linea_id)
        End Get
        Set(value As comunicacion_linea)
            _Comunicacion_linea = value : _Comunicacion_linea_k = -1
        End Set
    End Property

    Private _DevengamientoProceso As devengamiento_proceso
    ''' <summary>The accrual link of the order's process (Nothing when it has none).</summary>
    Public Property DevengamientoProceso As devengamiento_proceso
        Get
            ' Queries only while nothing is cached and the order is settled (proceso_id above 0);
            ' a search that finds no row caches nothing, so each later read queries again.
            If _DevengamientoProceso Is Nothing AndAlso proceso_id > 0 Then
                Dim d As New devengamiento_proceso
                ' CargarDonde binds @p to proceso_id; the object is kept only when it reports that
                ' a row was loaded.
                If d.CargarDonde("proceso_id = @p", Nothing, Nothing, "@p", proceso_id) Then _DevengamientoProceso = d
            End If
            Return _DevengamientoProceso
        End Get
        Set(value As devengamiento_proceso)
            _DevengamientoProceso = value
        End Set
    End Property

    Private _lst_OrdenPagoLinea As List(Of orden_pago_linea)
    Public Property lst_OrdenPagoLinea As List(Of orden_pago_linea)
        Get
            Return Navegacion.Hijos(_lst_OrdenPagoLinea, "orden_pago_id", id)
        End Get
        Set(value As List(Of orden_pago_linea))
            _lst_OrdenPagoLinea = value
        End Set
    End Property

    Private _lst_OrdenPagoRetencion As List(Of orden_pago_retencion)
    ''' <summary>
    ''' The saved withholdings of the order. A new order (EstadoFila N) loads none: ClsLiquidacionProv
    ''' adds to this list each withholding it saves with the order.
    ''' </summary>
    Public Property lst_OrdenPagoRetencion As List(Of orden_pago_retencion)
        Get
            Return Navegacion.Hijos(_lst_OrdenPagoRetencion, "orden_pago_id", If(EstadoFila = "N", 0, id))
        End Get
        Set(value As List(Of orden_pago_retencion))
            _lst_OrdenPagoRetencion = value
        End Set
    End Property

    Private _lst_PagoProv As List(Of pago_prov)
    Public Property lst_PagoProv As List(Of pago_prov)
        Get
            Return Navegacion.Hijos(_lst_PagoProv, "orden_pago_id", id)
        End Get
        Set(value As List(Of pago_prov))
            _lst_PagoProv = value
        End Set
    End Property

    Private _lst_PagoProvProceso As List(Of pago_prov_proceso)
    ''' <summary>The allocations of the order: those of its payments and those of its withholdings.</summary>
    Public Property lst_PagoProvProceso As List(Of pago_prov_proceso)
        Get
            If _lst_PagoProvProceso Is Nothing Then
                ' An unsaved order (id 0) gets an empty list without a query; it is cached like a
                ' loaded one, so rows saved later show up only after the setter replaces it.
                If id > 0 Then
                    ' One query with OR returns each allocation once even when it matches both the
                    ' order and one of its payments; rows come in id order.
                    _lst_PagoProvProceso = Listar(Of pago_prov_proceso)(
                        "SELECT * FROM pago_prov_proceso WHERE orden_pago_id = @id OR pago_prov_id IN (SELECT id FROM pago_prov WHERE orden_pago_id = @id) ORDER BY id",
                        Nothing, "@id", id)
                Else
                    _lst_PagoProvProceso = New List(Of pago_prov_proceso)
                End If
            End If
            Return _lst_PagoProvProceso
        End Get
        Set(value As List(Of pago_prov_proceso))
            _lst_PagoProvProceso = value
        End Set
    End Property
#End Region

#Region "Consultas"
    ''' <summary>
    ''' Every query below passes its result through here, so the orders they return count as saved
    ''' and lst_OrdenPagoRetencion loads their withholdings by id.
    ''' </summary>
    Private Shared Function Cargadas(l As List(Of orden_pago)) As List(Of orden_pago)
        For Each op In l
            op.EstadoFila = ""
        Next
        Return l
    End Function

    ''' <summary>The next order number of the point of sale.</summary>
    Public Shared Function ReturnLastNro(pto_vta_id As Integer) As Integer
        ' Example: if the point of sale's highest number is 125 the result is 126; with no orders
        ' MAX is NULL, IFNULL makes it 0 and the result is 1. A NULL pto_vta_id counts as 0,
        ' matching orders without a point of sale.
        Dim v = Escalar("SELECT IFNULL(MAX(nro_orden), 0) + 1 FROM orden_pago WHERE IFNULL(pto_vta_id, 0) = @pv", Nothing, Nothing, "@pv", pto_vta_id)
        Return If(v Is Nothing, 1, CInt(v))
    End Function

    ''' <summary>Condition: the order has a line on an entry of the account.</summary>
    Private Shared Function CondicionCuenta(alias_ As String) As String
        ' alias_ is pasted into the SQL text as the orders table's alias, and the caller must bind
        ' @cta; both callers add it right after.
        Return " AND EXISTS (SELECT 1 FROM orden_pago_linea l JOIN libro_diario ld ON ld.id = l.libro_diario_id WHERE l.orden_pago_id = " & alias_ & ".id AND ld.cuenta_id = @cta)"
    End Function

    ''' <summary>
    ''' The supplier's orders dated in [desde, hasta], filtered by number (nro_orden), id, account
    ''' of the entries they cancel, voided or not, and settled or not, each only when given.
    ''' </summary>
    Public Shared Function FillListByFilter(conn As MySqlConnection, nro_orden As String, id As Integer, proveedor_id As Integer, desde As Date, hasta As Date,
                                            Optional cuenta_id As Integer = 0, Optional anulada As Boolean? = Nothing, Optional liquidada As Boolean? = Nothing) As List(Of orden_pago)
        ' pars holds name and value in turn. The upper bound is midnight of the day after hasta
        ' with a strict <, so the whole last day is included: desde and hasta on the same day
        ' select just that day.
        Dim pars As New List(Of Object) From {"@desde", desde.Date, "@hasta", hasta.Date.AddDays(1)}
        Dim sql = "SELECT op.* FROM orden_pago op WHERE op.fechahora >= @desde AND op.fechahora < @hasta"
        ' A blank or whitespace nro_orden adds no filter; otherwise the trimmed text is bound
        ' against the numeric column.
        If Not String.IsNullOrWhiteSpace(nro_orden) Then sql &= " AND op.nro_orden = @nro" : pars.Add("@nro") : pars.Add(nro_orden.Trim)
        If id > 0 Then sql &= " AND op.id = @id" : pars.Add("@id") : pars.Add(id)
        If proveedor_id > 0 Then sql &= " AND op.proveedor_id = @prov" : pars.Add("@prov") : pars.Add(proveedor_id)
        ' The parameter name must be @cta, the one the SQL of CondicionCuenta uses.
        If cuenta_id > 0 Then sql &= CondicionCuenta("op") : pars.Add("@cta") : pars.Add(cuenta_id)
        ' Nothing leaves voided orders unfiltered; True keeps anulado above 0, False keeps 0 or
        ' NULL. liquidada does the same on proceso_id.
        If anulada.HasValue Then sql &= If(anulada.Value, " AND IFNULL(op.anulado, 0) > 0", " AND IFNULL(op.anulado, 0) = 0")
        If liquidada.HasValue Then sql &= If(liquidada.Value, " AND IFNULL(op.proceso_id, 0) > 0", " AND IFNULL(op.proceso_id, 0) = 0")
        sql &= " ORDER BY op.fechahora, op.id"
        Return Cargadas(Listar(Of orden_pago)(sql, conn, pars.ToArray))
    End Function

    ''' <summary>The supplier's live orders not settled yet, only those cancelling entries of the account when given.</summary>
    Public Shared Function FillListSinLiquidar(conn As MySqlConnection, proveedor_id As Integer, Optional cuenta_id As Integer = 0) As List(Of orden_pago)
        Dim pars As New List(Of Object) From {"@prov", proveedor_id}
        ' Settled means proceso_id above 0 and voided means anulado above 0, with NULL taken as 0
        ' in both.
        Dim sql = "SELECT op.* FROM orden_pago op WHERE op.proveedor_id = @prov AND IFNULL(op.proceso_id, 0) = 0 AND IFNULL(op.anulado, 0) = 0"
        If cuenta_id > 0 Then sql &= CondicionCuenta("op") : pars.Add("@cta") : pars.Add(cuenta_id)
        Return Cargadas(Listar(Of orden_pago)(sql & " ORDER BY op.id", conn, pars.ToArray))
    End Function

    Public Shared Function FillListByProcesoIds(proceso_ids As List(Of Integer), conn As MySqlConnection) As List(Of orden_pago)
        ' An empty or Nothing list returns at once; an IN () with no items is not valid SQL.
        If proceso_ids Is Nothing OrElse proceso_ids.Count = 0 Then Return New List(Of orden_pago)
        Dim pars As New List(Of Object)
        ' The SQL argument is evaluated before pars.ToArray, so whatever
        ' libro_diario.ListaParametros adds to pars is in the array; this query sets no row order.
        Return Cargadas(Listar(Of orden_pago)("SELECT * FROM orden_pago WHERE proceso_id IN (" & libro_diario.ListaParametros("@p", proceso_ids, pars) & ")", conn, pars.ToArray))
    End Function

    Public Shared Function FillListByIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of orden_pago)
        If ids Is Nothing OrElse ids.Count = 0 Then Return New List(Of orden_pago)
        Dim pars As New List(Of Object)
        Return Cargadas(Listar(Of orden_pago)("SELECT * FROM orden_pago WHERE id IN (" & libro_diario.ListaParametros("@p", ids, pars) & ") ORDER BY id", conn, pars.ToArray))
    End Function

    ''' <summary>The orders of the suppliers that are these entities, voided or not when given.</summary>
    Public Shared Function FillListByEntidadIds(conn As MySqlConnection, entidad_ids As List(Of Integer), Optional anulada As Boolean? = Nothing) As List(Of orden_pago)
        If entidad_ids Is Nothing OrElse entidad_ids.Count = 0 Then Return New List(Of orden_pago)
        Dim pars As New List(Of Object)
        ' Joins through proveedor, so an order is picked by its supplier's entidad_id, not by
        ' proveedor_id.
        Dim sql = "SELECT op.* FROM orden_pago op JOIN proveedor p ON p.id = op.proveedor_id WHERE p.entidad_id IN (" & libro_diario.ListaParametros("@e", entidad_ids, pars) & ")"
        If anulada.HasValue Then sql &= If(anulada.Value, " AND IFNULL(op.anulado, 0) > 0", " AND IFNULL(op.anulado, 0) = 0")
        Return Cargadas(Listar(Of orden_pago)(sql & " ORDER BY op.id", conn, pars.ToArray))
    End Function

    ''' <summary>The supplier's live orders of the company that have no payment yet.</summary>
    Public Shared Function FillListByProvNoPay(proveedor_id As Integer, empresa_id As Integer, conn As MySqlConnection) As List(Of orden_pago)
        ' An order with even one pago_prov row is left out, whatever that payment's amount.
        Return Cargadas(Listar(Of orden_pago)(
            "SELECT op.* FROM orden_pago op WHERE op.proveedor_id = @prov AND op.empresa_id = @emp AND IFNULL(op.anulado, 0) = 0 " &
            "AND NOT EXISTS (SELECT 1 FROM pago_prov pp WHERE pp.orden_pago_id = op.id) ORDER BY op.fechahora, op.id",
            conn, "@prov", proveedor_id, "@emp", empresa_id))
    End Function

    ''' <summary>Settled, live orders whose settlement process has no journal entry (payments never posted).</summary>
    Public Shared Function FillListTEMPSinContab(conn As MySqlConnection) As List(Of orden_pago)
        ' A settled order with no payment rows is not listed, even though its process has no
        ' journal entry either.
        Return Cargadas(Listar(Of orden_pago)(
            "SELECT op.* FROM orden_pago op WHERE IFNULL(op.proceso_id, 0) > 0 AND IFNULL(op.anulado, 0) = 0 " &
            "AND EXISTS (SELECT 1 FROM pago_prov pp WHERE pp.orden_pago_id = op.id) " &
            "AND NOT EXISTS (SELECT 1 FROM libro_diario ld WHERE ld.proceso_id = op.proceso_id) ORDER BY op.id", conn))
    End Function

    ''' <summary>What the payments (in pesos) and the withholdings add up to.</summary>
    Public Shared Function getPagosRetenciones(lstPagoProv As List(Of pago_prov), lstOrdenPagoRetencion As List(Of orden_pago_retencion)) As Decimal
        Dim total As Decimal = 0
        ' A Nothing list adds 0, as does an empty one. Example: payments of 1000 and 500 in pesos
        ' plus a 120 withholding give 1620.
        If lstPagoProv IsNot Nothing Then total += lstPagoProv.Sum(Function(p) p.ImportePeso)
        If lstOrdenPagoRetencion IsNot Nothing Then total += lstOrdenPagoRetencion.Sum(Function(r) r.importe_retenido)
        Return total
    End Function
#End Region

End Class
