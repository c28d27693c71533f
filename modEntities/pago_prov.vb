''' <summary>A payment to a supplier within a payment order, in one payment form.</summary>
Public Class pago_prov
    Inherits EntidadBase

    Public Property id As Integer
    ''' <summary>
    ''' Drives Orden_pago, which loads only when this is positive, and is the filter of
    ''' FillListByOrden_pago.
    ''' </summary>
    Public Property orden_pago_id As Integer
    Public Property forma_pago_id As Integer
    ''' <summary>The process that credited (posted) the payment (0: not yet).</summary>
    Public Property proceso_id As Integer
    Public Property fecha As Date
    Public Property importe As Decimal
    Public Property conciliado As Boolean
    Public Property deposito As Boolean
    ''' <summary>The advance entry this payment applies (0: none).</summary>
    Public Property libro_diario_id As Integer

    ''' <summary>The banknotes handed over in this payment (cash).</summary>
    <NoColumna> Public Property v_lst_Billete As New List(Of billete)
    ''' <summary>An id for telling apart payments not saved yet (grids, copies).</summary>
    <NoColumna> Public Property v_idAux As Integer

    ''' <summary>A copy of the payment's values; its related objects are loaded again or set by the caller.</summary>
    Public Function Clone() As pago_prov
        ' MemberwiseClone is a shallow copy, so every field, cached navigation objects included,
        ' starts out shared with the original; the next lines break those links.
        Dim c = CType(MemberwiseClone(), pago_prov)
        ' Clearing the caches makes the copy resolve its related objects again on read, unless the
        ' caller assigns them first; the key fields beside them are copied unchanged.
        c._Forma_pago = Nothing : c._Orden_pago = Nothing : c._Proceso = Nothing : c._LibroDiario = Nothing
        c._ChequeMovimiento = Nothing : c._PagoProvTarjeta = Nothing : c._Pago_prov_cuenta = Nothing : c._lst_PagoProvProceso = Nothing
        ' A new list holding the same banknote objects: adding or removing banknotes on one
        ' payment leaves the other's list alone, though the billete items themselves are shared.
        ' v_idAux is copied as is, so the copy carries the original's auxiliary id until the
        ' caller sets another.
        c.v_lst_Billete = New List(Of billete)(v_lst_Billete)
        Return c
    End Function

    ''' <summary>The currency the payment is made in: its payment form's.</summary>
    Public ReadOnly Property ApagarMoneda As moneda
        Get
            ' Reading this resolves Forma_pago and then its Moneda, so both may be loaded on first
            ' access.
            Return Forma_pago.Moneda
        End Get
    End Property

    ''' <summary>The amount in pesos.</summary>
    Public ReadOnly Property ImportePeso As Decimal
        Get
            ' Converts importe with the currency of the payment form, the same one ApagarMoneda
            ' returns.
            Return Forma_pago.Moneda.Cotizar(importe)
        End Get
    End Property

    ''' <summary>The cheque's number, bank, issue and payment dates (cheque payments' grid).</summary>
    Public ReadOnly Property v_NroCheque As String
        Get
            ' These four grid properties each go through ChequeMovimiento and then its Cheque; the
            ' movement is found by pago_prov_id = id.
            Return ChequeMovimiento.Cheque.nro_cheque
        End Get
    End Property

    Public ReadOnly Property v_BancoCheque As String
        Get
            Return ChequeMovimiento.Cheque.v_Banco
        End Get
    End Property

    Public ReadOnly Property v_EmisionCheque As Date
        Get
            Return ChequeMovimiento.Cheque.fecha_emision
        End Get
    End Property

    Public ReadOnly Property v_FechaPagoCheque As Date
        Get
            Return ChequeMovimiento.Cheque.vencimiento
        End Get
    End Property

    Public Function FillBypago_prov(id As Integer, conn As MySqlConnection) As Boolean
        ' Delegates to Cargar with the same id and connection and returns its result.
        Return Cargar(id, conn)
    End Function

#Region "Navegacion"
    Private _Forma_pago As forma_pago
    Private _Forma_pago_k As Integer
    Public Property Forma_pago As forma_pago
        Get
            Return Navegacion.Uno(_Forma_pago, _Forma_pago_k, forma_pago_id)
        End Get
        Set(value As forma_pago)
            _Forma_pago = value : _Forma_pago_k = -1
        End Set
    End Property

    Private _Orden_pago As orden_pago
    Public Property Orden_pago As orden_pago
        Get
            ' Unlike the Navegacion.Uno properties, this creates and caches an empty orden_pago
            ' even when orden_pago_id is 0, so it never returns Nothing; it is loaded only for a
            ' positive id, passing Nothing as the connection. The cache is not refreshed if
            ' orden_pago_id changes later; setting the property to Nothing makes the next read
            ' build it again.
            If _Orden_pago Is Nothing Then
                _Orden_pago = New orden_pago
                If orden_pago_id > 0 Then _Orden_pago.FillByorden_pago(orden_pago_id, Nothing)
            End If
            Return _Orden_pago
        End Get
        Set(value As orden_pago)
            _Orden_pago = value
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

    Private _LibroDiario As libro_diario
    Private _LibroDiario_k As Integer
    Public Property LibroDiario As libro_diario
        Get
            Return Navegacion.Uno(_LibroDiario, _LibroDiario_k, libro_diario_id)
        End Get
        Set(value As libro_diario)
            _LibroDiario = value : _LibroDiario_k = -1
        End Set
    End Property

    Private _ChequeMovimiento As cheque_movimiento
    Public Property ChequeMovimiento As cheque_movimiento
        Get
            ' Reverse lookup: the row whose pago_prov_id equals this payment's id; the next two
            ' detail properties use the same key.
            Return Navegacion.UnoPor(_ChequeMovimiento, "pago_prov_id", id)
        End Get
        Set(value As cheque_movimiento)
            _ChequeMovimiento = value
        End Set
    End Property

    Private _PagoProvTarjeta As pago_prov_tarjeta
    Public Property PagoProvTarjeta As pago_prov_tarjeta
        Get
            Return Navegacion.UnoPor(_PagoProvTarjeta, "pago_prov_id", id)
        End Get
        Set(value As pago_prov_tarjeta)
            _PagoProvTarjeta = value
        End Set
    End Property

    Private _Pago_prov_cuenta As pago_prov_cuenta
    Public Property Pago_prov_cuenta As pago_prov_cuenta
        Get
            Return Navegacion.UnoPor(_Pago_prov_cuenta, "pago_prov_id", id)
        End Get
        Set(value As pago_prov_cuenta)
            _Pago_prov_cuenta = value
        End Set
    End Property

    Private _lst_PagoProvProceso As List(Of pago_prov_proceso)
    Public Property lst_PagoProvProceso As List(Of pago_prov_proceso)
        Get
            ' Every allocation row with pago_prov_id = id; withholding allocations, which carry no
            ' payment id, do not appear here.
            Return Navegacion.Hijos(_lst_PagoProvProceso, "pago_prov_id", id)
        End Get
        Set(value As List(Of pago_prov_proceso))
            _lst_PagoProvProceso = value
        End Set
    End Property
#End Region

    Public Shared Function FillListByOrden_pago(orden_pago_id As Integer, conn As MySqlConnection) As List(Of pago_prov)
        ' Parameterised on @op and ordered by id.
        Return Listar(Of pago_prov)("SELECT * FROM pago_prov WHERE orden_pago_id = @op ORDER BY id", conn, "@op", orden_pago_id)
    End Function

    ''' <summary>The payments of live payment orders that were never credited (no process yet).</summary>
    Public Shared Function FillListNoAcreditados_Temp(conn As MySqlConnection) As List(Of pago_prov)
        ' IFNULL makes a NULL proceso_id count as not credited and a NULL anulado as not voided;
        ' the inner join drops payments whose order row is absent. Rows come grouped by order,
        ' then by payment id.
        Return Listar(Of pago_prov)("SELECT pp.* FROM pago_prov pp JOIN orden_pago op ON op.id = pp.orden_pago_id " &
                                    "WHERE IFNULL(pp.proceso_id, 0) = 0 AND IFNULL(op.anulado, 0) = 0 ORDER BY pp.orden_pago_id, pp.id", conn)
    End Function

End Class
