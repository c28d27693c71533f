''' <summary>
''' Base of the job classes (Cls*): the session's connection and transaction, and the server's date.
''' </summary>
Public Class ClsMain

    Public Function getConn() As MySqlConnection
        Return ClsVariablesSesion.Instancia.getConn
    End Function

    Public Function getTrn() As MySqlTransaction
        Return ClsVariablesSesion.Instancia.getTrn
    End Function

    Public Function IniciarTrn() As MySqlTransaction
        Return ClsVariablesSesion.Instancia.IniciarTrn
    End Function

    ''' <summary>The database server's date and time.</summary>
    Public Shared Function FechaHora() As Date
        Using cmd As New MySqlCommand("SELECT NOW()", ClsVariablesSesion.Instancia.getConn)
            cmd.Transaction = ClsVariablesSesion.Instancia.getTrn
            Return CDate(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>The database server's date, without the time.</summary>
    Public Shared Function FechaHoy() As Date
        Return FechaHora.Date
    End Function

    ''' <summary>First day of the month of <paramref name="fecha"/> (of today when none is given).</summary>
    Public Function FirstDay(Optional fecha As Date = Nothing) As Date
        If fecha = Date.MinValue Then fecha = FechaHoy()
        Return New Date(fecha.Year, fecha.Month, 1)
    End Function

    ''' <summary>Last day of the month of <paramref name="fecha"/> (of today when none is given).</summary>
    Public Function LastDay(Optional fecha As Date = Nothing) As Date
        If fecha = Date.MinValue Then fecha = FechaHoy()
        Return New Date(fecha.Year, fecha.Month, Date.DaysInMonth(fecha.Year, fecha.Month))
    End Function

End Class
