' Stand-in: a report of modReportes, rendered by Telerik Reporting in the real system. It keeps what it was handed (DataSource, DocumentName) for the viewer to show; nothing is laid out.
Public Class rptFacturaCompra
    Inherits Telerik.Reporting.Report

    ''' <summary>The purchase invoice and its lines.</summary>
    Public Sub CargarDatos(factura As factura)
        DocumentName = "Factura de compra " & factura.nro_factura
        DataSource = factura.lst_FacturaLinea
    End Sub

End Class
