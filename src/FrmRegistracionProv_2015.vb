' Declares a Windows Forms form as a designer-generated partial class that holds a component
' container, a form-name string and a color value.
Imports modServicios
Imports modReportes
Imports modRecursos
Imports modComunicacion
Imports modEntidad
Imports modEntities
Imports modTesoreria
Imports modPermisos
Imports modFunciones
Imports modFiscal

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmRegistracionProv_2015
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Private nombreForm As String
    Private colorFactura As Color

End Class
