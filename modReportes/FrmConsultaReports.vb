' Stand-in: the report viewer screen of modReportes. It hosts the viewer (the stand-in of
' Telerik's ReportViewer, in stubs/), which shows the report it was handed and its data.
Public Class FrmConsultaReports
    Inherits Form

    Public ReportViewer1 As New Telerik.ReportViewer.WinForms.ReportViewer

    Public Sub New()
        ReportViewer1.Dock = DockStyle.Fill
        Controls.Add(ReportViewer1)
        Text = "Reportes"
        Size = New Size(900, 600)
        StartPosition = FormStartPosition.CenterScreen
    End Sub

End Class
