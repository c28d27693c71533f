' Stand-in: another module's screen (modTesoreria) that modCompras only opens. It shows what it was handed and lets the caller go on.
' It hands back in Tag the notes it was given.
Public Class FrmBilletes
    Inherits modStock.FrmSustituto

    Public Sub New(moneda As moneda, importe As Decimal, lstBillete As List(Of billete), esEgreso As Boolean, sesion As ClsVariablesSesion, soloLectura As Boolean)
        MostrarDatos("Billetes", "Moneda", moneda, "Importe", importe, "Egreso", esEgreso, "Solo lectura", soloLectura, "Billetes", lstBillete)
        MostrarFilas(lstBillete)
        Tag = lstBillete
    End Sub

End Class
