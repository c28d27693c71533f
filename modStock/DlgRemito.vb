' Stand-in: another module's screen (modStock) that modCompras only opens. A picker: it lists the rows it picks from and returns the chosen one in Tag.
Public Class DlgRemito
    Inherits FrmSustituto

    ''' <summary>
    ''' Picks a supplier remito of the session's branch, not annulled. tipo "recibidos": remitos
    ''' received by the branch (destination), "emitidos": sent by it (origin). pendientes "si": only
    ''' those not invoiced yet.
    ''' </summary>
    Public Sub New(pendientes As String, tipo As String, soloProveedores As Boolean, entidad As entidad, blackListRemitos As List(Of remito))
        esSelector = True
        Dim sql = "SELECT * FROM remito WHERE anulado = 0"
        Dim pars As New List(Of Object)
        If tipo = "emitidos" Then
            sql &= " AND sucursal_origen_id = @suc"
        Else
            sql &= " AND sucursal_destino_id = @suc"
        End If
        pars.Add("@suc") : pars.Add(ClsVariablesSesion.Instancia.Sucursal.id)
        If soloProveedores Then sql &= " AND (entidad_origen_id > 0 OR entidad_destino_id > 0)"
        If entidad IsNot Nothing AndAlso entidad.id > 0 Then
            sql &= " AND (entidad_origen_id = @ent OR entidad_destino_id = @ent)"
            pars.Add("@ent") : pars.Add(entidad.id)
        End If
        If pendientes = "si" Then sql &= " AND NOT EXISTS (SELECT 1 FROM factura_linea_remito_linea f JOIN remito_linea l ON l.id = f.remito_linea_id WHERE l.remito_id = remito.id)"
        Dim lst = EntidadBase.Listar(Of remito)(sql & " ORDER BY id DESC", ClsVariablesSesion.Instancia.getConn, pars.ToArray)
        If blackListRemitos IsNot Nothing Then lst.RemoveAll(Function(r) blackListRemitos.Exists(Function(b) b.id = r.id))
        MostrarDatos("Remitos", "Pendientes", pendientes, "Tipo", tipo, "Entidad", entidad, "Remitos", lst)
        MostrarFilas(lst, "num_remito", "fechahora", "tipo", "id")
    End Sub

End Class
