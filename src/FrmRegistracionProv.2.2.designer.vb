Partial Class FrmRegistracionProv
    Inherits System.Windows.Forms.Form

End Class
