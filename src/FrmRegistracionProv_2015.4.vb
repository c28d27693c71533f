<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmRegistracionProv_2015
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

End Class
