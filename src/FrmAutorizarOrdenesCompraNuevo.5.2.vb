' Loads the delivery notes (remitos) linked to the current purchase order into the authorization
' form's detail panel and compares their summed price with the order total. It also checks that
' exactly one order row is selected. CargarRemitos reads Cls.Ordencompra and collects distinct
' notes through each order line's linked voucher lines. It then fills the header labels, clears
' the tax and expense-line bindings, and binds the note lines to dgvRemitoLinea.
Imports modEntities

Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    Private Sub CargarRemitos()
        Dim lst_Remito As New List(Of remito)
        Dim lst_RemitoLinea As New List(Of remito_linea)

        ' Only voucher links with a positive remito_linea_id point to a note; when none do, both
        ' lists stay empty and every total stays zero.
        If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.remito_linea_id > 0)) Then
            For Each item In Cls.Ordencompra.lst_OrdencompraLinea

                For Each ocllrem In item.lst_ordencompra_linea_comprobante_linea.FindAll(Function(x) x.remito_linea_id > 0).ToList
                    ' Deduplicates by remito id, so a note reached from several order lines is
                    ' added and summed once.
                    If Not lst_Remito.Exists(Function(x) x.id = ocllrem.Remito_linea.remito_id) Then
                        lst_Remito.Add(ocllrem.Remito_linea.Remito)
                    End If
                Next
            Next
        End If

        Dim decTotalRemito = CDec(0)
        Dim decTotalRemitoDiferencia = CDec(0)
        Dim decPorcentajeRemitoDiferencia = CDec(0)

        For Each [rem] In lst_Remito
            With [rem]

                If .id > 0 Then
                    ' Each note's price is rounded to two decimals before summing; a note with id
                    ' 0 or less is left out of the total, but its lines still reach the grid.
                    decTotalRemito += Math.Round(.v_totalPrecio, 2)
                End If
            End With

            lst_RemitoLinea.AddRange([rem].lst_RemitoLinea)
        Next

        ' A positive difference means the notes exceed the order: notes 110 against order 100 give
        ' 10 and a percentage of 10.00. A zero order total leaves the percentage at 0.
        decTotalRemitoDiferencia = decTotalRemito - Cls.Ordencompra.v_total
        If Cls.Ordencompra.v_total <> 0 Then
            decPorcentajeRemitoDiferencia = Math.Round(decTotalRemitoDiferencia * 100 / Cls.Ordencompra.v_total, 2)
        End If

        colFacLinGasto.Visible = False
        colFacLinEntidad.Visible = False

        ' With no linked notes the second branch runs, so the header labels show placeholders and the
        ' zero total.
        If lst_Remito.Count = 1 Then
            ' Only a single note fills the number, date and observations.
            Dim [rem] = lst_Remito.First

            lblPagado.Visible = False
            lblGasto.Text = "Remito " & [rem].num_remito
            lblGFecha.Text = [rem].fechahora.ToShortDateString
            lblGVencimiento.Text = "-"
            lblGTitDescripcion.Text = "Observación:"
            lblGDescripcion.Text = [rem].observaciones
            lblGTotal.Text = CStr(decTotalRemito)
            lblGDiferencia.Text = "Diferencia: ($" & CStr(decTotalRemitoDiferencia) & " | Porcentaje % " & CStr(decPorcentajeRemitoDiferencia) & ")"
        Else
            lblPagado.Visible = False
            lblGasto.Text = "Remito"
            lblGFecha.Text = "-"
            lblGVencimiento.Text = "-"
            lblGTitDescripcion.Text = "Observación:"
            lblGDescripcion.Text = "-"
            lblGTotal.Text = CStr(decTotalRemito)
            lblGDiferencia.Text = "Diferencia: ($" & CStr(decTotalRemitoDiferencia) & " | Porcentaje % " & CStr(decPorcentajeRemitoDiferencia) & ")"
        End If

        ' GESTIÓN DE IMPUESTOS
        bgsImpuestos.DataSource = Nothing
        tabImpuesto.Text = "---------"
        bgsImpuestos.ResetBindings(False)

        '' GESTIÓN DE LINEAS DE GASTOS
        bgsGastoLinea.DataSource = Nothing
        tabGLinea.Text = "---------"

        '' GESTIÓN DE LINEAS DE REMITOS
        dgvRemitoLinea.DataSource = lst_RemitoLinea.Select(Function(rl) New bo(Of Integer, Decimal, Date, String, String, String, String, String, remito_linea)(rl.id, rl.cantidad, rl.Remito.fechahora, rl.Remito.num_remito, rl.cod_bar, rl.descripcion, rl.v_FacturasNro, rl.Deposito_Destino.nombre, rl)).ToList
        tabRemitoLinea.Text = "Detalle Remitos"
        tabGLineaImpuesto.SelectedTab = tabRemitoLinea
    End Sub


    ''' <summary>
    ''' More than one selected row returns False even if a current row exists.
    ''' </summary>
    Private Function UnRegistroSeleccionadoCorrectamente() As Boolean
        If dgvOrdenesCompra.SelectedRows.Count = 1 AndAlso dgvOrdenesCompra.CurrentRow IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
