' Stand-in: a report of modReportes, rendered by Telerik Reporting in the real system. It keeps what it was handed (DataSource, DocumentName) for the viewer to show; nothing is laid out.
Public Class rptEstadoCuentaProveedor
    Inherits Telerik.Reporting.Report

    ''' <summary>The supplier's statement of account between two dates: the report is handed the filter, shown as name/value rows.</summary>
    Public Sub CargarDatos(desde As Date, hasta As Date, proveedor As proveedor, entidad As entidad, soloCuenta As Boolean, cuentaId As Integer)
        DocumentName = "Estado de cuenta de " & proveedor.razon_social
        Dim dt As New DataTable
        dt.Columns.Add("Dato")
        dt.Columns.Add("Valor")
        dt.Rows.Add("Desde", desde.ToShortDateString)
        dt.Rows.Add("Hasta", hasta.ToShortDateString)
        dt.Rows.Add("Proveedor", proveedor.id & " " & proveedor.razon_social)
        dt.Rows.Add("Entidad", If(entidad Is Nothing, "", CStr(entidad.id)))
        dt.Rows.Add("Solo la cuenta", soloCuenta.ToString)
        dt.Rows.Add("Cuenta", cuentaId.ToString)
        DataSource = dt
    End Sub

End Class
