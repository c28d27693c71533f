''' <summary>A banknote coming in (INGRESO) or going out (EGRESO) of a branch in a process.</summary>
Public Class billete_movimiento
    Inherits EntidadBase

    Public Property id As Integer
    Public Property billete_id As Integer
    Public Property proceso_id As Integer
    Public Property sucursal_id As Integer
    Public Property tipo As String = ""

    Private _Billete As billete
    Private _Billete_k As Integer
    Public Property Billete As billete
        Get
            Return Navegacion.Uno(_Billete, _Billete_k, billete_id)
        End Get
        Set(value As billete)
            _Billete = value : _Billete_k = -1
        End Set
    End Property

End Class
