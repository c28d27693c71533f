' Stand-in: a report of modReportes, rendered by Telerik Reporting in the real system. It keeps what it was handed (DataSource, DocumentName) for the viewer to show; nothing is laid out.
Public Class rptComprobanteRetencionesChaco
    Inherits Telerik.Reporting.Report

    ''' <summary>The withholding certificate (Chaco) of a withholding of a payment order.</summary>
    Public Sub CargarDatos(ordenPagoRetencion As orden_pago_retencion, ordenPago As orden_pago)
        DocumentName = "Comprobante de retención - orden de pago " & ordenPago.id
        DataSource = New List(Of orden_pago_retencion) From {ordenPagoRetencion}
    End Sub

End Class
