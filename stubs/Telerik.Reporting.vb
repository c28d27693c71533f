' Replaces Telerik.Reporting and Telerik.ReportViewer.WinForms (not served by any registry).
' A report renderer is not rebuilt: a plain stand-in that lets the calling code run. The viewer
' shows which report it was handed and the data the report holds, nothing is laid out or printed.
Imports System.ComponentModel

Namespace Telerik.Reporting

    ''' <summary>Base of the reports: a name and the data it was given.</summary>
    Public Class Report
        Inherits Component

        Public Property Name As String
        Public Property DocumentName As String
        Public Property DataSource As Object

        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(DocumentName), If(String.IsNullOrEmpty(Name), Me.GetType().Name, Name), DocumentName)
        End Function
    End Class

End Namespace

Namespace Telerik.ReportViewer.WinForms

    ''' <summary>Stand-in viewer: RefreshReport lists the report's name and, when it holds one, its data.</summary>
    Public Class ReportViewer
        Inherits UserControl

        Private ReadOnly _titulo As New Label
        Private ReadOnly _grilla As New DataGridView

        Public Property Report As Telerik.Reporting.Report

        Public Sub New()
            _titulo.Dock = DockStyle.Top
            _titulo.Height = 24
            _titulo.Text = "(vista previa de reportes no disponible)"
            _grilla.Dock = DockStyle.Fill
            _grilla.ReadOnly = True
            _grilla.AllowUserToAddRows = False
            Controls.Add(_grilla)
            Controls.Add(_titulo)
        End Sub

        Public Sub RefreshReport()
            If Report Is Nothing Then
                _titulo.Text = "(sin reporte)"
                _grilla.DataSource = Nothing
            Else
                _titulo.Text = "Reporte: " & Report.ToString() & " (vista previa no disponible)"
                _grilla.DataSource = Report.DataSource
                _grilla.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            End If
        End Sub
    End Class

End Namespace
