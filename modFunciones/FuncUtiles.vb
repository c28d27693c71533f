Public Class FuncUtiles

    Public Class datoCadena
    End Class

End Class
