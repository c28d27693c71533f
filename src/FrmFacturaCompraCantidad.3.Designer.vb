Partial Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

End Class
