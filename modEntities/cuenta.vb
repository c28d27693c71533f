''' <summary>An account of the chart of accounts; the id is the account number.</summary>
Public Class cuenta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property cod As String = ""
    Public Property descripcion As String = ""
    ''' <summary>The parent account (0: none).</summary>
    Public Property madre_id As Integer
    ''' <summary>"S" when entries can be posted on it.</summary>
    Public Property imputable As String = ""
    Public Property moneda_id As Integer

    Public Function FillBycuenta(id As Integer, conn As MySqlConnection) As Boolean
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

End Class
