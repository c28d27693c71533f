Partial Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

End Class
