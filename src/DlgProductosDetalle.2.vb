' Designer-side part of a Windows Forms dialog, whose only logic is a Dispose override that
' releases the components container and then the base form.
Imports System.ComponentModel
Imports System.Drawing
Imports modEntities
Imports modFiscal
Imports modFunciones
Imports modFunciones.FuncUtiles
Imports modReportes
Imports modServicios
Imports modStock
Imports modTesoreria
Imports modVentas
Imports telerik = Telerik.WinControls.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DlgProductosDetalle
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base disposal run even if releasing components throws.
        Try
            ' Skipped during finalization or when no components container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms

#Region "Constantes"

#End Region

#Region "Variaciones de color"
#End Region

End Class
