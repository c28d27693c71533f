Public Class ClsProductoModelo

End Class
