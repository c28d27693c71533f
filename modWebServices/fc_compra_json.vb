Public Class fc_compra_json

    Public Class ln_fc_compra
    End Class

End Class
