Imports modTesoreria.EntFacturasCompra
Imports modEntities
Imports modRecursos.ClsGrilla
Imports modFunciones.ClsFechas
Imports modFunciones.ClsGeneral
Imports modEstilos.ClsEstilo
Imports modRecursos.clsUsuario
Imports modWebServices
Imports Newtonsoft.Json
Imports modVentas
Imports modCompras.Clases

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

#Region "Objetos globales"

#End Region

End Class
