Public Class ClsEnumerados

    Public Enum MotivoRefresh
        NINGUNO
    End Enum

End Class
