Public Class ClsDisRegInfCompVtas

End Class
