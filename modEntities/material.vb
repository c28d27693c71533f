''' <summary>
''' A material with a description and a currency; Moneda builds its moneda once, loading it only
''' when moneda_id is positive, else keeping a blank one.
''' </summary>
Public Class material
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    Public Property moneda_id As Integer

    Private _Moneda As moneda
    Public Property Moneda As moneda
        Get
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

End Class
