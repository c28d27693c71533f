' A period-based reporting form that loads purchase vouchers and rates, sales vouchers and rates,
' or IIBB perceptions and withholdings through the shared Cls object, binds the resulting lists to
' grids and exports a file for the chosen month. Which data is loaded or exported depends on the
' selected tab. The point-of-sale filter is kept in PtosVta by the checked-changed handler. The
' perception or withholding filter is a checked dropdown built in code, refilled whenever the tab
' or province changes. Selecting a perception or withholding tab must happen before searching on
' it, because that is what fills and checks the dropdown the search reads.
Imports modEntities
Imports modEstilos
Imports modFunciones

Public Class FrmRegInfCompVentas

    ''' <summary>
    ''' Holds the loaded lists that the grids bind to and that the remove buttons edit; most export
    ''' calls receive only the period, so they work from whatever this object last loaded or had
    ''' removed.
    ''' </summary>
    Private Cls As New ClsDisRegInfCompVtas
    ''' <summary>
    ''' Rebuilt from the checked items on every check change, and the same list instance is handed
    ''' to the sales and IIBB loaders; it is empty when no point of sale is checked.
    ''' </summary>
    Private PtosVta As New List(Of Integer)
    ''' <summary>
    ''' Created in code rather than on the designer surface; each reload copies its position and
    ''' size from cbxPercepcionesRetenciones and places it in spcPercRet.Panel1.
    ''' </summary>
    Private cbxRadPercepcionesRetenciones As New Telerik.WinControls.UI.RadCheckedDropDownList


    Private Sub FrmRegInfCompVentas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        dgvComprobantesCompras.AutoGenerateColumns = False
        dgvAlicuotasCompras.AutoGenerateColumns = False
        dgvComprobantesVentas.AutoGenerateColumns = False
        dgvAlicuotaVentas.AutoGenerateColumns = False
        ' Index 1 is the default credit option, and the index itself is what CargarCompras
        ' receives.
        cbxCredFisComp.SelectedIndex = 1
        cargarPtoVta()
        chklistPtosVta.Text = "Selecc. Pto Vta"
        ' The filter panel stays collapsed until a perception or withholding tab is selected.
        spcPercRet.Panel1Collapsed = True
        ' Without the agent flag both IIBB tabs are removed, so their branches in the search and
        ' export handlers can never be reached.
        If Not cfg_Configuracion.Param_ES_AGENTE_DE_PERCEPCION Then
            tabPrincipal.TabPages.Remove(tabPercepcionesIIBB)
            tabPrincipal.TabPages.Remove(tabRetencionesIIBB)
        End If
    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        ' Both purchase tabs load vouchers and rates together, so moving between them needs no new
        ' search; the sales tabs behave the same way.
        If tabPrincipal.SelectedTab Is tabCbteCompras OrElse tabPrincipal.SelectedTab Is tabAlicuotaCompras Then
            Cls.CargarCompras(dtpPeriodo.Value, cbxCredFisComp.SelectedIndex)
            dgvComprobantesCompras.DataSource = Cls.lstAfipCompra
            dgvAlicuotasCompras.DataSource = Cls.lstAfipAlicuotaCompra
        ElseIf tabPrincipal.SelectedTab Is tabCbteVta OrElse tabPrincipal.SelectedTab Is tabAlicuotaVta Then
            Cls.CargarVenta(dtpPeriodo.Value, PtosVta)
            dgvComprobantesVentas.DataSource = Cls.lstFacturaVenta
            dgvAlicuotaVentas.DataSource = Cls.lstAlicuotaVenta
        ElseIf tabPrincipal.SelectedTab Is tabPercepcionesIIBB Then
            BuscarPercepcionesIIBB()
        ElseIf tabPrincipal.SelectedTab Is tabRetencionesIIBB Then
            BuscarRetencionesIIBB()
        End If
        ' The button is enabled only when the grid of the current tab holds rows.
        btnExportar.Enabled = (tabPrincipal.SelectedTab Is tabCbteCompras AndAlso dgvComprobantesCompras.RowCount <> 0) OrElse
            (tabPrincipal.SelectedTab Is tabAlicuotaCompras AndAlso dgvAlicuotasCompras.RowCount <> 0) OrElse
            ((tabPrincipal.SelectedTab Is tabCbteVta OrElse tabPrincipal.SelectedTab Is tabAlicuotaVta) AndAlso dgvComprobantesVentas.RowCount <> 0) OrElse
            (tabPrincipal.SelectedTab Is tabPercepcionesIIBB AndAlso dgvPercepcionesIIBB.RowCount <> 0) OrElse
            (tabPrincipal.SelectedTab Is tabRetencionesIIBB AndAlso dgvRetencionesIIBB.RowCount <> 0)
    End Sub

    Private Sub btnExportar_Click(sender As Object, e As EventArgs) Handles btnExportar.Click
        ' The period is formatted as two-digit month, dash, four-digit year; for month 3 the text
        ' starts with "03-".
        Dim periodo As String = dtpPeriodo.Value.ToString("MM-yyyy")
        Try
            ' Only the selected tab page reports Visible as True, so the first matching branch is
            ' the current tab; the IIBB branches also compare SelectedTab directly.
            If tabCbteCompras.Visible Then
                ' Purchase vouchers are the only export that also receives its grid.
                Cls.GenerarArchivoCompras(periodo, dgvComprobantesCompras)
            ElseIf tabAlicuotaCompras.Visible Then
                Cls.GenerarArchivoAlicuotaCompras(periodo)
            ElseIf tabCbteVta.Visible Then
                Cls.GenerarComprobantesVenta(periodo)
            ElseIf tabAlicuotaVta.Visible Then
                Cls.GenerarAlicuotasVenta(periodo)
            ElseIf tabPercepcionesIIBB.Visible AndAlso tabPrincipal.SelectedTab Is tabPercepcionesIIBB Then
                Cls.GenerarArchivoPercepcionesIIBB(periodo)
            ElseIf tabRetencionesIIBB.Visible AndAlso tabPrincipal.SelectedTab Is tabRetencionesIIBB Then
                Cls.GenerarArchivoRetencionesIIBB(periodo)
            End If

            MessageBox.Show("Archivo Generado con Exito!", "Archivo Generado", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show("Error al Generar el Archivo" & vbCrLf & ex.Message, "Error al Generar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Every tab-specific filter is hidden first and only the current tab's filter is shown again,
    ''' so none stays visible from a previous tab.
    ''' </summary>
    Private Sub tabPrincipal_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabPrincipal.SelectedIndexChanged
        chklistPtosVta.Visible = False
        cbxCredFisComp.Visible = False
        spcPercRet.Panel1Collapsed = True
        Select Case tabPrincipal.SelectedTab.Name
            Case tabCbteCompras.Name
                cbxCredFisComp.Visible = True
                btnExportar.Enabled = (dgvComprobantesCompras.Rows.Count <> 0)
            Case tabAlicuotaCompras.Name
                cbxCredFisComp.Visible = True
                btnExportar.Enabled = (dgvAlicuotasCompras.Rows.Count <> 0)
            Case tabCbteVta.Name
                ' Both sales tabs test the voucher grid, matching the rule used after a search.
                btnExportar.Enabled = (dgvComprobantesVentas.Rows.Count <> 0)
                chklistPtosVta.Visible = True
                chklistPtosVta.Enabled = True
            Case tabAlicuotaVta.Name
                btnExportar.Enabled = (dgvComprobantesVentas.Rows.Count <> 0)
                chklistPtosVta.Visible = True
                chklistPtosVta.Enabled = True
            Case tabPercepcionesIIBB.Name
                ' Provinces are loaded before the dropdown because cargarPercepcionOrRetencion
                ' reads the selected province id to filter its items.
                cargarProvincias()
                cargarPercepcionOrRetencion(tabPercepcionesIIBB)
                lblPercepcionRetencion.Text = "Percepción"
                spcPercRet.Panel1Collapsed = False
                chklistPtosVta.Visible = True
                chklistPtosVta.Enabled = True
            Case tabRetencionesIIBB.Name
                cargarProvincias()
                cargarPercepcionOrRetencion(tabRetencionesIIBB)
                lblPercepcionRetencion.Text = "Retención"
                spcPercRet.Panel1Collapsed = False
                chklistPtosVta.Visible = True
                chklistPtosVta.Enabled = True
        End Select
    End Sub

    Private Sub BuscarPercepcionesIIBB()
        ' The error mark is cleared first so a warning from an earlier empty search does not stay
        ' once items are checked.
        errPercRet.SetError(cbxRadPercepcionesRetenciones, "")
        ' The selected list is built once for this test and built again for the load call.
        If lstPercepcionesSelecionadas().Any Then
            Cls.CargarPercepcionesIIBB(dtpPeriodo.Value, PtosVta, lstPercepcionesSelecionadas)
            dgvPercepcionesIIBB.DataSource = Cls.lstPercepcionesIIBB
        Else
            errPercRet.SetError(cbxRadPercepcionesRetenciones, "Indique una percepción")
        End If
    End Sub

    Private Sub BuscarRetencionesIIBB()
        errPercRet.SetError(cbxRadPercepcionesRetenciones, "")
        If lstRetencionesSelecionadas.Any Then
            Cls.CargarRetencionesIIBB(dtpPeriodo.Value, PtosVta, lstRetencionesSelecionadas)
            dgvRetencionesIIBB.DataSource = Cls.lstRetencionesIIBB
        Else
            errPercRet.SetError(cbxRadPercepcionesRetenciones, "Indique una retención")
        End If
    End Sub

    Private Sub cargarPtoVta()
        ' Clearing the source first makes the control drop its previous items before the new list
        ' is bound.
        chklistPtosVta.DataSource = Nothing


        ' Only points of sale marked conciliado and belonging to a branch of the session company
        ' are offered.
        Dim lstCombo = ClsEnumerados.Instancia.lstPtoVta.Where(Function(p) p.conciliado).ToList
        With chklistPtosVta
            Dim lstMisPtoVta = ClsVariablesSesion.Instancia.Empresa.lstSucursal
            .DataSource = lstCombo.Where(Function(pv) lstMisPtoVta.Exists(Function(x) x.id = pv.sucursal_id)).ToList()
            .DisplayMember = "descripcion"
            .ValueMember = "id"
            .CheckedDropDownListElement.CheckAllItem.Text = "Selecc. Todas"
            .AutoCompleteMode = AutoCompleteMode.Suggest
            chklistPtosVta.DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(chklistPtosVta.DropDownListElement)
            chklistPtosVta.DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains
        End With

    End Sub

    Private Sub cargarProvincias()
        lblProvincia.Visible = True
        cbxProvincia.Visible = True
        With cbxProvincia
            .DisplayMember = "nombre"
            .ValueMember = "id"
            ' Provinces are limited to the country of the province of the session branch's
            ' locality.
            .DataSource = ClsEnumerados.Instancia.Provincias.Where(Function(p) p.pais_id = ClsVariablesSesion.Instancia.Sucursal.Localidad.Provincia.pais_id).ToList()
        End With
    End Sub

    ''' <summary>
    ''' Reused for every reload; only its id is set, and the filter lambdas below read that id.
    ''' </summary>
    Dim ProvinciaIIBB As New provincia

    Private Sub cargarPercepcionOrRetencion(ByRef tab As TabPage)
        ' Copied before the dropdown is refilled, so the lists below are filtered by whatever
        ' province is selected at this moment.
        ProvinciaIIBB.id = cbxProvincia.SelectedValue

        With cbxRadPercepcionesRetenciones
            ' The source is cleared before DisplayMember and the new list change, so the old items
            ' are not shown under the new member names.
            .DataSource = Nothing
            .FormattingEnabled = True
            .Location = cbxPercepcionesRetenciones.Location
            .Name = "cbxRadPercepcionesRetenciones"
            .Height = cbxPercepcionesRetenciones.Height
            .Width = cbxPercepcionesRetenciones.Width
            .Anchor = cbxPercepcionesRetenciones.Anchor
            .DropDownSizingMode = Telerik.WinControls.UI.SizingMode.UpDownAndRightBottom
            .ShowCheckAllItems = True
            .AutoCompleteMode = AutoCompleteMode.Suggest
            cbxRadPercepcionesRetenciones.DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(cbxRadPercepcionesRetenciones.DropDownListElement)
            cbxRadPercepcionesRetenciones.DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains

            cbxRadPercepcionesRetenciones.DropDownListElement.DropDownHeight = 90

            .CheckedDropDownListElement.CheckAllItem.Text = "Seleccionar Todas"
            .Visible = True
            .Enabled = True
            .ValueMember = "id"
            ' Percepciones list by their tax-item description and withholdings by name, both keyed
            ' by id and filtered to the selected province.
            If tab Is tabPercepcionesIIBB Then
                .DisplayMember = "vDescripcionImpuestoRubro"
                .DataSource = ClsEnumerados.Instancia.lstPercepciones.Where(Function(p) p.provincia_id = ProvinciaIIBB.id).Select(Function(p) p).ToList()
            ElseIf tab Is tabRetencionesIIBB Then
                .DisplayMember = "nombre"
                .DataSource = ClsEnumerados.Instancia.lstRetencion.Where(Function(r) r.provincia_id = ProvinciaIIBB.id).Select(Function(r) r).ToList()
            End If
        End With
        spcPercRet.Panel1.Controls.Add(cbxRadPercepcionesRetenciones)

        FuncUtiles.cbxAjustaAnchoLista(cbxRadPercepcionesRetenciones)

        ' All items start checked, so a search with no further choice covers every perception or
        ' withholding of the province; any earlier selection is lost on each reload.
        SeleccionarTodos(cbxRadPercepcionesRetenciones)
    End Sub

    Private Sub chklistPtosVta_ItemCheckedChanged(sender As Object, e As Telerik.WinControls.UI.RadCheckedListDataItemEventArgs) Handles chklistPtosVta.ItemCheckedChanged
        ' The list is rebuilt from CheckedItems rather than changed one item at a time, so it
        ' never holds duplicates and always matches the checks.
        PtosVta.Clear()
        For Each checkeditem As Telerik.WinControls.UI.RadCheckedListDataItem In chklistPtosVta.CheckedItems
            PtosVta.Add(DirectCast(checkeditem.DataBoundItem, pto_vta).id)
        Next
    End Sub


    Private Sub SeleccionarTodos(ByRef comboBoxRad As Telerik.WinControls.UI.RadCheckedDropDownList)
        For fila As Integer = 0 To comboBoxRad.Items.Count - 1
            comboBoxRad.Items(fila).Checked = True
        Next
    End Sub


    ''' <summary>
    ''' Each checked item's value is looked up by id in the global perception list; values without a
    ''' match are skipped, and nothing checked gives an empty list.
    ''' </summary>
    Private Function lstPercepcionesSelecionadas() As List(Of percepcion)
        Dim lstPercepcionesSeleccionadas As New List(Of percepcion)
        For Each checkeditem As Telerik.WinControls.UI.RadCheckedListDataItem In cbxRadPercepcionesRetenciones.CheckedItems
            Dim percepcionSeleccionada As percepcion = ClsEnumerados.Instancia.lstPercepciones.Find(Function(x) x.id = checkeditem.Value)
            If percepcionSeleccionada IsNot Nothing Then
                lstPercepcionesSeleccionadas.Add(percepcionSeleccionada)
            End If
        Next
        Return lstPercepcionesSeleccionadas
    End Function

    ''' <summary>
    ''' Same lookup as for perceptions, against the global withholding list.
    ''' </summary>
    Private Function lstRetencionesSelecionadas() As List(Of retencion)
        Dim lstRetencionesSeleccionadas As New List(Of retencion)
        For Each checkeditem As Telerik.WinControls.UI.RadCheckedListDataItem In cbxRadPercepcionesRetenciones.CheckedItems
            Dim retencionSeleccionada As retencion = ClsEnumerados.Instancia.lstRetencion.Find(Function(x) x.id = checkeditem.Value)
            If retencionSeleccionada IsNot Nothing Then
                lstRetencionesSeleccionadas.Add(retencionSeleccionada)
            End If
        Next
        Return lstRetencionesSeleccionadas
    End Function

    Private Sub dgvRetencionesIIBB_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvRetencionesIIBB.DataBindingComplete
        ' The observations column is shown only when some row has non-empty observations. Each
        ' cell with non-blank text also shows that text as an error mark and tooltip. Blank cells
        ' are cleared, so a rebind leaves no old marks. A value made only of spaces shows the
        ' column but no mark.
        If dgvRetencionesIIBB.Rows.Count > 0 Then
            Dim tieneObs As Boolean = Cls.lstRetencionesIIBB.Exists(Function(x) Not String.IsNullOrEmpty(x.observaciones))
            colObsRetencion.Visible = tieneObs
            For Each renglon As DataGridViewRow In dgvRetencionesIIBB.Rows
                If Not String.IsNullOrWhiteSpace(renglon.Cells(colObsRetencion.Index).Value) Then
                    renglon.Cells(colObsRetencion.Index).ErrorText = String.Format("{0}", renglon.Cells(colObsRetencion.Index).Value)
                Else
                    renglon.Cells(colObsRetencion.Index).ErrorText = ""
                End If
            Next
        End If
    End Sub

    Private Sub dgvPercepcionesIIBB_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvPercepcionesIIBB.DataBindingComplete
        ' Same observation display as the withholding grid, applied to perceptions.
        If dgvPercepcionesIIBB.Rows.Count > 0 Then
            Dim tieneObs As Boolean = Cls.lstPercepcionesIIBB.Exists(Function(x) Not String.IsNullOrEmpty(x.observaciones))
            colObsPercepcion.Visible = tieneObs
            For Each renglon As DataGridViewRow In dgvPercepcionesIIBB.Rows
                If Not String.IsNullOrWhiteSpace(renglon.Cells(colObsPercepcion.Index).Value) Then
                    renglon.Cells(colObsPercepcion.Index).ErrorText = String.Format("{0}", renglon.Cells(colObsPercepcion.Index).Value)
                Else
                    renglon.Cells(colObsPercepcion.Index).ErrorText = ""
                End If
            Next
        End If
    End Sub

    Private Sub btnQuitarPercepcion_Click(sender As Object, e As EventArgs) Handles btnQuitarPercepcion.Click
        ' Each selected row removes the first list entry with that row's invoice id, so
        ' Cls.lstPercepcionesIIBB, which the export reads, loses those rows too.
        If dgvPercepcionesIIBB.RowCount <> 0 AndAlso dgvPercepcionesIIBB.SelectedRows.Count > 0 Then
            For Each fila As DataGridViewRow In dgvPercepcionesIIBB.SelectedRows
                Dim percepcionQuitar As ClsDisRegInfCompVtas.PercepcionIIBB = Cls.lstPercepcionesIIBB.Find(Function(x) x.factura_id = fila.Cells(colFacturaIdPerc.Index).Value)
                If percepcionQuitar IsNot Nothing Then
                    Cls.lstPercepcionesIIBB.Remove(percepcionQuitar)
                End If
            Next
            ' A new list instance is bound so the grid rebinds to the changed contents; this also
            ' runs DataBindingComplete again and refreshes the observation marks.
            dgvPercepcionesIIBB.DataSource = Cls.lstPercepcionesIIBB.ToList
        End If
    End Sub

    Private Sub btnQuitarRetencion_Click(sender As Object, e As EventArgs) Handles btnQuitarRetencion.Click
        If dgvRetencionesIIBB.RowCount <> 0 AndAlso dgvRetencionesIIBB.SelectedRows IsNot Nothing AndAlso dgvRetencionesIIBB.SelectedRows.Count > 0 Then
            For Each fila As DataGridViewRow In dgvRetencionesIIBB.SelectedRows
                ' Withholdings are matched by payment order id, and the first match is removed for
                ' each selected row.
                Dim retencionIIBBQuitar As ClsDisRegInfCompVtas.RetencionIIBB = Cls.lstRetencionesIIBB.Find(Function(x) x.orden_pago_id = fila.Cells(colOrdenPagoIdRet.Index).Value)
                If retencionIIBBQuitar IsNot Nothing Then
                    Cls.lstRetencionesIIBB.Remove(retencionIIBBQuitar)
                End If
            Next
            dgvRetencionesIIBB.DataSource = Cls.lstRetencionesIIBB.ToList
        End If
    End Sub

    Private Sub cmsPercepciones_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsPercepciones.Opening
        ' The remove item can only be used when the grid has rows.
        btnQuitarPercepcion.Enabled = dgvPercepcionesIIBB.Rows.Count > 0
    End Sub

    Private Sub cmsRetenciones_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsRetenciones.Opening
        btnQuitarRetencion.Enabled = dgvRetencionesIIBB.Rows.Count > 0
    End Sub

    Private Sub cbxProvincia_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxProvincia.SelectedValueChanged
        ' A null value, which can occur while the province source is being replaced, is ignored.
        ' Otherwise the dropdown for the current tab is rebuilt so its items match the new
        ' province.
        If cbxProvincia.SelectedValue IsNot Nothing Then
            Select Case tabPrincipal.SelectedTab.Name
                Case tabPercepcionesIIBB.Name
                    cargarPercepcionOrRetencion(tabPercepcionesIIBB)
                Case tabRetencionesIIBB.Name
                    cargarPercepcionOrRetencion(tabRetencionesIIBB)
            End Select
        End If
    End Sub
End Class
