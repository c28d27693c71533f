''' <summary>The job of recording a communication: the entry (línea) being written and its communication.</summary>
Public Class ClsComunicacion
    Inherits ClsMain

    Private _Comunicacion_linea As comunicacion_linea

    ''' <summary>The entry being written; a new one until the screen hands an existing one.</summary>
    Public Property Comunicacion_linea As comunicacion_linea
        Get
            If _Comunicacion_linea Is Nothing Then _Comunicacion_linea = New comunicacion_linea
            Return _Comunicacion_linea
        End Get
        Set(value As comunicacion_linea)
            _Comunicacion_linea = value
        End Set
    End Property
End Class
