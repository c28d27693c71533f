Public Class ClsServicios

End Class
