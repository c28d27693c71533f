''' <summary>A cheque: one of the company's own (PROPIO, from a bank account) or a third party's (TERCERO).</summary>
Public Class cheque
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nro_cheque As String = ""
    ''' <summary>The bank's name as written on the cheque.</summary>
    Public Property banco As String = ""
    ''' <summary>The company's bank account it is drawn on (own cheques).</summary>
    Public Property banco_sucursal_cuenta_id As Integer
    Public Property importe As Decimal
    ''' <summary>Issue and payment dates (1900-01-01: not given yet).</summary>
    Public Property fecha_emision As Date = New Date(1900, 1, 1)
    Public Property vencimiento As Date = New Date(1900, 1, 1)
    ''' <summary>PROPIO or TERCERO.</summary>
    Public Property pertenece As String = ""
    Public Property e_cheq As Boolean
    ''' <summary>When it was rejected (1900-01-01: not rejected).</summary>
    Public Property rechazado As Date = New Date(1900, 1, 1)
    Public Property conciliado As Boolean = True
    ''' <summary>Who issued it (third-party cheques).</summary>
    Public Property entidad_id As Integer

    ''' <summary>The last movement of the cheque at the session's branch, when a caller sets it.</summary>
    <NoColumna> Public Property v_UltimoMovimientoSuc As cheque_movimiento

    Public ReadOnly Property v_Banco As String
        Get
            If banco_sucursal_cuenta_id > 0 Then Return Banco_Sucursal_Cuenta.Banco_sucursal.Banco.nombre
            Return banco
        End Get
    End Property

    ''' <summary>Its latest movement (an empty one when it has none).</summary>
    Public ReadOnly Property vUltimoMovimiento As cheque_movimiento
        Get
            Dim u = lstChequeMovimiento.OrderBy(Function(x) x.fechahora).ThenBy(Function(x) x.id).LastOrDefault
            Return If(u, New cheque_movimiento)
        End Get
    End Property

    Public ReadOnly Property vRechazado As Boolean
        Get
            Return rechazado > New Date(1900, 1, 1)
        End Get
    End Property

    Public ReadOnly Property vConciliado As Boolean
        Get
            Return conciliado
        End Get
    End Property

    ''' <summary>Held by the company: its latest movement brought it in.</summary>
    Public ReadOnly Property vEnCartera As Boolean
        Get
            Dim u = vUltimoMovimiento
            Return u.id > 0 AndAlso u.Movimiento_estado.tipo = "INGRESO" AndAlso Not vRechazado
        End Get
    End Property

    Private _lstChequeMovimiento As List(Of cheque_movimiento)
    Public Property lstChequeMovimiento As List(Of cheque_movimiento)
        Get
            Return Navegacion.Hijos(_lstChequeMovimiento, "cheque_id", id)
        End Get
        Set(value As List(Of cheque_movimiento))
            _lstChequeMovimiento = value
        End Set
    End Property

    Private _Banco_Sucursal_Cuenta As banco_sucursal_cuenta
    Private _Banco_Sucursal_Cuenta_k As Integer
    Public Property Banco_Sucursal_Cuenta As banco_sucursal_cuenta
        Get
            Return Navegacion.Uno(_Banco_Sucursal_Cuenta, _Banco_Sucursal_Cuenta_k, banco_sucursal_cuenta_id)
        End Get
        Set(value As banco_sucursal_cuenta)
            _Banco_Sucursal_Cuenta = value : _Banco_Sucursal_Cuenta_k = -1
        End Set
    End Property

    ''' <summary>
    ''' Cheques whose number starts with nro, of the bank account, ownership (PROPIO/TERCERO),
    ''' rejected or not, whose latest movement was at the branch, and of the issuer; each filter
    ''' only when given (0 or "").
    ''' </summary>
    Public Shared Function FillListByNro(nro As String, banco_sucursal_cuenta_id As Integer, pertenece As String, rechazado As Boolean,
                                         sucursal_id As Integer, entidad_id As Integer) As List(Of cheque)
        Dim pars As New List(Of Object) From {"@nro", nro.Trim & "%"}
        Dim sql = "SELECT c.* FROM cheque c WHERE c.nro_cheque LIKE @nro AND " & If(rechazado, "c.rechazado > '1900-01-01'", "(c.rechazado IS NULL OR c.rechazado <= '1900-01-01')")
        If banco_sucursal_cuenta_id > 0 Then sql &= " AND c.banco_sucursal_cuenta_id = @bsc" : pars.Add("@bsc") : pars.Add(banco_sucursal_cuenta_id)
        If Not String.IsNullOrEmpty(pertenece) Then sql &= " AND c.pertenece = @per" : pars.Add("@per") : pars.Add(pertenece)
        If entidad_id > 0 Then sql &= " AND c.entidad_id = @ent" : pars.Add("@ent") : pars.Add(entidad_id)
        If sucursal_id > 0 Then
            sql &= " AND (SELECT m.sucursal_id FROM cheque_movimiento m WHERE m.cheque_id = c.id ORDER BY m.fechahora DESC, m.id DESC LIMIT 1) = @suc"
            pars.Add("@suc") : pars.Add(sucursal_id)
        End If
        Return Listar(Of cheque)(sql & " ORDER BY c.nro_cheque", Nothing, pars.ToArray)
    End Function

    ''' <summary>The next number of the bank account's own cheques (the highest plus one).</summary>
    Public Shared Function ReturnLastNro(banco_sucursal_cuenta_id As Integer) As String
        Dim v = Escalar("SELECT MAX(CAST(nro_cheque AS UNSIGNED)) FROM cheque WHERE banco_sucursal_cuenta_id = @bsc AND pertenece = 'PROPIO'",
                        Nothing, Nothing, "@bsc", banco_sucursal_cuenta_id)
        If v Is Nothing Then Return "1"
        Return (CLng(v) + 1).ToString
    End Function

    ''' <summary>True when the bank account already has a cheque with this number.</summary>
    Public Shared Function nroRepetido(nro As String, banco_sucursal_cuenta_id As Integer) As Boolean
        Dim v = Escalar("SELECT COUNT(*) FROM cheque WHERE nro_cheque = @nro AND banco_sucursal_cuenta_id = @bsc",
                        Nothing, Nothing, "@nro", nro.Trim, "@bsc", banco_sucursal_cuenta_id)
        Return v IsNot Nothing AndAlso CInt(v) > 0
    End Function

End Class
