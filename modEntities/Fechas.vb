''' <summary>The database server's date and time, for code outside the job classes (forms).</summary>
Public Module Fechas

    Public Function FechaHora() As Date
        Return ClsMain.FechaHora
    End Function

    Public Function FechaHoy() As Date
        Return ClsMain.FechaHoy
    End Function

End Module
