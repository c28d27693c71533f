Public Class ClsFiscal

End Class
