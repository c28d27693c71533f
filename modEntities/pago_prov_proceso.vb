''' <summary>
''' An allocation: how much of a supplier payment (pago_prov_id) or of a withholding (orden_pago_id,
''' retencion_id) goes to the debt of a process (invoice, expense, advance).
''' </summary>
Public Class pago_prov_proceso
    Inherits EntidadBase

    Public Property id As Integer
    ''' <summary>
    ''' Two kinds of rows share this table: a payment allocation sets pago_prov_id, while a
    ''' withholding allocation leaves it 0 and is identified by orden_pago_id with retencion_id, as
    ''' the queries below rely on.
    ''' </summary>
    Public Property pago_prov_id As Integer
    Public Property orden_pago_id As Integer
    Public Property retencion_id As Integer
    Public Property proceso_id As Integer
    Public Property libro_diario_id As Integer
    Public Property cuenta_id As Integer
    ''' <summary>The amount of the debt it pays, in apagar_moneda_id.</summary>
    Public Property apagar As Decimal
    ''' <summary>
    ''' apagar is in this currency, while importe is in the payment's, so the two amounts of one row
    ''' need not be equal.
    ''' </summary>
    Public Property apagar_moneda_id As Integer
    ''' <summary>The amount of the payment it takes, in the payment's currency.</summary>
    Public Property importe As Decimal
    Public Property conciliado As Boolean
    Public Property reg_real As Boolean
    Public Property cuota As Integer
    Public Property corte As Integer

    <NoColumna> Public Property v_Comprobante As String = ""
    ''' <summary>True for allocations whose colour is fixed (advances).</summary>
    <NoColumna> Public Property v_colorFijo As Boolean
    <NoColumna> Public Property v_deuda As Decimal
    <NoColumna> Public Property v_pagado As Decimal
    ''' <summary>The journal entry it was linked to in memory.</summary>
    <NoColumna> Public Property v_libroDiario As libro_diario

    ''' <summary>The amount paid, in pesos.</summary>
    Public ReadOnly Property v_APagarPeso As Decimal
        Get
            ' Converts apagar, not importe, with the currency of apagar_moneda_id, resolved
            ' through APagarMoneda.
            Return APagarMoneda.Cotizar(apagar)
        End Get
    End Property

#Region "Navegacion"
    Private _APagarMoneda As moneda
    Private _APagarMoneda_k As Integer
    Public Property APagarMoneda As moneda
        Get
            Return Navegacion.Uno(_APagarMoneda, _APagarMoneda_k, apagar_moneda_id)
        End Get
        Set(value As moneda)
            _APagarMoneda = value : _APagarMoneda_k = -1
        End Set
    End Property

    Private _Pago_prov As pago_prov
    Private _Pago_prov_k As Integer
    Public Property Pago_prov As pago_prov
        Get
            Return Navegacion.Uno(_Pago_prov, _Pago_prov_k, pago_prov_id)
        End Get
        Set(value As pago_prov)
            _Pago_prov = value : _Pago_prov_k = -1
        End Set
    End Property

    Private _OrdenPagoRetencion As orden_pago_retencion
    Public Property OrdenPagoRetencion As orden_pago_retencion
        Get
            ' Builds and caches an empty orden_pago_retencion on first read, so it is never
            ' Nothing; it is loaded by the pair orden_pago_id and retencion_id only when
            ' retencion_id is positive, and is not reloaded if either changes afterwards.
            If _OrdenPagoRetencion Is Nothing Then
                _OrdenPagoRetencion = New orden_pago_retencion
                If retencion_id > 0 Then _OrdenPagoRetencion.CargarDonde("orden_pago_id = @op AND retencion_id = @r", Nothing, Nothing, "@op", orden_pago_id, "@r", retencion_id)
            End If
            Return _OrdenPagoRetencion
        End Get
        Set(value As orden_pago_retencion)
            _OrdenPagoRetencion = value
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

    Private _cuenta As modEntities.cuenta
    Private _cuenta_k As Integer
    Public Property cuenta As modEntities.cuenta
        Get
            Return Navegacion.Uno(_cuenta, _cuenta_k, cuenta_id)
        End Get
        Set(value As modEntities.cuenta)
            _cuenta = value : _cuenta_k = -1
        End Set
    End Property
#End Region

#Region "Consultas"
    Public Shared Function FillListByPagoProvIds(pago_prov_ids As List(Of Integer), conn As MySqlConnection) As List(Of pago_prov_proceso)
        ' A null or empty list returns an empty result without touching the database, which also
        ' keeps the SQL from ending up with an empty IN ().
        If pago_prov_ids Is Nothing OrElse pago_prov_ids.Count = 0 Then Return New List(Of pago_prov_proceso)
        Dim pars As New List(Of Object)
        ' ListaParametros yields the placeholders for the IN list and fills pars with the ids,
        ' which then go to Listar as the parameter array.
        Return Listar(Of pago_prov_proceso)("SELECT * FROM pago_prov_proceso WHERE pago_prov_id IN (" & libro_diario.ListaParametros("@p", pago_prov_ids, pars) & ") ORDER BY id", conn, pars.ToArray)
    End Function

    ''' <summary>The withholding allocations of these orders and withholdings (no payment of their own).</summary>
    Public Shared Function FillListByRetencionIds(orden_pago_ids As List(Of Integer), retencion_ids As List(Of Integer), conn As MySqlConnection) As List(Of pago_prov_proceso)
        ' Either list being null or empty gives an empty result with no query.
        If orden_pago_ids Is Nothing OrElse retencion_ids Is Nothing OrElse orden_pago_ids.Count = 0 OrElse retencion_ids.Count = 0 Then Return New List(Of pago_prov_proceso)
        Dim pars As New List(Of Object)
        ' Both IN lists fill the one pars list, under the prefixes @o and @r so the names do not
        ' collide. The filters are independent, not paired: with orders {1, 2} and withholdings
        ' {5, 6}, a row for order 1 and withholding 6 also matches.
        Dim sql = "SELECT * FROM pago_prov_proceso WHERE orden_pago_id IN (" & libro_diario.ListaParametros("@o", orden_pago_ids, pars) & ") " &
                  "AND retencion_id IN (" & libro_diario.ListaParametros("@r", retencion_ids, pars) & ") AND IFNULL(pago_prov_id, 0) = 0 ORDER BY id"
        Return Listar(Of pago_prov_proceso)(sql, conn, pars.ToArray)
    End Function

    ''' <summary>The allocations of the supplier's saved payment orders that are not settled nor voided.</summary>
    Public Shared Function FillListPendientes(proveedor_id As Integer, conn As MySqlConnection) As List(Of pago_prov_proceso)
        ' The order is taken from the payment when the row has one, otherwise from the row itself:
        ' a row with pago_prov_id 7 uses pago_prov 7's orden_pago_id, while a row with 0 or NULL
        ' uses its own. The LEFT JOIN keeps withholding rows that have no payment. Orders with a
        ' process or marked voided are excluded, NULL counting as 0.
        Return Listar(Of pago_prov_proceso)(
            "SELECT ppp.* FROM pago_prov_proceso ppp " &
            "LEFT JOIN pago_prov pp ON pp.id = ppp.pago_prov_id " &
            "JOIN orden_pago op ON op.id = IF(IFNULL(ppp.pago_prov_id, 0) > 0, pp.orden_pago_id, ppp.orden_pago_id) " &
            "WHERE op.proveedor_id = @prov AND IFNULL(op.proceso_id, 0) = 0 AND IFNULL(op.anulado, 0) = 0 ORDER BY ppp.id",
            conn, "@prov", proveedor_id)
    End Function
#End Region

End Class
