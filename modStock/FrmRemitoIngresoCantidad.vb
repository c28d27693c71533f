' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmRemitoIngresoCantidad
    Inherits FrmSustituto

    Public Sub New(sesion As ClsVariablesSesion, proveedor As proveedor, lstOrdenCompra As List(Of ordencompra))
        MostrarDatos("Ingreso de productos por cantidad", "Sucursal", sesion.Sucursal, "Proveedor", proveedor, "Órdenes de compra", lstOrdenCompra)
        MostrarFilas(lstOrdenCompra)
    End Sub

    Public Sub New(sesion As ClsVariablesSesion, proveedor As proveedor, esEgreso As Boolean)
        MostrarDatos("Remito de productos por cantidad", "Sucursal", sesion.Sucursal, "Proveedor", proveedor, "Egreso", esEgreso)
    End Sub

    Public Sub New(remito As remito, proveedor As proveedor, remitoNFU As Boolean)
        MostrarDatos("Remito de productos por cantidad", "Remito", remito, "Proveedor", proveedor, "Remito NFU", remitoNFU)
        If remito IsNot Nothing AndAlso remito.id > 0 Then MostrarFilas(remito.lst_RemitoLinea)
    End Sub

End Class
