''' <summary>Stock of the products that combine stock items (producto_stk) and quantities (producto_cantidad).</summary>
Public Class ClsProductoExistencia
    Inherits ClsMain

    ''' <summary>
    ''' Annuls a supplier remito of the combined kind, inside the caller's transaction: lines of
    ''' stock items get the movement that undoes them, lines counted by quantity give the quantity
    ''' back; then the remito is marked annulled. <paramref name="mensajeError"/> reports a problem
    ''' that does not stop the annulment (this project uploads the stock nowhere else, so it stays
    ''' empty).
    ''' </summary>
    Public Sub AnularRemitoProveedorExistencia(remito As remito, ByRef mensajeError As String)
        Dim cls As New ClsRemito With {.Remito = remito}
        For Each rl In remito.lst_RemitoLinea
            If rl.producto_stk_id > 0 Then
                cls.MoverStockAnulacion(rl)
            ElseIf rl.producto_id > 0 Then
                cls.MoverCantidadAnulacion(rl)
            End If
        Next
        cls.AnularRemitoSinMovimientos()
    End Sub

End Class
