Imports MySql.Data.MySqlClient
Imports modEntidad
Imports modNeg
Imports ClsTesoreriR.Entidades
Imports ClsTesoreR.Negocio
Imports modFunciones
Imports System.ComponentModel
Imports Telerik.WinControls.UI
Imports modStock.Reporte.Entidades
Imports modReportes.Reporte
Imports modReportes.EntidadesReporte
Imports modTesoreria.Negocio
Imports modVentas.Entidades
Imports modServicios.ClsServicios
Imports modWebServices


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmActualizacionPreciosProd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so any method in this partial class that names this field in a Handles
    ''' clause is connected to its events, and assigning another Button to the field moves those
    ''' handlers to the new instance.
    ''' </summary>
    Friend WithEvents btnCerrar As Button

#Region "Variables"

#End Region

End Class
