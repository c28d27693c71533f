Public Class FrmOrdenesDePago
    Inherits System.Windows.Forms.Form

End Class
