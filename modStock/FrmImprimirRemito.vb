' Stand-in: the printed remito of the stock module (a report, rendered by Telerik Reporting in the
' real system). It shows the remito it was handed, its lines, the print type and whether it was to
' be mailed, and lets the caller go on.
Public Class FrmImprimirRemito
    Inherits FrmSustituto

    Public Sub New(remito As remito, tipo As String, enviarPorMail As Boolean)
        MostrarDatos("Remito " & remito.num_remito, "Remito", remito, "Tipo de impresión", tipo, "Enviar por mail", enviarPorMail)
        MostrarFilas(remito.lst_RemitoLinea)
    End Sub

End Class
