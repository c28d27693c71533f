Public Class ClsPuntoPedido

    Public Class punto_de_pedido
    End Class

End Class
