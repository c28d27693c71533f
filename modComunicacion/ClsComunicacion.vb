Public Class ClsComunicacion

End Class
