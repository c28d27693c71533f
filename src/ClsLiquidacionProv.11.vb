' Holds repair and upkeep routines for supplier settlements in this partial class. ArreglarPagos
' copies document fields from a supplier's pending ledger credits onto the matching entries in the
' payment process of the order that references them. AcreditarPagosSinContabilidadTEMP undoes and
' redoes confirmation for each order from a TEMP query, giving each order its own transaction, and
' logs the outcome. PreservarBilletes saves each bill of a payment and records an outgoing
' movement for it in the instance's transaction.
Imports MySql.Data.MySqlClient
Imports modEntities
Imports modFunciones
Imports Telerik.Reporting.XmlSerialization
Imports Telerik.WinControls

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

    Public Shared Sub ArreglarPagos(Prov As proveedor)
        Dim prov_id As Integer = Prov.entidad_id
        Dim ListEntId As New List(Of Integer)
        ListEntId.Add(prov_id)
        Dim opsPend As New List(Of orden_pago)
        Dim ldsAnticipo As New List(Of libro_diario)
        ' The MinValue to MaxValue range means no date filtering, so every pending entry for this
        ' supplier is returned.
        ldsAnticipo = libro_diario.FillListDeudaPendienteProv(prov_id, Date.MinValue, Date.MaxValue, Nothing, Nothing, 0)
        opsPend = orden_pago.FillListByEntidadIds(ClsVariablesSesion.Instancia.getConn, ListEntId, Nothing)

        ' Only entries with a positive haber are handled. ToList takes a snapshot before the loops
        ' start.
        For Each ldAnticipo In ldsAnticipo.Where(Function(ld) ld.haber > 0).ToList
            For Each op In opsPend
                Dim opl As orden_pago_linea = op.lst_OrdenPagoLinea.Find(Function(x) x.libro_diario_id = ldAnticipo.id)
                If opl IsNot Nothing Then
                    Dim listPagos As New List(Of pago_prov)
                    listPagos = pago_prov.FillListByOrden_pago(opl.orden_pago_id, ClsVariablesSesion.Instancia.getConn)
                    If listPagos.Count > 0 Then
                        ' Only the first payment's process is searched for a ledger entry with the
                        ' same id.
                        Dim ldAnt As libro_diario = listPagos.First.Proceso.lst_libro_diario.Find(Function(x) x.id = ldAnticipo.id)
                        If ldAnt IsNot Nothing Then
                            ldAnt.comprobante = ldAnticipo.comprobante
                            ldAnt.vencimiento = ldAnticipo.vencimiento
                            ldAnt.cuota = ldAnticipo.cuota
                            ldAnt.cuotas = ldAnticipo.cuotas
                            ' Writes through the session connection and transaction. Nothing here
                            ' commits.
                            ldAnt.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                            ' Leaves the order loop after the first update, so each credit is
                            ' copied at most once. Orders whose payments lack the entry are
                            ' skipped.
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    Public Shared Sub AcreditarPagosSinContabilidadTEMP()
        Dim lst = orden_pago.FillListTEMPSinContab(ClsVariablesSesion.Instancia.getConn)
        Dim log As String
        Dim salvados As Integer = 0
        Dim prog As New ProgressBar
        Dim lblMsg As New Windows.Forms.Label
        Dim frmProgreso = FuncUtiles.FormularioProgreso(prog, lblMsg)
        prog.Maximum = lst.Count
        frmProgreso.Show()
        Dim clsLP As New ClsLiquidacionProv
        For Each op In lst
            clsLP.OrdenPago = op
            clsLP.Proveedor = op.Proveedor
            ' Each order has its own transaction, so a failure rolls back only that order and the
            ' loop goes on.
            clsLP.IniciarTrn()
            Try
                ' The confirmation date is read before the undo step, so reconfirmation reuses the
                ' original date.
                Dim fecha As Date = op.confirmado
                clsLP.DeshacerConfirmacionPago(Nothing, Nothing, True)
                clsLP.ConfirmarLiquidacion(Nothing, Nothing, fecha, True, Date.MinValue)
                ' log starts as Nothing, which VB treats as an empty string when concatenating.
                log &= op.nro_orden & " (" & op.id & ") OK " & vbNewLine
                clsLP.gettrn.Commit()
                salvados += 1
            Catch ex As Exception
                clsLP.gettrn.Rollback()
                log &= op.nro_orden & " (" & op.id & ") ERROR: " & ex.Message.Trim & vbNewLine
            End Try
            prog.Value += 1
        Next
        frmProgreso.Close()

        Dim sfd As New SaveFileDialog
        sfd.DefaultExt = "txt"
        sfd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        sfd.FilterIndex = 2
        sfd.Title = "Guardar Log"
        If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            System.IO.File.WriteAllText(sfd.FileName, log)
        End If

        ' For example, with 10 orders and 2 failures, this reports 8 of 10.
        MessageBox.Show("Se actualizaron correctamente " & salvados.ToString & " órdenes de pago, de " & lst.Count & ".")
    End Sub

    Public Sub PreservarBilletes(pp As pago_prov)
        For Each bil In pp.v_lst_Billete
            bil.InsertUpdate(getConn, gettrn)
            ' Records one EGRESO movement per bill, tied to the order's process and the session's
            ' current branch.
            Dim bilmov As New billete_movimiento
            bilmov.tipo = "EGRESO"
            bilmov.proceso_id = pp.Orden_pago.proceso_id
            bilmov.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            bilmov.billete_id = bil.id
            bilmov.InsertUpdate(getConn, gettrn)
        Next
    End Sub

End Class
