''' <summary>A state of a stock or cheque movement, with its direction (INGRESO, EGRESO, NEUTRO).</summary>
Public Class movimiento_estado
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property efecto As String

    ''' <summary>The effect (INGRESO, EGRESO, NEUTRO), as cheque.vb reads it.</summary>
    Public ReadOnly Property tipo As String
        Get
            Return efecto
        End Get
    End Property

    ''' <summary>The id of the state <paramref name="nombre"/> of effect <paramref name="tipo"/>, created when it does not exist.</summary>
    Public Shared Function getIdEstado(nombre As String, tipo As String) As Integer
        Dim v = Escalar("SELECT id FROM movimiento_estado WHERE nombre = @n AND efecto = @t ORDER BY id LIMIT 1", Nothing, Nothing, "@n", nombre, "@t", tipo)
        If v IsNot Nothing Then Return CInt(v)
        Dim e As New movimiento_estado With {.nombre = nombre, .efecto = tipo}
        Return e.Insert(Nothing, Nothing)
    End Function

End Class
