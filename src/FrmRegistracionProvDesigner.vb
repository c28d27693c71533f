Imports System.ComponentModel
Imports MySql.Data.MySqlClient
Imports modComunicacion
Imports modEntities
Imports modEstilos

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmRegistracionProv
    Inherits System.Windows.Forms.Form


    'Colores Sueltos

End Class
