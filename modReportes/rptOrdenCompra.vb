' Stand-in: a report of modReportes, rendered by Telerik Reporting in the real system. It keeps what it was handed (DataSource, DocumentName) for the viewer to show; nothing is laid out.
Public Class rptOrdenCompra
    Inherits Telerik.Reporting.Report

    ''' <summary>The purchase order and its lines.</summary>
    Public Sub CargarDatos(ordenCompra As ordencompra)
        DocumentName = "Orden de compra " & ordenCompra.id
        DataSource = ordenCompra.lst_OrdencompraLinea
    End Sub

End Class
