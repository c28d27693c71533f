' Loads tax records for the month in dtpPeriodo and has Cls write them to files. Each tab has its
' own grid, bound to a list held by Cls. Search picks a loader on Cls by the selected tab, then
' binds the lists that loader filled. Export asks Cls to generate the file for the tab in view, so
' Search should run first. Checked points of sale are kept in PtosVta and passed to the sales and
' IIBB loaders. On the IIBB tabs, the province combo rebuilds a checked dropdown of perceptions or
' retentions, and the removal menus delete records from Cls's lists.
Imports System.ComponentModel
Imports modEstilos
Imports modEntities
Imports modFunciones

Public Class FrmRegInfCompVentas

    ''' <summary>
    ''' One instance for the whole form life: its lists hold what Search loaded, and the export and
    ''' remove handlers read or edit those same lists.
    ''' </summary>
    Dim Cls As New ClsDisRegInfCompVtas
    ''' <summary>
    ''' Ids of the checked points of sale, rebuilt on each check change; stays empty until the user
    ''' checks one and is passed to the loaders as it is.
    ''' </summary>
    Dim PtosVta As New List(Of Integer)
    ''' <summary>
    ''' Built in code rather than placed on the form: cargarPercepcionOrRetencion copies size and
    ''' place from cbxPercepcionesRetenciones and adds it to spcPercRet.Panel1, and errPercRet
    ''' attaches its messages to it.
    ''' </summary>
    Private cbxRadPercepcionesRetenciones As New Telerik.WinControls.UI.RadCheckedDropDownList

    Private Sub FrmRegInfCompVentas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        ' With automatic columns off, binding the Cls lists shows only the columns set up on the
        ' grids.
        dgvComprobantesCompras.AutoGenerateColumns = False
        dgvAlicuotasCompras.AutoGenerateColumns = False

        dgvComprobantesVentas.AutoGenerateColumns = False
        dgvAlicuotaVentas.AutoGenerateColumns = False

        ' SelectedIndex is passed unchanged to CargarCompras, so the order of the items in this
        ' combo is part of that call's meaning.
        cbxCredFisComp.SelectedIndex = 1

        Me.cargarPtoVta()
        Me.chklistPtosVta.Text = "Selecc. Pto Vta"

        ' The panel with the province and perception/retention pickers stays hidden until an IIBB
        ' tab is selected.
        spcPercRet.Panel1Collapsed = True

        Dim EsAgenteDePercepcion As Boolean = modEntities.cfg_Configuracion.Param_ES_AGENTE_DE_PERCEPCION

        If EsAgenteDePercepcion = True Then
            'No remuevo las pestañas de Percepcion y Retenciones
        Else

            ' Once removed, the IIBB tabs can never be selected, so the IIBB branches in Search,
            ' Export and the tab change handler are unreachable in this case.
            tabPrincipal.TabPages.Remove(tabPercepcionesIIBB)
            tabPrincipal.TabPages.Remove(tabRetencionesIIBB)
        End If

    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        If Me.tabPrincipal.SelectedTab Is tabCbteCompras OrElse tabPrincipal.SelectedTab Is tabAlicuotaCompras Then
            ' A purchase tab and its aliquot tab share one load, so both grids are rebound
            ' together; the sales pair below works the same way.
            Cls.CargarCompras(dtpPeriodo.Value, Me.cbxCredFisComp.SelectedIndex)
            dgvComprobantesCompras.DataSource = Cls.lstAfipCompra
            dgvAlicuotasCompras.DataSource = Cls.lstAfipAlicuotaCompra
        ElseIf Me.tabPrincipal.SelectedTab Is tabCbteVta OrElse tabPrincipal.SelectedTab Is tabAlicuotaVta Then
            Cls.CargarVenta(dtpPeriodo.Value, PtosVta)

            dgvComprobantesVentas.DataSource = Cls.lstFacturaVenta
            dgvAlicuotaVentas.DataSource = Cls.lstAlicuotaVenta
        ElseIf Me.tabPrincipal.SelectedTab Is tabPercepcionesIIBB Then
            BuscarPercepcionesIIBB()
        ElseIf Me.tabPrincipal.SelectedTab Is tabRetencionesIIBB Then
            BuscarRetencionesIIBB()
        End If

        ' The button is enabled only when the grid of the current tab holds rows.
        Me.btnExportar.Enabled = (Me.tabPrincipal.SelectedTab Is tabCbteCompras AndAlso dgvComprobantesCompras.RowCount <> 0) OrElse
            (Me.tabPrincipal.SelectedTab Is tabAlicuotaCompras AndAlso dgvAlicuotasCompras.RowCount <> 0) OrElse
            ((Me.tabPrincipal.SelectedTab Is tabCbteVta OrElse Me.tabPrincipal.SelectedTab Is tabAlicuotaVta) AndAlso dgvComprobantesVentas.RowCount <> 0) OrElse
            (Me.tabPrincipal.SelectedTab Is tabPercepcionesIIBB AndAlso dgvPercepcionesIIBB.RowCount <> 0) OrElse
            (Me.tabPrincipal.SelectedTab Is tabRetencionesIIBB AndAlso dgvRetencionesIIBB.RowCount <> 0)

    End Sub

    Private Sub btnExportar_Click(sender As Object, e As EventArgs) Handles btnExportar.Click
        ' Two-digit month, dash, four-digit year; for example, month 3 gives "03-" followed by the
        ' year.
        Dim fecha As String = Me.dtpPeriodo.Value.ToString("MM-yyyy")
        Try
            ' Only the page on display reports Visible as True, so this chain picks the tab in
            ' view; the IIBB branches also check SelectedTab.
            If tabCbteCompras.Visible = True Then
                Cls.GenerarArchivoCompras(fecha, dgvComprobantesCompras)
            ElseIf tabAlicuotaCompras.Visible Then
                Cls.GenerarArchivoAlicuotaCompras(fecha)
            ElseIf tabCbteVta.Visible Then
                Cls.GenerarComprobantesVenta(fecha)
            ElseIf tabAlicuotaVta.Visible Then
                Cls.GenerarAlicuotasVenta(fecha)
            ElseIf tabPercepcionesIIBB.Visible AndAlso Me.tabPrincipal.SelectedTab Is tabPercepcionesIIBB Then
                Cls.GenerarArchivoPercepcionesIIBB(fecha)
            ElseIf tabRetencionesIIBB.Visible AndAlso Me.tabPrincipal.SelectedTab Is tabRetencionesIIBB Then
                Cls.GenerarArchivoRetencionesIIBB(fecha)
            End If

            ' Shown after the If chain even when no branch matched.
            MessageBox.Show("Archivo Generado con Exito!", "Archivo Generado", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Error al Generar el Archivo" & vbNewLine & ex.Message, "Error al Generar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub


    Private Sub tabPrincipal_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabPrincipal.SelectedIndexChanged
        ' Every tab-specific control is reset first, so each Case only has to turn on what its own
        ' tab uses.
        chklistPtosVta.Visible = False
        cbxCredFisComp.Visible = False
        spcPercRet.Panel1Collapsed = True

        Select Case tabPrincipal.SelectedTab.Name
            Case Me.tabCbteCompras.Name
                cbxCredFisComp.Visible = True
                btnExportar.Enabled = dgvComprobantesCompras.Rows.Count <> 0
            Case Me.tabAlicuotaCompras.Name
                cbxCredFisComp.Visible = True
                btnExportar.Enabled = dgvAlicuotasCompras.Rows.Count <> 0
            Case Me.tabCbteVta.Name
                ' Both sales tabs gate export on dgvComprobantesVentas alone, matching the rule
                ' used after Search.
                btnExportar.Enabled = dgvComprobantesVentas.Rows.Count <> 0
                chklistPtosVta.Visible = True
                chklistPtosVta.Enabled = True
            Case Me.tabAlicuotaVta.Name
                btnExportar.Enabled = dgvComprobantesVentas.Rows.Count <> 0
                chklistPtosVta.Visible = True
                chklistPtosVta.Enabled = True
            Case Me.tabPercepcionesIIBB.Name
                ' Binding the province list can raise cbxProvincia_SelectedValueChanged, which
                ' rebuilds the dropdown as well; the next call then rebuilds it for whatever
                ' province ended up selected.
                cargarProvincias()
                cargarPercepcionOrRetencion(Me.tabPercepcionesIIBB)

                Me.lblPercepcionRetencion.Text = "Percepción"
                spcPercRet.Panel1Collapsed = False

                Me.chklistPtosVta.Visible = True
                Me.chklistPtosVta.Enabled = True

            Case Me.tabRetencionesIIBB.Name
                cargarProvincias()
                cargarPercepcionOrRetencion(Me.tabRetencionesIIBB)

                Me.lblPercepcionRetencion.Text = "Retención"
                spcPercRet.Panel1Collapsed = False

                Me.chklistPtosVta.Visible = True
                Me.chklistPtosVta.Enabled = True
        End Select

    End Sub

    Private Sub BuscarPercepcionesIIBB()
        ' Clears the previous message before validating, so a successful search leaves no stale
        ' error icon.
        errPercRet.SetError(Me.cbxRadPercepcionesRetenciones, "")
        ' Calling this function rebuilds the list from the checked items, and calls it again to
        ' pass them on; with nothing checked, no load happens and the grid keeps its old data.
        If lstPercepcionesSelecionadas.Any Then
            Cls.CargarPercepcionesIIBB(dtpPeriodo.Value, PtosVta, Me.lstPercepcionesSelecionadas)
            Me.dgvPercepcionesIIBB.DataSource = Cls.lstPercepcionesIIBB
        Else
            errPercRet.SetError(Me.cbxRadPercepcionesRetenciones, "Indique una percepción")
        End If


    End Sub

    Private Sub BuscarRetencionesIIBB()
        errPercRet.SetError(Me.cbxRadPercepcionesRetenciones, "")

        If Me.lstRetencionesSelecionadas.Any Then
            Cls.CargarRetencionesIIBB(dtpPeriodo.Value, PtosVta, lstRetencionesSelecionadas)
            Me.dgvRetencionesIIBB.DataSource = Cls.lstRetencionesIIBB
        Else
            errPercRet.SetError(Me.cbxRadPercepcionesRetenciones, "Indique una retención")
        End If

    End Sub

    Private Sub cargarPtoVta()
        With Me.chklistPtosVta
            .DataSource = Nothing
            ' Only points of sale flagged conciliado that belong to a branch of the session's
            ' company are offered.
            Dim CanalesConcilia = (From p In modEntities.ClsEnumerados.Instancia.lstPtoVta Where p.conciliado = True).ToList
            Dim Sucursales = ClsVariablesSesion.Instancia.Empresa.lstSucursal
            .DataSource = (From pv In CanalesConcilia Where
                           Sucursales.Exists(
                               Function(x) x.id = pv.sucursal_id)).ToList
            .DisplayMember = "descripcion"
            .ValueMember = "id"
            .CheckedDropDownListElement.CheckAllItem.Text = "Selecc. Todas"

            .AutoCompleteMode = AutoCompleteMode.Suggest

            ' Contains mode lets typed text match anywhere in the description, not only at its
            ' start.
            .DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(Me.chklistPtosVta.DropDownListElement)
            .DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains

        End With
    End Sub

    Private Sub cargarProvincias()
        Me.lblProvincia.Visible = True
        Me.cbxProvincia.Visible = True
        With Me.cbxProvincia
            .DisplayMember = "nombre"
            .ValueMember = "id"
            ' Only provinces in the same country as the session branch's province are listed.
            .DataSource = (From p In ClsEnumerados.Instancia.Provincias
                           Where p.pais_id = ClsVariablesSesion.Instancia.Sucursal.Localidad.Provincia.pais_id).ToList
        End With
    End Sub

    ''' <summary>
    ''' Only its id is used, holding the province whose catalog entries are shown.
    ''' </summary>
    Private ProvinciaIIBB As New modEntities.provincia
    Private Sub cargarPercepcionOrRetencion(ByRef tab As TabPage)
        ' Read before rebuilding, so the dropdown always follows the province currently selected
        ' in cbxProvincia.
        ProvinciaIIBB.id = Me.cbxProvincia.SelectedValue

        With Me.cbxRadPercepcionesRetenciones
            ' Unbinding first keeps the new DisplayMember and list from being applied against the
            ' previous tab's items.
            .DataSource = Nothing
            .FormattingEnabled = True
            .Location = Me.cbxPercepcionesRetenciones.Location
            .Name = "cbxRadPercepcionesRetenciones"
            .Height = Me.cbxPercepcionesRetenciones.Height
            .Width = Me.cbxPercepcionesRetenciones.Width
            .Anchor = Me.cbxPercepcionesRetenciones.Anchor
            .DropDownSizingMode = Telerik.WinControls.UI.SizingMode.UpDownAndRightBottom
            .ShowCheckAllItems = True

            .AutoCompleteMode = AutoCompleteMode.Suggest
            .DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(cbxRadPercepcionesRetenciones.DropDownListElement)
            .DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains

            .DropDownListElement.DropDownHeight = 90
            .CheckedDropDownListElement.CheckAllItem.Text = "Seleccionar Todas"
            .Visible = True
            .Enabled = True

            .ValueMember = "id"

            ' The tab decides both the catalog and the display property; either way, entries are
            ' kept only when their provincia_id equals the selected province.
            If tab Is tabPercepcionesIIBB Then
                .DisplayMember = "vDescripcionImpuestoRubro"
                .DataSource =
                (From p In modEntities.ClsEnumerados.Instancia.lstPercepciones
                 Where p.provincia_id = ProvinciaIIBB.id).Select(Function(p) p).ToList
            ElseIf tab Is tabRetencionesIIBB Then
                .DisplayMember = "nombre"
                .DataSource =
                    (From r In modEntities.ClsEnumerados.Instancia.lstRetencion
                     Where r.provincia_id = ProvinciaIIBB.id).Select(Function(r) r).ToList
            End If

            spcPercRet.Panel1.Controls.Add(Me.cbxRadPercepcionesRetenciones)
            FuncUtiles.cbxAjustaAnchoLista(Me.cbxRadPercepcionesRetenciones)

        End With

        ' Every entry starts checked, so a search covers the whole province unless the user
        ' unchecks some.
        SeleccionarTodos(cbxRadPercepcionesRetenciones)
    End Sub

    Private Sub chklistPtosVta_ItemCheckedChanged(sender As Object,
                                              e As Telerik.WinControls.UI.RadCheckedListDataItemEventArgs) Handles chklistPtosVta.ItemCheckedChanged
        ' Rebuilt from scratch on each event, so PtosVta always mirrors the current checks
        ' whatever order they changed in.
        PtosVta.Clear()
        For Each item In chklistPtosVta.CheckedItems
            PtosVta.Add(CType(item.DataBoundItem, pto_vta).id)
        Next
    End Sub


    Private Sub SeleccionarTodos(ByRef comboBoxRad As Telerik.WinControls.UI.RadCheckedDropDownList)


        ' With no items the loop runs zero times and nothing is checked.
        For index = 0 To comboBoxRad.Items.Count - 1
            comboBoxRad.Items(index).Checked = True
        Next
    End Sub

    ''' <summary>
    ''' Each checked item's Value is an id from ValueMember, mapped back to the catalog entry; ids
    ''' not found are skipped, so the result may be shorter than the checked count.
    ''' </summary>
    Private Function lstPercepcionesSelecionadas() As List(Of modEntities.percepcion)
        Dim lstPercepciones As New List(Of modEntities.percepcion)

        For Each item In cbxRadPercepcionesRetenciones.CheckedItems

            Dim percepcion As modEntities.percepcion = modEntities.ClsEnumerados.Instancia.lstPercepciones.Find(
                Function(x) x.id = item.Value)
            If percepcion IsNot Nothing Then
                lstPercepciones.Add(percepcion)
            End If
        Next
        Return lstPercepciones
    End Function

    ''' <summary>
    ''' Same mapping as the perception version, but against the retention catalog; called while the
    ''' dropdown is bound to retentions.
    ''' </summary>
    Private Function lstRetencionesSelecionadas() As List(Of modEntities.retencion)

        Dim lstRetenciones As New List(Of modEntities.retencion)

        For Each item In cbxRadPercepcionesRetenciones.CheckedItems

            Dim retencion As modEntities.retencion = modEntities.ClsEnumerados.Instancia.lstRetencion.Find(
                Function(x) x.id = item.Value)

            If retencion IsNot Nothing Then
                lstRetenciones.Add(retencion)
            End If

        Next

        Return lstRetenciones

    End Function

    ''' <summary>
    ''' The observations column is shown only when some record has text there; each non-blank cell
    ''' copies that text to ErrorText so the grid marks it, and blank cells are cleared.
    ''' </summary>
    Private Sub dgvRetencionesIIBB_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvRetencionesIIBB.DataBindingComplete
        If dgvRetencionesIIBB.Rows.Count > 0 Then
            Dim ConError As Boolean = Cls.lstRetencionesIIBB.Exists(Function(x) Not String.IsNullOrEmpty(x.observaciones))
            Me.colObsRetencion.Visible = ConError

            For Each Fila As DataGridViewRow In dgvRetencionesIIBB.Rows
                ' Column visibility uses IsNullOrEmpty but marking uses IsNullOrWhiteSpace, so an
                ' observation of only spaces shows the column without marking a cell.
                If Not String.IsNullOrWhiteSpace(Fila.Cells(colObsRetencion.Index).Value) Then
                    Fila.Cells(colObsRetencion.Index).ErrorText = $"{Fila.Cells(colObsRetencion.Index).Value}"
                Else
                    Fila.Cells(colObsRetencion.Index).ErrorText = ""
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same observation handling as the retention grid, using the perception list and column.
    ''' </summary>
    Private Sub dgvPercepcionesIIBB_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvPercepcionesIIBB.DataBindingComplete
        If dgvPercepcionesIIBB.Rows.Count > 0 Then
            Dim ConError As Boolean = Cls.lstPercepcionesIIBB.Exists(Function(x) Not String.IsNullOrEmpty(x.observaciones))
            Me.colObsPercepcion.Visible = ConError
            For Each Fila As DataGridViewRow In dgvPercepcionesIIBB.Rows
                If Not String.IsNullOrWhiteSpace(Fila.Cells(colObsPercepcion.Index).Value) Then
                    Fila.Cells(colObsPercepcion.Index).ErrorText = $"{Fila.Cells(colObsPercepcion.Index).Value}"
                Else
                    Fila.Cells(colObsPercepcion.Index).ErrorText = ""
                End If
            Next
        End If
    End Sub

    Private Sub btnQuitarPercepcion_Click(sender As Object, e As EventArgs) Handles btnQuitarPercepcion.Click
        If dgvPercepcionesIIBB.RowCount = 0 Then Exit Sub
        If dgvPercepcionesIIBB.SelectedRows.Count <= 0 Then Exit Sub

        ' Each selected row is matched by factura_id to the first record with that id, and only
        ' that record is removed; two records sharing one factura_id need two selected rows to
        ' both go.
        For Each fila As DataGridViewRow In dgvPercepcionesIIBB.SelectedRows
            Dim PercepcionIIBB As ClsDisRegInfCompVtas.PercepcionIIBB = Cls.lstPercepcionesIIBB.Find(Function(x) x.factura_id = fila.Cells(Me.colFacturaIdPerc.Index).Value)
            If PercepcionIIBB IsNot Nothing Then
                Cls.lstPercepcionesIIBB.Remove(PercepcionIIBB)
            End If
        Next
        ' A fresh copy is bound so the grid rebinds and drops the removed rows; Cls keeps the
        ' edited list itself.
        Me.dgvPercepcionesIIBB.DataSource = Cls.lstPercepcionesIIBB.ToList
    End Sub

    Private Sub btnQuitarRetencion_Click(sender As Object, e As EventArgs) Handles btnQuitarRetencion.Click
        If dgvRetencionesIIBB.RowCount = 0 Then Exit Sub
        If dgvRetencionesIIBB.SelectedRows Is Nothing Then Exit Sub
        If dgvRetencionesIIBB.SelectedRows.Count <= 0 Then Exit Sub

        For Each fila As DataGridViewRow In dgvRetencionesIIBB.SelectedRows
            ' Matched by orden_pago_id, first match only, as in the perception removal.
            Dim RetencionIIBB As ClsDisRegInfCompVtas.RetencionIIBB = Cls.lstRetencionesIIBB.Find(Function(x) x.orden_pago_id = fila.Cells(Me.colOrdenPagoIdRet.Index).Value)
            If RetencionIIBB IsNot Nothing Then
                Cls.lstRetencionesIIBB.Remove(RetencionIIBB)
            End If
        Next
        Me.dgvRetencionesIIBB.DataSource = Cls.lstRetencionesIIBB.ToList
    End Sub

    Private Sub cmsPercepciones_Opening(sender As Object, e As CancelEventArgs) Handles cmsPercepciones.Opening
        ' Remove is offered only when the grid has rows.
        btnQuitarPercepcion.Enabled = dgvPercepcionesIIBB.Rows.Count > 0
    End Sub

    Private Sub cmsRetenciones_Opening(sender As Object, e As CancelEventArgs) Handles cmsRetenciones.Opening
        btnQuitarRetencion.Enabled = dgvRetencionesIIBB.Rows.Count > 0
    End Sub

    Private Sub cbxProvincia_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxProvincia.SelectedValueChanged
        ' SelectedValue is Nothing while the province list is being rebound, so that pass is
        ' ignored.
        If cbxProvincia.SelectedValue Is Nothing Then Exit Sub
        ' Only the IIBB tabs rebuild the dropdown; on the other tabs the province combo is hidden
        ' along with the panel.
        Select Case tabPrincipal.SelectedTab.Name
            Case Me.tabPercepcionesIIBB.Name
                cargarPercepcionOrRetencion(Me.tabPercepcionesIIBB)
            Case Me.tabRetencionesIIBB.Name
                cargarPercepcionOrRetencion(Me.tabRetencionesIIBB)
        End Select
    End Sub
End Class
