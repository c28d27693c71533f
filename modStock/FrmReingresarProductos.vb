' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmReingresarProductos
    Inherits FrmSustituto

    Public Sub New(remito As remito)
        MostrarDatos("Reingresar productos", "Remito", remito)
        MostrarFilas(remito.lst_RemitoLinea)
    End Sub

End Class
