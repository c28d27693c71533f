Partial Public Class FrmOrdenCompra
    Inherits System.Windows.Forms.Form

End Class
