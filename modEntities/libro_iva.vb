''' <summary>The VAT book of a month (periodo is the first day of the month).</summary>
Public Class libro_iva
    Inherits EntidadBase

    Public Property id As Integer
    Public Property empresa_id As Integer
    Public Property periodo As Date

    ''' <summary>Loads the book of fecha's month; when there is none, leaves id 0 and that periodo.</summary>
    Public Function FillByPeriodo(conn As MySqlConnection, fecha As Date) As Boolean
        Dim inicio = New Date(fecha.Year, fecha.Month, 1)
        If CargarDonde("periodo = @p", conn, Nothing, "@p", inicio) Then Return True
        id = 0
        periodo = inicio
        Return False
    End Function

End Class
