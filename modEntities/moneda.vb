Public Class moneda
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    Public Property simbolo As String = ""
    ''' <summary>Pesos per unit of this currency.</summary>
    Public Property cotizacion As Decimal = 1
    ''' <summary>The currency this one is a variant of (0: it is a base itself).</summary>
    Public Property moneda_base_id As Integer
    ''' <summary>Position in lists of currencies.</summary>
    Public Property orden As Integer

    Public Sub New()
    End Sub

    Public Sub New(id As Integer)
        FillBymoneda(id, Nothing)
    End Sub

    Public Function FillBymoneda(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

    ''' <summary>The local currency (id 1).</summary>
    Public Shared ReadOnly Property MonedaDefecto As moneda
        Get
            Return New moneda(1)
        End Get
    End Property

    Private _Base As moneda
    ''' <summary>The base currency, or this one when it has none.</summary>
    Public ReadOnly Property v_Base_o_Moneda As moneda
        Get
            If moneda_base_id = 0 OrElse moneda_base_id = id Then Return Me
            If _Base Is Nothing OrElse _Base.id <> moneda_base_id Then _Base = New moneda(moneda_base_id)
            Return _Base
        End Get
    End Property

    Private _Moneda_Base As moneda
    ''' <summary>The base currency (this one when it is a base itself).</summary>
    Public Property Moneda_Base As moneda
        Get
            If _Moneda_Base IsNot Nothing Then Return _Moneda_Base
            Return v_Base_o_Moneda
        End Get
        Set(value As moneda)
            _Moneda_Base = value
        End Set
    End Property

    Public Function TienenMismaBase(otra As moneda) As Boolean
        If otra Is Nothing Then Return False
        Return v_Base_o_Moneda.id = otra.v_Base_o_Moneda.id
    End Function

    Private Function CotizacionVigente() As Decimal
        If id = 1 OrElse cotizacion = 0 Then Return 1
        Return cotizacion
    End Function

    ''' <summary>An amount in this currency, in pesos.</summary>
    Public Function Cotizar(importe As Decimal) As Decimal
        Return importe * CotizacionVigente()
    End Function

    ''' <summary>An amount in this currency, in pesos, at the given quote.</summary>
    Public Shared Function Cotizar(importe As Decimal, cotizacion As Decimal) As Decimal
        If cotizacion = 0 Then Return importe
        Return importe * cotizacion
    End Function

    ''' <summary>An amount in pesos, in the currency of the given quote.</summary>
    Public Shared Function CotizarDePeso(importe As Decimal, cotizacion As Decimal) As Decimal
        If cotizacion = 0 Then Return importe
        Return importe / cotizacion
    End Function

    ''' <summary>An amount in pesos, in this currency.</summary>
    Public Function CotizarDePeso(importe As Decimal) As Decimal
        Return importe / CotizacionVigente()
    End Function

    ''' <summary>The quote in force on the date: the last one recorded up to it, or the current one.</summary>
    Public Function CotizacionAFecha(fecha As Date) As Decimal
        If id = 1 Then Return 1
        Dim v = Escalar("SELECT cotizacion FROM moneda_cotizacion WHERE moneda_id = @m AND fecha <= @f ORDER BY fecha DESC, id DESC LIMIT 1",
                        Nothing, Nothing, "@m", id, "@f", fecha)
        If v Is Nothing OrElse CDec(v) = 0 Then Return CotizacionVigente()
        Return CDec(v)
    End Function

    Public Function CotizarAFecha(importe As Decimal, fecha As Date) As Decimal
        Return importe * CotizacionAFecha(fecha)
    End Function

    Public Function CotizarDePesoAFecha(importe As Decimal, fecha As Date) As Decimal
        Return importe / CotizacionAFecha(fecha)
    End Function

End Class
