' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmRemitoIngresoProductoStk
    Inherits FrmSustituto

    Public Sub New(proveedor As proveedor, lstOrdenCompra As List(Of ordencompra))
        MostrarDatos("Ingreso de productos de stock", "Proveedor", proveedor, "Órdenes de compra", lstOrdenCompra)
        MostrarFilas(lstOrdenCompra)
    End Sub

    Public Sub New(proveedor As proveedor, remitoNFU As Boolean)
        MostrarDatos("Ingreso de productos de stock", "Proveedor", proveedor, "Remito NFU", remitoNFU)
    End Sub

    Public Sub New(remito As remito, proveedor As proveedor, remitoNFU As Boolean)
        MostrarDatos("Ingreso de productos de stock", "Remito", remito, "Proveedor", proveedor, "Remito NFU", remitoNFU)
        If remito IsNot Nothing AndAlso remito.id > 0 Then MostrarFilas(remito.lst_RemitoLinea)
    End Sub

End Class
