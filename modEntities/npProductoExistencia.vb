''' <summary>Not stored: how much of a product there is, from a stock item or a quantity row.</summary>
Public Class npProductoExistencia

    Public Property producto_id As Integer
    Public Property cantidad As Decimal

    Public Sub New(prodStk As producto_stk, cantidad As Decimal)
        producto_id = prodStk.producto_id
        Me.cantidad = cantidad
    End Sub

    Public Sub New(prodCant As producto_cantidad)
        producto_id = prodCant.producto_id
        cantidad = prodCant.cantidad
    End Sub

End Class
