Partial Class FrmRegistracionProv_2015
    Inherits System.Windows.Forms.Form

End Class
