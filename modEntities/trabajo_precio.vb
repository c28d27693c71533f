''' <summary>Price of a job: its cost and the utility over it.</summary>
Public Class trabajo_precio
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nro_trabajo As String = ""
    Public Property observacion As String = ""
    Public Property costo As Decimal
    Public Property utilidad As Decimal
    Public Property moneda_id As Integer

    Private _Moneda As moneda
    Public Property Moneda As moneda
        Get
            ' On the first read a moneda is created, and it is loaded only for a positive
            ' moneda_id, so with 0 the caller gets an empty moneda, not Nothing. The cached object
            ' then stays even if moneda_id changes, until Moneda is set.
            If _Moneda Is Nothing Then
                _Moneda = New moneda
                If moneda_id > 0 Then _Moneda.Cargar(moneda_id, Nothing)
            End If
            Return _Moneda
        End Get
        Set(value As moneda)
            _Moneda = value
        End Set
    End Property

    Public Function FillBytrabajo_precio(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
