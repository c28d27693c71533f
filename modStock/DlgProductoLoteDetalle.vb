' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class DlgProductoLoteDetalle
    Inherits FrmSustituto

    Public Sub New(producto As producto, deposito As Object, lote As Object, lstProductoCantidad As List(Of producto_cantidad), lstRemitoLinea As List(Of remito_linea))
        MostrarDatos("Lotes y vencimientos", "Producto", producto, "Depósito", deposito, "Lote", lote, "Líneas de remito", lstRemitoLinea)
        MostrarFilas(lstRemitoLinea)
    End Sub

End Class
