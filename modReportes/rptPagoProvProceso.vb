' Stand-in: a report of modReportes, rendered by Telerik Reporting in the real system. It keeps what it was handed (DataSource, DocumentName) for the viewer to show; nothing is laid out.
Public Class rptPagoProvProceso
    Inherits Telerik.Reporting.Report

    ''' <summary>The allocations of supplier payments to invoices.</summary>
    Public Sub CargarDatos(lstPagoProvProceso As List(Of pago_prov_proceso))
        DocumentName = "Imputaciones de pagos a proveedor"
        DataSource = lstPagoProvProceso
    End Sub

End Class
