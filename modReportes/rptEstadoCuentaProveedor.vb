' Stand-in: a report of modReportes, rendered by Telerik Reporting in the real system. It keeps what it was handed (DataSource, DocumentName) for the viewer to show; nothing is laid out.
Public Class rptEstadoCuentaProveedor
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The supplier's statement of account between two dates: the journal entries of its entity
    ''' (of <paramref name="entidad"/> when given) recorded in [desde, hasta], on the account
    ''' <paramref name="cuentaId"/> when soloCuenta and one is given, otherwise on the supplier
    ''' accounts (CUENTA MADRE PROVEEDOR and those under it). Each row carries the running balance
    ''' (haber - debe: what is owed to the supplier), which counts the entries before desde too.
    ''' </summary>
    Public Sub CargarDatos(desde As Date, hasta As Date, proveedor As proveedor, entidad As entidad, soloCuenta As Boolean, cuentaId As Integer)
        DocumentName = "Estado de cuenta de " & proveedor.razon_social
        Dim pars As New List(Of Object) From {"@e", If(entidad Is Nothing, proveedor.entidad_id, entidad.id), "@desde", desde.Date, "@hasta", hasta.Date.AddDays(1)}
        Dim cuentas As String
        If soloCuenta AndAlso cuentaId > 0 Then
            cuentas = "ld.cuenta_id = @c"
            pars.Add("@c") : pars.Add(cuentaId)
        Else
            cuentas = "(c.madre_id = @m OR c.id = @m)"
            pars.Add("@m") : pars.Add(CInt(Val(parametro.GetValor("CUENTA MADRE PROVEEDOR", "21100000", "Cuenta madre de deuda con proveedores (Pasivo).", ClsEnumerados.Acceso.Superusuario, "CONTABLE"))))
        End If
        Dim sql = "SELECT * FROM (SELECT ld.id, ld.fechahora AS Fecha, ld.vencimiento AS Vencimiento, ld.comprobante AS Comprobante, c.descripcion AS Cuenta, " &
                  "CAST(ld.debe AS DECIMAL(20,2)) AS Debe, CAST(ld.haber AS DECIMAL(20,2)) AS Haber, CAST(SUM(ld.haber - ld.debe) OVER (ORDER BY ld.fechahora, ld.id) AS DECIMAL(20,2)) AS Saldo " &
                  "FROM libro_diario ld JOIN cuenta c ON c.id = ld.cuenta_id WHERE ld.entidad_id = @e AND " & cuentas & " AND ld.fechahora < @hasta) t " &
                  "WHERE t.Fecha >= @desde ORDER BY t.Fecha, t.id"
        Dim dt = EntidadBase.Consultar(sql, ClsVariablesSesion.Instancia.getConn, Nothing, pars.ToArray)
        dt.Columns.Remove("id")
        DataSource = dt
    End Sub

End Class
