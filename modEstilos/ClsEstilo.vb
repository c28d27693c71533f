Public Class ClsEstilo

End Class
