Public Class FrmAdmActPreciosProgramados
    Inherits System.Windows.Forms.Form

End Class
