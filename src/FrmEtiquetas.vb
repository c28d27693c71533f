Public Class FrmEtiquetas
    Inherits System.Windows.Forms.Form

End Class
