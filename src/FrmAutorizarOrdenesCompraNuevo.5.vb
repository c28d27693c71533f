' Fills the detail area of the purchase-order authorization form for the order held in
' Cls.Ordencompra, and exports the order grid. CargarGasto, CargarFactura and CargarRemitos each
' rewrite the shared header labels (lblGasto, lblGFecha, lblGTotal, lblGDiferencia and others),
' the two binding sources bgsImpuestos and bgsGastoLinea, the column flags colFacLinGasto and
' colFacLinEntidad, and the delivery-note grid. The two DataBindingComplete handlers then read the
' fl or rl member that the loaders put into their anonymous row objects, and draw a thicker
' divider between groups of rows. The loader that runs last decides which handler finds usable
' rows.
Imports Spire.Pdf
Imports modFunciones
Imports modFunciones.FuncUtiles
Imports modEntities

Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks where one delivery note ends and the next begins by giving the last row of each group
    ''' a 3-pixel divider. Rows must be grouped by num_remito, which CargarRemitos ensures by
    ''' appending the lines one delivery note at a time. For rows from notes A, A, B the number
    ''' changes at the third row, so the second row gets the divider. The last group gets none.
    ''' </summary>
    Private Sub dgvRemitoLinea_DataBindingComplete(sender As Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvRemitoLinea.DataBindingComplete
        ' Skips an empty grid, or one with no selection, because then there is no row to decorate.
        If Me.dgvRemitoLinea.CurrentRow IsNot Nothing AndAlso Me.dgvRemitoLinea.SelectedRows.Count > 0 Then
            Dim numero As String = ""
            Dim rowAux As DataGridViewRow
            For Each r As DataGridViewRow In Me.dgvRemitoLinea.Rows
                ' Late-bound read of the rl member of the anonymous object built in CargarRemitos.
                ' It works only while that projection keeps the member under this name.
                Dim linea As remito_linea = r.DataBoundItem.rl
                If numero = "" Then numero = linea.Remito.num_remito
                If linea.Remito.num_remito <> numero Then
                    numero = linea.Remito.num_remito
                    If rowAux IsNot Nothing Then
                        rowAux.DividerHeight = 3
                    End If
                End If
                ' Remembers the previous row so that a change of number can mark the end of the
                ' group before it.
                rowAux = r
            Next
        End If
    End Sub

    Private Sub dgvGastoCompraLinea_DataBindingComplete(sender As Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvGastoCompraLinea.DataBindingComplete
        If Me.dgvGastoCompraLinea.CurrentRow IsNot Nothing AndAlso Me.dgvGastoCompraLinea.SelectedRows.Count > 0 Then
            ' Bails out unless CargarFactura bound invoice lines. When CargarGasto bound expense
            ' lines, which it does first for an order with an expense, the items have no fl member.
            ' This test must stay in step with the one that chooses between them.
            If Cls.Ordencompra.gasto_id > 0 OrElse (Not Cls.Ordencompra.factura_id > 0 AndAlso Not Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id > 0))) Then
                Exit Sub
            End If
            ' Same grouping as in the delivery-note handler, but keyed on nro_factura of the
            ' invoice lines projected in CargarFactura.
            Dim numero As String = ""
            Dim rowAux As DataGridViewRow
            For Each r As DataGridViewRow In Me.dgvGastoCompraLinea.Rows
                ' Reads the fl member that CargarFactura adds to every projected invoice line.
                Dim linea As factura_linea = r.DataBoundItem.fl
                If numero = "" Then numero = linea.Factura.nro_factura
                If linea.Factura.nro_factura <> numero Then
                    numero = linea.Factura.nro_factura
                    If rowAux IsNot Nothing Then
                        rowAux.DividerHeight = 3
                    End If
                End If
                rowAux = r
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the order's expense when it has one (id &gt; 0), and otherwise blanks the header. In
    ''' both cases it then binds the expense lines to bgsGastoLinea. These rows carry no fl member,
    ''' so dgvGastoCompraLinea_DataBindingComplete must skip them.
    ''' </summary>
    Private Sub CargarGasto()
        With Me.Cls.Ordencompra.Gasto
            If .id > 0 Then
                Me.lblPagado.Visible = .vPagadoProv
                Me.lblGasto.Text = "Gasto " & .tipo & " " & .comprobante
                Me.lblGFecha.Text = .fecha.ToShortDateString
                Me.lblGVencimiento.Text = .vencimiento.ToShortDateString
                Me.lblGTitDescripcion.Text = "Descripción:"
                Me.lblGDescripcion.Text = .descripcion
                Me.lblGTotal.Text = String.Format("{0:c}", .v_Total)
                Dim diferencia As Decimal
                Dim porcentaje As Decimal
                ' Compares the expense total with the order total. For an expense of 110 on an
                ' order of 100, this gives a difference of 10 and 10.00 %.
                diferencia = .v_Total - Cls.Ordencompra.v_total
                ' A zero order total leaves the percentage at zero.
                If Cls.Ordencompra.v_total <> 0 Then porcentaje = Math.Round(diferencia * 100 / Cls.Ordencompra.v_total, 2)
                Me.lblGDiferencia.Text = "Diferencia: " & String.Format("{0:c}", diferencia) & " | " & porcentaje.ToString & " %"
                Me.colFacLinGasto.Visible = True
                Me.colFacLinEntidad.Visible = False
            Else
                Me.lblPagado.Visible = False
                Me.lblGasto.Text = "Gasto"
                Me.lblGFecha.Text = ""
                Me.lblGVencimiento.Text = ""
                Me.lblGTotal.Text = ""
                Me.lblGDiferencia.Text = "Diferencia:"
                Me.lblGDescripcion.Text = ""
                Me.colFacLinGasto.Visible = False
                Me.colFacLinEntidad.Visible = False
            End If

            ' Expenses show no taxes here, so any tax list left by an earlier invoice load is
            ' cleared.
            Me.bgsImpuestos.DataSource = Nothing
            Me.bgsImpuestos.ResetBindings(False)
            Me.bgsGastoLinea.DataSource = Me.Cls.Ordencompra.Gasto.lst_GastoLinea
            ' Selects the lines tab so that the newly bound expense lines are visible.
            Me.tabGLineaImpuesto.SelectedTab = Me.tabGLinea
            Me.bgsGastoLinea.ResetBindings(False)
        End With
    End Sub

    ''' <summary>
    ''' F4 shows the grid finder. If a child control has focus, the key reaches the form only when
    ''' KeyPreview is on.
    ''' </summary>
    Private Sub FrmAutorizarOrdenesCompraNuevo_KeyDown_1(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F4 Then
            GridFinder1.Visible = True
        End If
    End Sub

    Private Sub btnExportarExcel_Click(sender As Object, e As EventArgs) Handles btnExportarExcel.Click
        ' With no orders there is nothing to export.
        If Me.dgvOrdenesCompra.RowCount = 0 Then
            Exit Sub
        End If
        Dim fileName As String = "Ordenes de Compra"
        Select Case cbxCompAsociado.Text
            Case "SI"
                fileName &= " con Comprobantes Asociados"
            Case "NO"
                fileName &= " sin Comprobantes Asociados"
            Case "AMBOS"
            Case Else
        End Select
        Dim colRemito As DataGridViewTextBoxColumn = Nothing
        Dim colFactura As DataGridViewTextBoxColumn = Nothing
        ' Each export-only column is added only when no column with that name exists. Through
        ' DataPropertyName it shows a computed property of the bound order rows (delivery-note
        ' numbers, invoice numbers, quantities ordered and delivered, pending products).
        If Not dgvOrdenesCompra.Columns.Contains("colRemitosExport") Then
            colRemito = New DataGridViewTextBoxColumn()
            colRemito.Name = "colRemitosExport"
            colRemito.HeaderText = "Remitos"
            colRemito.DataPropertyName = "vNroRemitos"
            dgvOrdenesCompra.Columns.Add(colRemito)
        End If
        If Not dgvOrdenesCompra.Columns.Contains("colFacturasExport") Then
            colFactura = New DataGridViewTextBoxColumn()
            colFactura.Name = "colFacturasExport"
            colFactura.HeaderText = "Facturas"
            colFactura.DataPropertyName = "vNroFacturas"
            dgvOrdenesCompra.Columns.Add(colFactura)
        End If
        If Not dgvOrdenesCompra.Columns.Contains("colUnidPedidasExport") Then
            Dim colCantPedida = New DataGridViewTextBoxColumn()
            colCantPedida.Name = "colUnidPedidasExport"
            colCantPedida.HeaderText = "Unid. pedidas"
            colCantPedida.DataPropertyName = "vCantidadPedidaProductos"
            dgvOrdenesCompra.Columns.Add(colCantPedida)
        End If
        If Not dgvOrdenesCompra.Columns.Contains("colUnidRemitidasExport") Then
            Dim colCantRemitida = New DataGridViewTextBoxColumn()
            colCantRemitida.Name = "colUnidRemitidasExport"
            colCantRemitida.HeaderText = "Unid. entregadas"
            colCantRemitida.DataPropertyName = "vCantidadRemitida"
            dgvOrdenesCompra.Columns.Add(colCantRemitida)
        End If
        If Not dgvOrdenesCompra.Columns.Contains("colProductosPendientesExport") Then
            Dim colProductosPendientes = New DataGridViewTextBoxColumn()
            colProductosPendientes.Name = "colProductosPendientesExport"
            colProductosPendientes.HeaderText = "Productos pendientes"
            colProductosPendientes.DataPropertyName = "vProductosPendientes"
            dgvOrdenesCompra.Columns.Add(colProductosPendientes)
        End If

        ' The temporary columns are part of the grid while ExportDataGridViewToCSV runs, so the
        ' export includes them.
        ExportDataGridViewToCSV(Me.dgvOrdenesCompra, "")
        ' Removing the columns by name afterwards returns the on-screen grid to its normal set of
        ' columns.
        If dgvOrdenesCompra.Columns.Contains("colRemitosExport") Then dgvOrdenesCompra.Columns.Remove("colRemitosExport")
        If dgvOrdenesCompra.Columns.Contains("colFacturasExport") Then dgvOrdenesCompra.Columns.Remove("colFacturasExport")
        If dgvOrdenesCompra.Columns.Contains("colUnidPedidasExport") Then dgvOrdenesCompra.Columns.Remove("colUnidPedidasExport")
        If dgvOrdenesCompra.Columns.Contains("colUnidRemitidasExport") Then dgvOrdenesCompra.Columns.Remove("colUnidRemitidasExport")
        If dgvOrdenesCompra.Columns.Contains("colProductosPendientesExport") Then dgvOrdenesCompra.Columns.Remove("colProductosPendientesExport")

    End Sub

    ''' <summary>
    ''' Gathers the invoices for the order. If the order points to one invoice directly (factura_id
    ''' &gt; 0), only that invoice is used. Otherwise it takes every invoice reached through
    ''' comprobante links that have factura_linea_id &gt; 0. It then fills the header, the tax list
    ''' and the line list from those invoices and clears the delivery-note grid.
    ''' </summary>
    Private Sub CargarFactura()
        Dim lstFactura As New List(Of factura)
        'Debo obtener la factura o facturas asociadas
        Dim lstFacturaLinea As New List(Of factura_linea)
        Dim lstFacturaImpuesto As New List(Of factura_impuesto)
        If Cls.Ordencompra.factura_id > 0 Then
            lstFactura.Add(Cls.Ordencompra.Factura)
        Else
            If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id > 0)) Then
                For Each oLinFac As ordencompra_linea In Cls.Ordencompra.lst_OrdencompraLinea
                    For Each fl As ordencompra_linea_comprobante_linea In oLinFac.lst_ordencompra_linea_comprobante_linea.FindAll(Function(x) x.factura_linea_id > 0).ToList
                        ' Duplicates are found by object reference (Is). An invoice shared by
                        ' several order lines is added once only when they all point to the same
                        ' factura instance.
                        If Not lstFactura.Exists(Function(f) fl.Factura_linea.Factura Is f) Then
                            lstFactura.Add(fl.Factura_linea.Factura)
                        End If
                    Next
                Next
            End If
        End If

        'Debo obtener información de la cabecera

        Dim total As Decimal = 0
        Dim dif As Decimal = 0
        Dim porcDif As Decimal = 0
        ' Only invoices with id > 0 add to the total. Taxes and lines, however, are collected from
        ' every invoice in the list.
        For Each f As factura In lstFactura
            With f
                If .id > 0 Then
                    ' Each invoice total is rounded before it is added. For 60.004 and 40.006 the
                    ' total is 60.00 + 40.01 = 100.01. Against an order of 100 this gives a
                    ' difference of 0.01 and 0.01 %.
                    total += Math.Round(.v_TotalFactura, 2)
                End If
                If .lst_FacturaImpuesto.Count > 0 Then lstFacturaImpuesto.AddRange(.lst_FacturaImpuesto)
            End With
            lstFacturaLinea.AddRange(f.lst_FacturaLinea)
        Next
        dif = total - Cls.Ordencompra.v_total
        ' Stays at zero when the order total is zero, as in CargarGasto.
        If Cls.Ordencompra.v_total <> 0 Then porcDif = Math.Round(dif * 100 / Cls.Ordencompra.v_total, 2)

        ' The expense column is shown only if some line has an expense type or a service. The
        ' entity column is shown only if some line names an entity.
        Me.colFacLinGasto.Visible = lstFacturaLinea.Exists(Function(x) x.gasto_tipo_id > 0 Or x.servicio_id > 0)
        Me.colFacLinEntidad.Visible = lstFacturaLinea.Exists(Function(x) x.entidad_id > 0)

        ' With one invoice the header shows its details. With several it shows placeholders plus
        ' the combined total and difference. With none the header labels keep whatever the
        ' previous load wrote.
        If lstFactura.Count = 1 Then
            With lstFactura.First
                Me.lblPagado.Visible = .vPagadaProv
                Me.lblGasto.Text = "Factura " & .tipo & " " & .nro_factura
                Me.lblGFecha.Text = .fecha.ToShortDateString
                ' A due date equal to 1 January 1900 counts as unset. In that case the first
                ' payment detail supplies the due date, and with no payment details the label is
                ' left blank.
                If .vencimiento <> "1900-01-01 00:00:00" Then
                    Me.lblGVencimiento.Text = .vencimiento.ToShortDateString
                ElseIf .lst_PagoDetalle.Count > 0 Then
                    Me.lblGVencimiento.Text = .lst_PagoDetalle.First.vencimiento
                Else
                    Me.lblGVencimiento.Text = ""
                End If

                Me.lblGTitDescripcion.Text = "Observación:"
                Me.lblGDescripcion.Text = .observacion

                ' The total and the difference are written as plain numbers, not in the currency
                ' format that CargarGasto uses.
                Me.lblGTotal.Text = total
                Me.lblGDiferencia.Text = "Diferencia: ($" & dif & " | Porcentaje % " & porcDif & ")"
            End With
        ElseIf lstFactura.Count > 1 Then
            Me.lblPagado.Visible = False
            Me.lblGasto.Text = "Factura"
            Me.lblGFecha.Text = "-"
            Me.lblGVencimiento.Text = "-"
            Me.lblGTitDescripcion.Text = "Observación:"
            Me.lblGDescripcion.Text = "-"

            Me.lblGTotal.Text = total
            Me.lblGDiferencia.Text = "Diferencia: ($" & dif & " | Porcentaje % " & porcDif & ")"
        End If

        ' When there are no taxes, the tax tab title becomes dashes instead of "Impuestos".
        If lstFacturaImpuesto.Any Then
            Me.bgsImpuestos.DataSource = lstFacturaImpuesto
            Me.tabImpuesto.Text = "Impuestos"
        Else
            Me.bgsImpuestos.DataSource = Nothing
            Me.tabImpuesto.Text = "---------"
        End If
        Me.bgsImpuestos.ResetBindings(False)

        If lstFacturaLinea.Any Then
            ' Projects each invoice line into a display row and keeps the line itself as fl for
            ' the grouping handler. The branch is the line's own branch when it has one, otherwise
            ' the invoice's branch.
            Me.bgsGastoLinea.DataSource = lstFacturaLinea.Select(Function(fl) New With {.id = fl.id, .cantidad = fl.cantidad, .descripcion = fl.descripcion, .fecha = fl.Factura.fecha, .nro_factura = fl.Factura.nro_factura,
                    .vSimboloImporte = fl.Moneda.simbolo & Math.Round(fl.precio, 2), .v_iva = fl.iva, .v_tipo_gasto = fl.Gasto_tipo.descripcion, .sucursal_nombre = If(fl.sucursal_id > 0, fl.Sucursal.nombre, fl.Factura.Sucursal.nombre), .vSubtotalPeso = fl.v_Subtotal,
                    .v_vto = fl.vencimiento, .vEntidad = fl.vEntidad, .vGastoOServicio = fl.vGastoOServicio, fl}).ToList
            Me.tabGLinea.Text = "Detalles Gasto"
            Me.tabGLineaImpuesto.SelectedTab = Me.tabGLinea
        Else
            Me.bgsGastoLinea.DataSource = Nothing
            Me.tabGLinea.Text = "---------"
        End If
        Me.bgsGastoLinea.ResetBindings(False)
        ' The invoice view replaces any delivery-note detail, so that grid is emptied and its tab
        ' marked with dashes.
        Me.dgvRemitoLinea.DataSource = Nothing
        Me.tabRemitoLinea.Text = "---------"

    End Sub

    ''' <summary>
    ''' Collects the delivery notes reached through comprobante links that have remito_linea_id &gt;
    ''' 0. It sums the rounded v_totalPrecio of those with id &gt; 0 and compares the sum with the
    ''' order total, in the same way as CargarFactura. It then binds the lines to dgvRemitoLinea and
    ''' clears the expense and tax views.
    ''' </summary>
    Private Sub CargarRemitos()
        Dim lstRemito As New List(Of remito)
        'Debo obtener el remito o remitos asociados
        Dim lstRemitoLinea As New List(Of remito_linea)
        If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.remito_linea_id > 0)) Then
            For Each oLinFac As ordencompra_linea In Cls.Ordencompra.lst_OrdencompraLinea
                For Each rl As ordencompra_linea_comprobante_linea In oLinFac.lst_ordencompra_linea_comprobante_linea.FindAll(Function(x) x.remito_linea_id > 0).ToList
                    ' Same reference-based duplicate check as for invoices.
                    If Not lstRemito.Exists(Function(r) rl.Remito_linea.Remito Is r) Then
                        lstRemito.Add(rl.Remito_linea.Remito)
                    End If
                Next
            Next
        End If

        'Debo obtener información de la cabecera
        Dim total As Decimal = 0
        Dim dif As Decimal = 0
        Dim porcDif As Decimal = 0
        For Each r As remito In lstRemito
            With r
                If .id > 0 Then
                    total += Math.Round(.v_totalPrecio, 2)
                End If
            End With
            ' Lines are appended one delivery note at a time. This keeps each note's rows
            ' together, which dgvRemitoLinea_DataBindingComplete needs.
            lstRemitoLinea.AddRange(r.lst_RemitoLinea)
        Next
        dif = total - Cls.Ordencompra.v_total
        ' Stays at zero when the order total is zero.
        If Cls.Ordencompra.v_total <> 0 Then porcDif = Math.Round(dif * 100 / Cls.Ordencompra.v_total, 2)
        ' Delivery-note lines have no expense or entity data to show, so both columns are hidden.
        Me.colFacLinGasto.Visible = False
        Me.colFacLinEntidad.Visible = False
        If lstRemito.Count = 1 Then
            With lstRemito.First
                Me.lblPagado.Visible = False
                Me.lblGasto.Text = "Remito " & .num_remito
                Me.lblGFecha.Text = .fechahora.ToShortDateString
                ' Delivery notes have no due date, so the field shows "-".
                Me.lblGVencimiento.Text = "-"
                Me.lblGTitDescripcion.Text = "Observación:"
                Me.lblGDescripcion.Text = .observaciones
                Me.lblGTotal.Text = total
                Me.lblGDiferencia.Text = "Diferencia: ($" & dif & " | Porcentaje % " & porcDif & ")"
            End With
        ElseIf lstRemito.Count > 1 Then
            Me.lblPagado.Visible = False
            Me.lblGasto.Text = "Remito"
            Me.lblGFecha.Text = "-"
            Me.lblGVencimiento.Text = "-"
            Me.lblGTitDescripcion.Text = "Observación:"
            Me.lblGDescripcion.Text = "-"
            Me.lblGTotal.Text = total
            Me.lblGDiferencia.Text = "Diferencia: ($" & dif & " | Porcentaje % " & porcDif & ")"
        End If

        ' Delivery notes carry no taxes, so the tax list is cleared.
        Me.bgsImpuestos.DataSource = Nothing
        Me.tabImpuesto.Text = "---------"
        Me.bgsImpuestos.ResetBindings(False)

        Me.bgsGastoLinea.DataSource = Nothing
        Me.tabGLinea.Text = "---------"

        ' Binds the grid directly, not through a binding source. Each row carries rl, which the
        ' DataBindingComplete handler reads back.
        Me.dgvRemitoLinea.DataSource = lstRemitoLinea.Select(Function(rl) New With {.id = rl.id, .cantidad = rl.cantidad, .fechahora = rl.Remito.fechahora, .num_remito = rl.Remito.num_remito, .cod_bar = rl.cod_bar, .descripcion = rl.descripcion, .v_FacturasNro = rl.v_FacturasNro, .nombre = rl.Deposito_Destino.nombre, rl}).ToList
        Me.tabRemitoLinea.Text = "Detalle Remitos"
        ' Switches to the delivery-note tab so that the newly loaded lines are shown.
        Me.tabGLineaImpuesto.SelectedTab = Me.tabRemitoLinea
    End Sub

    ''' <summary>
    ''' Returns True only when exactly one order row is selected and the grid also has a current
    ''' row.
    ''' </summary>
    Private Function UnRegistroSeleccionadoCorrectamente() As Boolean
        If Me.dgvOrdenesCompra.SelectedRows.Count = 1 AndAlso Me.dgvOrdenesCompra.CurrentRow IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
