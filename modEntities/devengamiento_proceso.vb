''' <summary>A process (e.g. a payment order) that pays part of an accrual.</summary>
Public Class devengamiento_proceso
    Inherits EntidadBase

    Public Property id As Integer
    Public Property devengamiento_id As Integer
    Public Property proceso_id As Integer

    Private _Devengamiento As devengamiento
    Private _Devengamiento_k As Integer
    ''' <summary>The accrual, read again each time so that its list of processes is current.</summary>
    Public ReadOnly Property Devengamiento As devengamiento
        Get
            If _Devengamiento Is Nothing Then _Devengamiento = Navegacion.Uno(_Devengamiento, _Devengamiento_k, devengamiento_id)
            _Devengamiento.lst_DevengamientoProceso = Nothing
            Return _Devengamiento
        End Get
    End Property

End Class
