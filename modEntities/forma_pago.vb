''' <summary>A way of paying or collecting (cash, cheque, transfer, card, advance...), posted on its account.</summary>
Public Class forma_pago
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    ''' <summary>EFECTIVO, CHEQUE..., TRANSFERENCIA, TARJETA, ANTICIPO, ...</summary>
    Public Property tipo As String = ""
    Public Property moneda_id As Integer
    Public Property cuenta_id As Integer
    ''' <summary>Who it applies to, e.g. "CLIENTE,PROVEEDOR".</summary>
    Public Property aplicable As String = ""
    Public Property es_cta_cte As Boolean
    ''' <summary>"SI" when its operations are conciliated.</summary>
    Public Property operacion_conciliada As String = ""
    Public Property activo As Boolean = True
    ''' <summary>Other currencies it takes besides its own, as ids separated by commas.</summary>
    Public Property otras_monedas As String = ""

    ''' <summary>The currencies it takes: its own and otras_monedas.</summary>
    Public ReadOnly Property monedas_aceptadas As List(Of Integer)
        Get
            Dim l As New List(Of Integer)
            If moneda_id > 0 Then l.Add(moneda_id)
            For Each s In If(otras_monedas, "").Split(","c)
                Dim n As Integer
                If Integer.TryParse(s.Trim, n) AndAlso n > 0 AndAlso Not l.Contains(n) Then l.Add(n)
            Next
            Return l
        End Get
    End Property

    Public Function FillByforma_pago(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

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

End Class
