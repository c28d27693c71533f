Imports MySql.Data.MySqlClient
Imports modEntidad
Imports Telerik.WinControls.UI
Imports modVentas
Imports modEntities
Imports modServicios
Imports modFunciones

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

#Region "Atributos"
#End Region

End Class
