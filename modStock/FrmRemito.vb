' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmRemito
    Inherits FrmSustituto

    Public Sub New(proveedor As proveedor, remito As remito, lstRemitoLinea As List(Of remito_linea))
        MostrarDatos("Remito", "Proveedor", proveedor, "Remito", remito)
        MostrarFilas(lstRemitoLinea)
    End Sub

End Class
