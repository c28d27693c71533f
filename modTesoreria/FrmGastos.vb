' Stand-in: another module's screen (modTesoreria) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmGastos
    Inherits modStock.FrmSustituto

    Public Sub New(ordenCompra As ordencompra, cajaChica As Boolean)
        MostrarDatos("Gastos", "Orden de compra", ordenCompra, "Caja chica", cajaChica)
        MostrarFilas(ordenCompra.lst_OrdencompraLinea)
    End Sub

End Class
