''' <summary>A banknote (by serial number) that went in or out of a branch.</summary>
Public Class billete
    Inherits EntidadBase

    Public Property id As Integer
    Public Property moneda_id As Integer
    Public Property nro_serie As String = ""
    Public Property denominacion As Decimal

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

    ''' <summary>The symbol of the note's base currency.</summary>
    Public ReadOnly Property v_monedaBaseSimbolo As String
        Get
            Return Moneda.v_Base_o_Moneda.simbolo
        End Get
    End Property

End Class
