Partial Class DlgProductosDetalle
    Inherits System.Windows.Forms.Form

End Class
