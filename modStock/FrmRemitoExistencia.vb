' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmRemitoExistencia
    Inherits FrmSustituto

    ''' <summary>A branch remito with no data (outgoing remito to another branch).</summary>
    Public Sub New()
        MostrarDatos("Remito de existencia")
    End Sub

    ''' <summary>A supplier remito (incoming or outgoing).</summary>
    Public Sub New(esIngreso As Boolean, proveedor As proveedor, ordenCompra As ordencompra, remito As remito, lstRemitoLinea As List(Of remito_linea), remitoNFU As Boolean)
        MostrarDatos("Remito de existencia de proveedor", "Ingreso", esIngreso, "Proveedor", proveedor, "Orden de compra", ordenCompra, "Remito", remito, "Remito NFU", remitoNFU)
        MostrarFilas(lstRemitoLinea)
    End Sub

    ''' <summary>A supplier incoming remito of the chosen purchase orders.</summary>
    Public Sub New(esIngreso As Boolean, proveedor As proveedor, lstOrdenCompra As List(Of ordencompra))
        MostrarDatos("Remito de existencia de órdenes de compra", "Ingreso", esIngreso, "Proveedor", proveedor, "Órdenes de compra", lstOrdenCompra)
        MostrarFilas(lstOrdenCompra)
    End Sub

    ''' <summary>An existing remito, to receive or go on loading.</summary>
    Public Sub New(remito As remito, tipo As String, seguirCargando As Boolean, proveedor As proveedor, remitoNFU As Boolean)
        MostrarDatos("Remito de existencia", "Remito", remito, "Tipo", tipo, "Seguir cargando", seguirCargando, "Proveedor", proveedor, "Remito NFU", remitoNFU)
        If remito IsNot Nothing AndAlso remito.id > 0 Then MostrarFilas(remito.lst_RemitoLinea)
    End Sub

End Class
