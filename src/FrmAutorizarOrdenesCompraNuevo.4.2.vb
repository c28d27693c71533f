' Drives the purchase-order authorization screen. It filters the loaded purchase orders into the
' order grid and, for the current order, fills header labels and a detail panel with whichever
' linked document applies. cargarCampos reads Cls.Ordencompra and picks one of three sources in
' priority order: an expense (CargarGasto), invoices tied by header or by any line
' (CargarFactura), or delivery-note lines (CargarRemitos); if none applies, the panel is cleared.
' limpiarCampos and LimpiarCamposGasto reset labels and binding sources before a new filter or
' load. The DataBindingComplete handlers draw thicker row dividers where the remito or invoice
' number changes.
Imports System.Data.SqlClient
Imports modEntidad
Imports modFiscal
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modPermisos
Imports modRecursos
Imports modStock
Imports modTesoreria
Imports modVentas
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

#Region "Carga"

    ''' <summary>
    ''' Builds the order grid source from Cls.lst_ordenCompra in two passes. The first keeps the
    ''' permitted providers' orders, sorted by date. When Cls.Proveedor is set (id &gt; 0), that
    ''' list is replaced by the chosen provider's orders, narrowed by link state: unauthorized
    ''' orders (usuario_auth_id = 0) only if lklNuevas was visited, and authorized ones only if
    ''' lklAutorizadas was visited. If neither link was visited, the second pass yields an empty
    ''' grid.
    ''' </summary>
    Private Sub FiltrarOrdenes()
        ' Details of the previously selected order are wiped first, so they never show beside a
        ' different filter result.
        limpiarCampos()
        ' Only orders whose proveedor_id appears among the providers this call returns are kept in
        ' the first pass.
        Dim lst_proveedor_ids = proveedor.FillListConRestricciones(ClsVariablesSesion.Instancia.getConn, "", "", False, False, 0).ToList.Select(Function(o) o.id)
        Dim lst_ordencompraFiltrada As List(Of ordencompra) = (From x In Cls.lst_ordenCompra
                                                               Where lst_proveedor_ids.Contains(x.proveedor_id)
                                                               Order By x.fecha).ToList

        bgsOrdenesCompra.DataSource = New modEntities.SortList(Of ordencompra)(lst_ordencompraFiltrada)

        If Cls.Proveedor.id > 0 Then
            lst_ordencompraFiltrada = (From x In Cls.lst_ordenCompra Where x.proveedor_id = Cls.Proveedor.id _
                                   AndAlso ((x.usuario_auth_id = 0 AndAlso lklNuevas.LinkVisited) OrElse (x.usuario_auth_id > 0 AndAlso lklAutorizadas.LinkVisited))
                                       Order By x.fecha).ToList

            bgsOrdenesCompra.DataSource = New modEntities.SortList(Of ordencompra)(lst_ordencompraFiltrada)
        End If

        ' ResetBindings(False) signals a full list change so the grid re-reads the new source
        ' while keeping its column metadata.
        bgsOrdenesCompra.ResetBindings(False)

    End Sub
    ''' <summary>
    ''' Resets the header labels and the order line grid to their empty state, then clears the
    ''' linked-document panel through LimpiarCamposGasto, so both halves of the screen start empty.
    ''' </summary>
    Public Sub limpiarCampos()
        lblOrdenCompra.Text = "Orden de Compra"
        lblProveedor.Text = ""
        lblEntregada.Text = ""
        lblSucursal.Text = ""
        lblFecha.Text = ""
        lblUsuSolicito.Text = ""
        lblUsuAuth.Text = ""
        lblUsuCompro.Text = ""
        lblUsuRecibio.Text = ""
        bgsOrdenesCompraLinea.DataSource = Nothing
        bgsOrdenesCompraLinea.ResetBindings(False)
        LimpiarCamposGasto()
    End Sub

    ''' <summary>
    ''' Clears the panel that shows an order's expense, invoice or remito. The line, tax and remito
    ''' grids are unbound and the labels return to placeholder text. The tab text "---------" marks
    ''' an empty tab, the same marker CargarFactura uses.
    ''' </summary>
    Private Sub LimpiarCamposGasto()
        bgsGastoLinea.DataSource = Nothing
        bgsGastoLinea.ResetBindings(False)
        bgsImpuestos.DataSource = Nothing
        bgsImpuestos.ResetBindings(False)
        dgvRemitoLinea.DataSource = Nothing
        tabRemitoLinea.Text = "---------"
        lblGasto.Text = "Gasto"
        lblPagado.Visible = False
        lblGFecha.Text = ""
        lblGVencimiento.Text = ""
        lblGTotal.Text = ""
        lblGDiferencia.Text = "Diferencia:"
        lblGDescripcion.Text = ""
    End Sub

    ''' <summary>
    ''' The tab control is found through tbpGestionDeCompras.Parent, and orders are reloaded only
    ''' when that tab becomes the selected one, not on switches to other tabs.
    ''' </summary>
    Private Sub tbcPestanias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcPestanias.SelectedIndexChanged

        Dim tabcontrol As TabControl = CType(tbpGestionDeCompras.Parent, TabControl)

        If tabcontrol.SelectedTab Is tbpGestionDeCompras Then
            RefrescarOrdenesCompra()
        End If

    End Sub

    ''' <summary>
    ''' Opens a purchase-order form of type "COMPRA" for Cls.Proveedor. When no provider is chosen
    ''' (id = 0), DlgProveedor must return OK with a provider in its Tag. Cancelling, or returning
    ''' no Tag, aborts without opening the order form.
    ''' </summary>
    Private Sub btnNuevaFactura_Click(sender As Object, e As EventArgs) Handles btnNuevaFactura.Click

        Dim FrmOC As Form
        Dim TipoOC As String = "COMPRA"
        Dim FrmProv As Form
        If Cls.Proveedor.id = 0 Then

            FrmProv = ClsPermisos.loadMForm(New DlgProveedor)
            ' Clearing MdiParent is needed because an MDI child form cannot be shown modally
            ' through ShowDialog.
            FrmProv.MdiParent = Nothing
            If FrmProv.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If Not FrmProv.Tag Is Nothing Then
                    Cls.Proveedor = CType(FrmProv.Tag, proveedor)
                Else
                    MessageBox.Show("Debe elegir un proveedor para poder continuar.", "Atención")
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        FrmOC = ClsPermisos.loadForm(New FrmOrdenCompra(Cls.Proveedor, ClsVariablesSesion.Instancia(), False, TipoOC, Nothing), False)
        FrmOC.MdiParent = Nothing
        ' On OK the list is refreshed by reusing the search button handler. Unless ResetProv is
        ' set, Cls.Proveedor is cleared whatever the dialog result, so the next new invoice asks
        ' for a provider again.
        If FrmOC.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not ResetProv Then
                Cls.Proveedor = Nothing
            End If

            btnBuscar_Click(Nothing, Nothing)

        End If

        If Not ResetProv Then
            Cls.Proveedor = Nothing
        End If

        FrmOC = Nothing

    End Sub

    ''' <summary>
    ''' Fills the header labels from Cls.Ordencompra and binds its lines, then chooses the detail
    ''' panel. It loads the expense when gasto_id &gt; 0; else invoices when factura_id &gt; 0 or
    ''' any line link has factura_linea_id &gt; 0; else remitos when any link has remito_linea_id
    ''' &gt; 0; else nothing. Example: an order with no header invoice but one line linked to an
    ''' invoice line goes to CargarFactura, even if other lines link to remitos.
    ''' </summary>
    Public Sub cargarCampos()

        With Cls.Ordencompra

            bgsOrdenesCompraLinea.DataSource = Cls.Ordencompra.lst_OrdencompraLinea
            bgsOrdenesCompraLinea.ResetBindings(False)

            lblOrdenCompra.Text = "Orden de Compra " + .vPrefNro
            lblProveedor.Text = .Proveedor.v_ProveedorAyN
            lblEntregada.Text = .fecha_entrega.ToShortDateString
            lblSucursal.Text = "Sucursal: " + .Sucursal.nombre
            lblFecha.Text = .fecha.ToString("g")
            lblUsuSolicito.Text = .vSolicitaAyN
            ' An unauthorized order (usuario_auth_id = 0) shows a blank authorization label
            ' instead of a date and user.
            If .usuario_auth_id = 0 Then
                lblUsuAuth.Text = ""
            Else
                lblUsuAuth.Text = .fechahora_auth.ToString("g") + " " + .UsuarioAuth.AyN
            End If
            lblUsuCompro.Text = .vCompraAyN
            lblUsuRecibio.Text = .vRecibeFechaAyN
            If .gasto_id > 0 Then
                CargarGasto()
            Else
                If .factura_id > 0 _
                OrElse .lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id > 0)) Then
                    CargarFactura()
                Else
                    If .lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.remito_linea_id > 0)) Then
                        CargarRemitos()
                    Else
                        LimpiarCamposGasto()
                    End If
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Marks groups of remito lines by walking the rows in order. When a row's remito number
    ''' differs from the previous row's, the previous row gets a 3-pixel divider. Example: rows with
    ''' remitos A, A, B get a divider under the second row. Interleaved numbers such as A, B, A
    ''' produce a divider at each change.
    ''' </summary>
    Private Sub dgvRemitoLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvRemitoLinea.DataBindingComplete

        ' A missing current row means an empty grid, so there is nothing to group.
        If dgvRemitoLinea.CurrentRow Is Nothing Then
            Exit Sub
        End If

        Dim vExRemito As String
        Dim rowAnterior As DataGridViewRow

        If dgvRemitoLinea.SelectedRows.Count > 0 Then
            vExRemito = ""
            For Each row As DataGridViewRow In dgvRemitoLinea.Rows
                ' Rows must be bound to objects exposing an rl member; the late-bound access fails
                ' for any other bound type.
                Dim rl As remito_linea = row.DataBoundItem.rl
                If vExRemito = "" Then
                    vExRemito = rl.Remito.num_remito
                End If
                If rl.Remito.num_remito <> vExRemito Then
                    vExRemito = rl.Remito.num_remito
                    If Not rowAnterior Is Nothing Then
                        rowAnterior.DividerHeight = 3
                    End If
                End If
                rowAnterior = row
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies the same grouping as the remito grid, but by invoice number, read through each row's
    ''' late-bound fl member.
    ''' </summary>
    Private Sub dgvGastoCompraLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvGastoCompraLinea.DataBindingComplete

        If dgvGastoCompraLinea.CurrentRow Is Nothing Then
            Exit Sub
        End If

        Dim vExRemito As String
        Dim rowAnterior As DataGridViewRow

        If dgvGastoCompraLinea.SelectedRows.Count > 0 Then

            ' Expense lines are bound without an fl member, so the late-bound row.DataBoundItem.fl
            ' below would fail; grouping runs only when the order has no expense and is linked to
            ' invoices, by header or by any line.
            If Cls.Ordencompra.gasto_id > 0 OrElse (Cls.Ordencompra.factura_id <= 0 AndAlso Not Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id > 0))) Then
                Exit Sub
            End If

            vExRemito = ""
            For Each row As DataGridViewRow In dgvGastoCompraLinea.Rows
                Dim fl As factura_linea = row.DataBoundItem.fl
                If vExRemito = "" Then
                    vExRemito = fl.Factura.nro_factura
                End If
                If fl.Factura.nro_factura <> vExRemito Then
                    vExRemito = fl.Factura.nro_factura
                    If Not rowAnterior Is Nothing Then
                        rowAnterior.DividerHeight = 3
                    End If
                End If
                rowAnterior = row
            Next
        End If

    End Sub

    ''' <summary>
    ''' Shows the order's expense header, its total and the difference against the order total, and
    ''' binds the expense lines. On this path the tax grid is always emptied. A real expense shows
    ''' the expense-type column and hides the entity column; an expense with id 0 resets the labels
    ''' and hides both columns.
    ''' </summary>
    Private Sub CargarGasto()
        Dim vPagado As Boolean
        Dim nDiferencia, nPorcDif As Decimal

        With Cls.Ordencompra.Gasto

            If .id > 0 Then
                vPagado = .vPagadoProv
                lblPagado.Visible = vPagado
                lblGasto.Text = "Gasto " + .tipo + " " + .comprobante
                lblGFecha.Text = .fecha.ToShortDateString
                lblGVencimiento.Text = .vencimiento.ToShortDateString
                lblGTitDescripcion.Text = "Descripción:"
                lblGDescripcion.Text = .descripcion
                lblGTotal.Text = String.Format("{0:c}", .v_Total)

                nDiferencia = .v_Total - Cls.Ordencompra.v_total
                ' Example: expense 110 against order 100 gives a difference of 10 and 10.00 %. A
                ' zero order total leaves the percentage at zero.
                If Cls.Ordencompra.v_total <> 0 Then nPorcDif = System.Math.Round(nDiferencia * 100 / Cls.Ordencompra.v_total, 2)
                lblGDiferencia.Text = "Diferencia: " + String.Format("{0:c}", nDiferencia) + " | " + nPorcDif.ToString + " %"

                colFacLinGasto.Visible = True
                colFacLinEntidad.Visible = False
            Else

                lblPagado.Visible = False
                lblGasto.Text = "Gasto"
                lblGFecha.Text = ""
                lblGVencimiento.Text = ""
                lblGTotal.Text = ""
                lblGDiferencia.Text = "Diferencia:"
                lblGDescripcion.Text = ""

                colFacLinGasto.Visible = False
                colFacLinEntidad.Visible = False

            End If

        End With

        bgsImpuestos.DataSource = Nothing
        bgsImpuestos.ResetBindings(False)

        bgsGastoLinea.DataSource = Cls.Ordencompra.Gasto.lst_GastoLinea
        ' Selecting the line tab before the refresh leaves the user on the tab that was just
        ' populated.
        tabGLineaImpuesto.SelectedTab = tabGLinea
        bgsGastoLinea.ResetBindings(False)

    End Sub

    Private Sub FrmAutorizarOrdenesCompraNuevo_KeyDown_1(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            ' Only F4 is handled here; every other key passes through without effect.
            Case Keys.F4 'Aca se muestra el buscador de productos...
                Me.GridFinder1.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Exports the order grid with a title naming the cbxCompAsociado filter; "AMBOS" or any other
    ''' text keeps the base title. Nothing is exported when either the order grid or its line grid
    ''' is empty.
    ''' </summary>
    Private Sub btnExportarExcel_Click(sender As Object, e As EventArgs) Handles btnExportarExcel.Click

        If dgvOrdenesCompra.RowCount <= 0 OrElse dgvOrdenCompraLinea.RowCount <= 0 Then
            Exit Sub
        End If

        Dim titulo As String = "Ordenes de Compra"
        Select Case cbxCompAsociado.Text
            Case "SI"
                titulo += " con Comprobantes Asociados"
            Case "NO"
                titulo += " sin Comprobantes Asociados"
            Case "AMBOS"

        End Select
        FuncUtiles.DataGridView2Excel(dgvOrdenesCompra, titulo, titulo, "")

    End Sub

    ''' <summary>
    ''' Gathers the invoices for the current order: the header invoice alone when factura_id &gt; 0,
    ''' otherwise each distinct invoice reached through line links with factura_linea_id &gt; 0. It
    ''' then sums their totals, pools their taxes and lines, and fills the panel. Example: invoices
    ''' totalling 105 against an order of 100 show a difference of 5 and 5.00 %.
    ''' </summary>
    Private Sub CargarFactura()
        Dim vLstFacturas As New List(Of factura)
        Dim vLstFacLineas As New List(Of factura_linea)
        Dim vLstFacImpuestos As New List(Of factura_impuesto)
        Dim nTotFactura, nDiferencia, nPorcDif As Decimal

        If Cls.Ordencompra.factura_id > 0 Then
            vLstFacturas.Add(Cls.Ordencompra.Factura)
        Else
            If Cls.Ordencompra.lst_OrdencompraLinea.Exists(Function(x) x.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id > 0)) Then
                For Each ocl In Cls.Ordencompra.lst_OrdencompraLinea
                    For Each oclcl In ocl.lst_ordencompra_linea_comprobante_linea.FindAll(Function(x) x.factura_linea_id > 0).ToList
                        ' The identity check (Is) stops one invoice object being added twice when
                        ' several order lines link to lines of the same invoice. Two distinct
                        ' objects for one invoice would both be added.
                        If Not vLstFacturas.Exists(Function(x) x Is oclcl.Factura_linea.Factura) Then
                            vLstFacturas.Add(oclcl.Factura_linea.Factura)
                        End If
                    Next
                Next
            End If
        End If
        For Each fac In vLstFacturas
            With fac
                ' Each invoice total is rounded to 2 decimals before summing. Invoices with id 0
                ' add nothing to the total but still contribute taxes and lines.
                If .id > 0 Then nTotFactura += Math.Round(.v_TotalFactura, 2)
                If .lst_FacturaImpuesto.Count > 0 Then
                    vLstFacImpuestos.AddRange(.lst_FacturaImpuesto)
                End If

            End With
            vLstFacLineas.AddRange(fac.lst_FacturaLinea)
        Next
        nDiferencia = nTotFactura - Cls.Ordencompra.v_total
        ' Stays at zero when the order total is zero.
        If Cls.Ordencompra.v_total <> 0 Then nPorcDif = System.Math.Round(nDiferencia * 100 / Cls.Ordencompra.v_total, 2)

        ' Each column appears only when some pooled line has an expense type or service, or an
        ' entity, respectively.
        colFacLinGasto.Visible = vLstFacLineas.Exists(Function(x) x.gasto_tipo_id > 0 Or x.servicio_id > 0)
        colFacLinEntidad.Visible = vLstFacLineas.Exists(Function(x) x.entidad_id > 0)

        ' A single invoice shows its own details. Several show dashes for date, due date and
        ' observation, with only the summed total. With no invoices the labels are left as they
        ' were.
        If vLstFacturas.Count = 1 Then
            With vLstFacturas.First
                lblPagado.Visible = .vPagadaProv
                lblGasto.Text = "Factura " + .tipo + " " + .nro_factura
                lblGFecha.Text = .fecha.ToShortDateString
                ' A due date of 1900-01-01 midnight is treated as none. The label then falls back
                ' to the first payment detail's vencimiento, or stays blank when there is no
                ' payment detail.
                If (.vencimiento) <> "1900-01-01 00:00:00" Then
                    lblGVencimiento.Text = .vencimiento.ToShortDateString
                Else
                    If .lst_PagoDetalle.Count > 0 Then
                        lblGVencimiento.Text = .lst_PagoDetalle.First.vencimiento
                    Else
                        lblGVencimiento.Text = ""
                    End If
                End If
                lblGTitDescripcion.Text = "Observación:"
                lblGDescripcion.Text = .observacion
                lblGTotal.Text = nTotFactura
                lblGDiferencia.Text = "Diferencia: ($" + nDiferencia.ToString + " | Porcentaje % " + nPorcDif.ToString + ")"
            End With
        ElseIf vLstFacturas.Count > 1 Then
            lblPagado.Visible = False
            lblGasto.Text = "Factura"
            lblGFecha.Text = "-"
            lblGVencimiento.Text = "-"
            lblGTitDescripcion.Text = "Observación:"
            lblGDescripcion.Text = "-"
            lblGTotal.Text = nTotFactura
            lblGDiferencia.Text = "Diferencia: ($" + nDiferencia.ToString + " | Porcentaje % " + nPorcDif.ToString + ")"
        Else
            'sin factura 
        End If

        If vLstFacImpuestos.Any Then
            bgsImpuestos.DataSource = vLstFacImpuestos
            tabImpuesto.Text = "Impuestos"
        Else
            bgsImpuestos.DataSource = Nothing
            tabImpuesto.Text = "---------"
        End If
        bgsImpuestos.ResetBindings(False)

        If vLstFacLineas.Any Then
            ' Lines are projected into anonymous rows for display, and the fl member carries the
            ' original line so dgvGastoCompraLinea_DataBindingComplete can group the rows by
            ' invoice number. Sucursal falls back to the invoice's branch when the line has none
            ' (sucursal_id = 0).
            bgsGastoLinea.DataSource = vLstFacLineas.Select(Function(fl) New With {.id = fl.id,
                    .Cantidad = fl.cantidad,
                    .Gasto_Servicio = fl.descripcion,
                    .Fecha_Factura = fl.Factura.fecha,
                    .Nro_Factura = fl.Factura.nro_factura,
                    .Precio_Unitario = fl.Moneda.simbolo & Math.Round(fl.precio, 2),
                    .iva = fl.iva,
                    .Gasto = fl.Gasto_tipo.descripcion,
                    .Sucursal = If(fl.sucursal_id > 0, fl.Sucursal.nombre, fl.Factura.Sucursal.nombre),
                    .Total_Sin_Iva = fl.v_Subtotal,
                    .Vencimiento = fl.vencimiento,
                    .Entidad = fl.vEntidad,
                    .GastoOservicio = fl.vGastoOServicio,
                    .fl = fl
                    }).ToList
            tabGLinea.Text = "Detalles Gasto"
            tabGLineaImpuesto.SelectedTab = tabGLinea
        Else
            bgsGastoLinea.DataSource = Nothing
            tabGLinea.Text = "---------"
        End If
        bgsGastoLinea.ResetBindings(False)

        'Remitos reflejados en la factura
        dgvRemitoLinea.DataSource = Nothing
        ' On the invoice path the remito grid is unbound and its tab marked empty, so remito lines
        ' never show alongside invoice lines.
        tabRemitoLinea.Text = "---------"

    End Sub

#End Region


End Class
