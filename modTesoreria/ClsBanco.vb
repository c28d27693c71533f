Public Class ClsBanco

End Class
