''' <summary>A service that an invoice line can carry instead of a product.</summary>
Public Class servicio
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>Kinds it belongs to, comma separated (e.g. "COMPRA,PROMOCION TARJETA").</summary>
    Public Property tipo As String = ""
    ''' <summary>Who it applies to, comma separated (e.g. "CLIENTE,PROVEEDOR").</summary>
    Public Property aplicable As String = ""
    Public Property cuenta_id As Integer

    Private _Cuenta As cuenta
    Public Property Cuenta As cuenta
        Get
            If _Cuenta Is Nothing Then
                _Cuenta = New cuenta
                If cuenta_id > 0 Then _Cuenta.Cargar(cuenta_id, Nothing)
            End If
            Return _Cuenta
        End Get
        Set(value As cuenta)
            _Cuenta = value
        End Set
    End Property

    Public Function vEsTipo(t As String) As Boolean
        Return (tipo & "").Split(","c).Any(Function(x) x.Trim.Equals(t, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function vAplicableA(a As String) As Boolean
        Return (aplicable & "").Split(","c).Any(Function(x) x.Trim.Equals(a, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
