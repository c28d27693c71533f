' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmRemitoIngStkPrecio
    Inherits FrmSustituto

    Public Sub New(proveedor As proveedor, remito As remito)
        MostrarDatos("Ingreso de stock con precio", "Proveedor", proveedor, "Remito", remito)
    End Sub

End Class
