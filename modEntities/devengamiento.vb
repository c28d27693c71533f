''' <summary>An accrual: a cost spread over the processes that pay it.</summary>
Public Class devengamiento
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    Public Property fecha As Date

    Private _lst_DevengamientoProceso As List(Of devengamiento_proceso)
    Public Property lst_DevengamientoProceso As List(Of devengamiento_proceso)
        Get
            ' Loaded once, on first read, with every devengamiento_proceso of this id. An unsaved
            ' accrual (id 0) gets an empty list without a query. Setting Nothing makes the next
            ' read query again, which devengamiento_proceso.Devengamiento relies on.
            If _lst_DevengamientoProceso Is Nothing Then
                _lst_DevengamientoProceso = If(id > 0, Listar(Of devengamiento_proceso)("SELECT * FROM devengamiento_proceso WHERE devengamiento_id = @id", Nothing, "@id", id), New List(Of devengamiento_proceso))
            End If
            Return _lst_DevengamientoProceso
        End Get
        Set(value As List(Of devengamiento_proceso))
            _lst_DevengamientoProceso = value
        End Set
    End Property

End Class
