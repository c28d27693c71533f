Partial Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

End Class
