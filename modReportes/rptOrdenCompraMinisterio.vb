' Stand-in: a report of modReportes, rendered by Telerik Reporting in the real system. It keeps what it was handed (DataSource, DocumentName) for the viewer to show; nothing is laid out.
Public Class rptOrdenCompraMinisterio
    Inherits Telerik.Reporting.Report

    ''' <summary>The purchase order (ministry layout) and its lines.</summary>
    Public Sub CargarDatos(ordenCompra As ordencompra)
        DocumentName = "Orden de compra (formato ministerio) " & ordenCompra.id
        DataSource = ordenCompra.lst_OrdencompraLinea
    End Sub

End Class
