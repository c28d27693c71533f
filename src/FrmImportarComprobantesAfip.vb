''' <summary>
''' Windows Forms screen that loads a received-invoices CSV file into a ClsImportarComprobantesAfip
''' instance, shows its comprobantes in a bound grid and lets the user pick which ones to register
''' as purchase invoices. Choosing a file reads and validates it in a fresh instance, then rebinds
''' the grid. Cell edits and the bulk buttons change the comprobante objects directly and ask Cls to
''' recompute each one's state. The summary and the register button are recalculated after every
''' change. Registering runs Cls's pre-check first, then asks for confirmation, then registers and
''' reloads the grid. The CargandoGrilla flag must wrap every rebind so grid events raised by the
''' rebind don't rerun the edit logic.
''' </summary>
Public Class FrmImportarComprobantesAfip

    ''' <summary>
    ''' Holds the loaded file and its comprobantes; it is replaced on each successful file load, and
    ''' every handler reads it at call time. At form load it is still an empty instance, so the
    ''' combo lists and the column visibility are taken from this first instance and are not rebuilt
    ''' when it is replaced.
    ''' </summary>
    Private Cls As New ClsImportarComprobantesAfip

    'BindingSource de la grilla de comprobantes
    Private bgsComprobantes As New BindingSource

    'Flag para ignorar los eventos de la grilla mientras la recargo o me refresco de los cambios del Cls
    Private CargandoGrilla As Boolean = False

    ''' <summary>
    ''' Created on first use in CellFormatting from the grid font, then reused for every
    ''' suggested-rubro cell instead of making a new Font on each paint.
    ''' </summary>
    Private fuenteSugerido As Font
    ''' <summary>
    ''' Row background colours chosen by str_estado in CellFormatting; states not listed there keep
    ''' the grid's default background.
    ''' </summary>
    Private ReadOnly colorError As Color = Color.FromArgb(255, 205, 205)
    Private ReadOnly colorYaCargada As Color = Color.FromArgb(255, 235, 160)
    Private ReadOnly colorPendiente As Color = Color.FromArgb(225, 235, 255)
    Private ReadOnly colorRegistrada As Color = Color.FromArgb(205, 240, 205)

    ''' <summary>
    ''' Kept as fields so the event handlers can compare e.ColumnIndex with each column's Index;
    ''' those indexes come from the order used in AddRange in CrearColumnas.
    ''' </summary>
    Private colImportar As DataGridViewColumn
    Private colEstado As DataGridViewColumn
    Private colFecha As DataGridViewColumn
    Private colComprobante As DataGridViewColumn
    Private colCuit As DataGridViewColumn
    Private colProveedor As DataGridViewColumn
    Private colNeto As DataGridViewColumn
    Private colIva As DataGridViewColumn
    Private colOtros As DataGridViewColumn
    Private colTotal As DataGridViewColumn
    Private colObservacion As DataGridViewColumn
    Private colRubro As DataGridViewComboBoxColumn
    Private colCentro As DataGridViewComboBoxColumn
    Private colImpuesto As DataGridViewComboBoxColumn


    Public Sub New()

        InitializeComponent()

    End Sub

    Public Sub New(ByVal VariableSesion As modEntities.ClsVariablesSesion)

        InitializeComponent()


    End Sub

    ''' <summary>
    ''' The order matters: the columns and combos need Cls's lists and UsaCentroCostos, and
    ''' ActualizarResumen runs on the still-empty list, which clears the summary and disables the
    ''' register button.
    ''' </summary>
    Private Sub FrmImportarComprobantesAfip_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        modEstilos.ClsEstilo.AplicarEstilo(Me, modEntities.ClsVariablesSesion.Instancia)

        CrearColumnas()

        CargarCombosMasivos()

        ActualizarResumen()

    End Sub

#Region "Columnas y combos"

    ''' <summary>
    ''' Returns a new list on every call, so the grid column and the bulk combo each get their own
    ''' list and their own current item. Id 0 is the placeholder, and the rest of the form treats 0
    ''' as no rubro chosen.
    ''' </summary>
    Private Function ListaRubros() As List(Of modEntities.gasto_tipo)

        Dim lst As New List(Of modEntities.gasto_tipo)
        lst.Add(New modEntities.gasto_tipo With {.id = 0, .descripcion = "(Rubro de gasto)"})
        lst.AddRange(Cls.lstGastoTipo)

        Return lst

    End Function

    ''' <summary>
    ''' Same pattern as ListaRubros, with entidad_id 0 as the placeholder and the cost centres
    ''' sorted by name.
    ''' </summary>
    Private Function ListaCentros() As List(Of modEntities.centro_costo)

        Dim lst As New List(Of modEntities.centro_costo)
        lst.Add(New modEntities.centro_costo With {.entidad_id = 0, .nombre = "(Centro de costo)"})
        lst.AddRange(modEntities.ClsEnumerados.Instancia.lstCentroCostos.OrderBy(Function(x) x.nombre))

        Return lst

    End Function

    ''' <summary>
    ''' Placeholder id 0 means no tax chosen; btnAsignar only applies a tax when the chosen id is
    ''' above 0.
    ''' </summary>
    Private Function ListaImpuestos() As List(Of modEntities.impuesto)

        Dim lst As New List(Of modEntities.impuesto)
        lst.Add(New modEntities.impuesto With {.id = 0, .nombre = "(Impuesto)"})
        lst.AddRange(Cls.lstImpuestoOtrosTributos)

        Return lst

    End Function

    Private Sub CrearColumnas()

        ''Grilla de comprobantes
        dgvComprobantes.AutoGenerateColumns = False
        ' AutoGenerateColumns is off and designer columns are removed, so only the columns built
        ' here are shown and bound.
        dgvComprobantes.Columns.Clear()

        colImportar = New DataGridViewCheckBoxColumn With {
            .Name = "colImportar", .HeaderText = "Importar", .DataPropertyName = "importar", .Width = 55}

        colEstado = New DataGridViewTextBoxColumn With {
            .Name = "colEstado", .HeaderText = "Estado", .DataPropertyName = "str_estado", .Width = 90, .ReadOnly = True}

        colFecha = New DataGridViewTextBoxColumn With {
            .Name = "colFecha", .HeaderText = "Fecha", .DataPropertyName = "fecha", .Width = 75, .ReadOnly = True}
        colFecha.DefaultCellStyle.Format = "dd/MM/yyyy"

        colComprobante = New DataGridViewTextBoxColumn With {
            .Name = "colComprobante", .HeaderText = "Comprobante", .DataPropertyName = "vComprobante", .Width = 170, .ReadOnly = True}

        colCuit = New DataGridViewTextBoxColumn With {
            .Name = "colCuit", .HeaderText = "CUIT", .DataPropertyName = "cuit_emisor", .Width = 85, .ReadOnly = True}

        colProveedor = New DataGridViewTextBoxColumn With {
            .Name = "colProveedor", .HeaderText = "Proveedor", .DataPropertyName = "vProveedor", .Width = 190, .ReadOnly = True}

        colNeto = New DataGridViewTextBoxColumn With {
            .Name = "colNeto", .HeaderText = "Neto gravado", .DataPropertyName = "neto_gravado", .Width = 90, .ReadOnly = True}

        colIva = New DataGridViewTextBoxColumn With {
            .Name = "colIva", .HeaderText = "IVA", .DataPropertyName = "total_iva", .Width = 80, .ReadOnly = True}

        colOtros = New DataGridViewTextBoxColumn With {
            .Name = "colOtros", .HeaderText = "Otros trib.", .DataPropertyName = "otros_tributos", .Width = 75, .ReadOnly = True}

        colTotal = New DataGridViewTextBoxColumn With {
            .Name = "colTotal", .HeaderText = "Total", .DataPropertyName = "total", .Width = 95, .ReadOnly = True}

        ' The four amount columns share the two-decimal number format and right alignment.
        For Each col As DataGridViewColumn In {colNeto, colIva, colOtros, colTotal}
            col.DefaultCellStyle.Format = "N2"
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' The bound gasto_tipo_id has to match one of the ids in ListaRubros; a value that isn't
        ' in the list raises DataError, which is silenced below.
        colRubro = New DataGridViewComboBoxColumn With {
            .Name = "colRubro", .HeaderText = "Rubro de gasto", .DataPropertyName = "gasto_tipo_id",
            .Width = 200, .DataSource = ListaRubros(), .ValueMember = "id", .DisplayMember = "descripcion",
            .FlatStyle = FlatStyle.Flat}

        ' Hidden when Cls.UsaCentroCostos is false, matching the bulk cost-centre combo in
        ' CargarCombosMasivos.
        colCentro = New DataGridViewComboBoxColumn With {
            .Name = "colCentro", .HeaderText = "Centro de costo", .DataPropertyName = "centro_costo_id",
            .Width = 140, .DataSource = ListaCentros(), .ValueMember = "entidad_id", .DisplayMember = "nombre",
            .FlatStyle = FlatStyle.Flat, .Visible = Cls.UsaCentroCostos}

        ' This visibility is only the starting value; ActualizarGrilla shows the column only when
        ' some comprobante has other taxes.
        colImpuesto = New DataGridViewComboBoxColumn With {
            .Name = "colImpuesto", .HeaderText = "Imputar otros tributos a", .DataPropertyName = "impuesto_id",
            .Width = 170, .DataSource = ListaImpuestos(), .ValueMember = "id", .DisplayMember = "v_nombre",
            .FlatStyle = FlatStyle.Flat}

        colObservacion = New DataGridViewTextBoxColumn With {
            .Name = "colObservacion", .HeaderText = "Observación", .DataPropertyName = "str_error", .Width = 300, .ReadOnly = True}

        ' This order sets both the display order and each column's Index, which the handlers use
        ' to tell which cell was edited or painted.
        dgvComprobantes.Columns.AddRange({colImportar, colEstado, colFecha, colComprobante, colCuit, colProveedor,
                                          colNeto, colIva, colOtros, colTotal, colRubro, colCentro, colImpuesto, colObservacion})

        ' Header-click sorting is turned off on every column, so the rows stay in the order of
        ' lstComprobantes.
        For Each col As DataGridViewColumn In dgvComprobantes.Columns
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ''Grilla de líneas
        dgvLineas.AutoGenerateColumns = False
        dgvLineas.Columns.Clear()

        ' Columns of the line grid, bound to the properties of each item in comp.lineas.
        Dim colLineaConcepto As New DataGridViewTextBoxColumn With {.HeaderText = "Concepto", .DataPropertyName = "descripcion", .Width = 200}
        Dim colLineaAlicuota As New DataGridViewTextBoxColumn With {.HeaderText = "Alícuota %", .DataPropertyName = "alicuota", .Width = 80}
        Dim colLineaNeto As New DataGridViewTextBoxColumn With {.HeaderText = "Neto", .DataPropertyName = "neto", .Width = 110}
        Dim colLineaIva As New DataGridViewTextBoxColumn With {.HeaderText = "IVA", .DataPropertyName = "importe_iva", .Width = 110}
        Dim colLineaTotal As New DataGridViewTextBoxColumn With {.HeaderText = "Total línea", .DataPropertyName = "total", .Width = 110}
        For Each col As DataGridViewTextBoxColumn In {colLineaAlicuota, colLineaNeto, colLineaIva, colLineaTotal}
            col.DefaultCellStyle.Format = "N2"
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        dgvLineas.Columns.AddRange({colLineaConcepto, colLineaAlicuota, colLineaNeto, colLineaIva, colLineaTotal})

    End Sub

    ''' <summary>
    ''' Fills the bulk-assignment combos from new lists so they don't share the current item with
    ''' the grid columns.
    ''' </summary>
    Private Sub CargarCombosMasivos()

        With cbxRubroMasivo
            .DataSource = ListaRubros()
            .ValueMember = "id"
            .DisplayMember = "descripcion"
        End With

        With cbxCentroMasivo
            .DataSource = ListaCentros()
            .ValueMember = "entidad_id"
            .DisplayMember = "nombre"
        End With
        ' The label and the combo are hidden together; btnAsignar reads cbxCentroMasivo.Visible
        ' and treats a hidden combo as no cost centre chosen.
        lblCentroMasivo.Visible = Cls.UsaCentroCostos
        cbxCentroMasivo.Visible = Cls.UsaCentroCostos

        With cbxImpuestoMasivo
            .DataSource = ListaImpuestos()
            .ValueMember = "id"
            .DisplayMember = "v_nombre"
        End With

    End Sub

#End Region

#Region "Carga del archivo y registración"

    Private Sub btnSeleccionarArchivo_Click(sender As Object, e As EventArgs) Handles btnSeleccionarArchivo.Click

        Using ofd As New OpenFileDialog
            ofd.Title = "Seleccione el archivo de Mis Comprobantes Recibidos"
            ofd.Filter = "Mis Comprobantes AFIP (*.csv)|*.csv|Todos los archivos (*.*)|*.*"
            ' Starts the dialog in the Downloads folder under the user's profile.
            ofd.InitialDirectory = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")

            ' Cancelling the dialog leaves the current file and grid as they are.
            If ofd.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

            Me.Cursor = Cursors.WaitCursor

            Try
                ' A new instance is created for each file, so nothing from the previous file
                ' carries over. It replaces the current one only once the file is read and checked.
                Dim nuevo As New ClsImportarComprobantesAfip
                nuevo.LeerArchivo(ofd.FileName)
                nuevo.Validar()
                Cls = nuevo

                ' The label and tooltip are only updated after the file loaded and validated
                ' without an exception.
                lblArchivo.Text = ofd.FileName
                ttpInfo.SetToolTip(lblArchivo, ofd.FileName)

                ActualizarGrilla()

            Catch ex As Exception
                ' On a read or validation error the cursor is restored before the message, and
                ' Exit Sub skips the already-loaded notice; the Using block still disposes the
                ' dialog.
                Me.Cursor = Cursors.Default
                MessageBox.Show(ex.Message, "Importar comprobantes", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            Me.Cursor = Cursors.Default

        End Using

        ' Counted on the new Cls, so the notice covers only the file that was just loaded.
        Dim yaCargados As Integer = Cls.lstComprobantes.Where(Function(x) x.ya_cargada).Count
        If yaCargados > 0 Then
            MessageBox.Show($"{yaCargados} comprobante(s) del archivo ya están cargados en el sistema. Se marcan en amarillo y no se van a importar.",
                "Comprobantes ya cargados", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the grid to Cls.lstComprobantes and refreshes everything that depends on it. The
    ''' flag stays set during the rebind so SelectionChanged and CellValueChanged ignore the events
    ''' it raises.
    ''' </summary>
    Private Sub ActualizarGrilla()

        CargandoGrilla = True

        ' Clearing the DataSource first forces a full rebind even when Cls.lstComprobantes is the
        ' same list object, for example after registering or reassigning a supplier.
        bgsComprobantes.DataSource = Nothing
        bgsComprobantes.DataSource = Cls.lstComprobantes
        dgvComprobantes.DataSource = bgsComprobantes

        ' The tax-imputation column is shown only if at least one comprobante has a non-zero
        ' otros_tributos.
        colImpuesto.Visible = Cls.lstComprobantes.Exists(Function(x) x.otros_tributos <> 0)

        CargandoGrilla = False

        gbxAsignar.Enabled = Cls.lstComprobantes.Count > 0

        ' Called directly because the SelectionChanged raised during the rebind was ignored.
        MostrarLineas()
        ActualizarResumen()

    End Sub

    ''' <summary>
    ''' Returns Nothing for header rows (index -1), out-of-range rows or rows not bound to a
    ''' comprobante_afip, so every cell handler can exit early on that.
    ''' </summary>
    Private Function ComprobanteFila(rowIndex As Integer) As ClsImportarComprobantesAfip.comprobante_afip

        If rowIndex < 0 OrElse rowIndex >= dgvComprobantes.Rows.Count Then Return Nothing

        Return TryCast(dgvComprobantes.Rows(rowIndex).DataBoundItem, ClsImportarComprobantesAfip.comprobante_afip)

    End Function

    ''' <summary>
    ''' A row counts as selected when the row itself or any of its cells is selected, which covers
    ''' both whole-row and cell selection.
    ''' </summary>
    Private Function ComprobantesSeleccionados() As List(Of ClsImportarComprobantesAfip.comprobante_afip)

        Return (From r As DataGridViewRow In dgvComprobantes.Rows
                Where r.Selected OrElse r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) c.Selected)
                Select CType(r.DataBoundItem, ClsImportarComprobantesAfip.comprobante_afip)).ToList

    End Function

    Private Sub MostrarLineas()

        ' Uses the current row, not the multi-row selection, so the line grid always shows a
        ' single comprobante.
        Dim fila As Integer = If(dgvComprobantes.CurrentRow Is Nothing, -1, dgvComprobantes.CurrentRow.Index)
        Dim comp As ClsImportarComprobantesAfip.comprobante_afip = ComprobanteFila(fila)
        If comp Is Nothing Then
            dgvLineas.DataSource = Nothing
            lblLineas.Text = "Líneas que se generarán (una por alícuota de IVA)"
        Else
            ' Binds a new list built from comp.lineas, so the line grid does not hold the
            ' comprobante's own collection.
            dgvLineas.DataSource = comp.lineas.ToList
            ' Only shows the other-taxes part when it is non-zero; for example, 150.5 adds " +
            ' Otros tributos 150.50" before the total.
            Dim sOtros As String = If(comp.otros_tributos <> 0, $" + Otros tributos {comp.otros_tributos:N2}", "")
            lblLineas.Text = $"Líneas que se generarán para {comp.vProveedor} {comp.nro_factura}: {comp.lineas.Count} línea(s){sOtros} = Total {comp.total:N2}"
        End If

    End Sub

#End Region

#Region "Eventos de la grilla de comprobantes"

    Private Sub dgvComprobantes_SelectionChanged(sender As Object, e As EventArgs) Handles dgvComprobantes.SelectionChanged

        ' Rebinding changes the selection several times; those events are skipped and
        ' ActualizarGrilla calls MostrarLineas once at the end.
        If CargandoGrilla Then Exit Sub

        MostrarLineas()

    End Sub

    ''' <summary>
    ''' Runs for every cell each time it is painted, so it only reads the comprobante and sets style
    ''' or display values without changing data.
    ''' </summary>
    Private Sub dgvComprobantes_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvComprobantes.CellFormatting

        Dim comp As ClsImportarComprobantesAfip.comprobante_afip = ComprobanteFila(e.RowIndex)
        If comp Is Nothing Then Exit Sub

        ''fondo de fila según estado
        Dim colorFila As Color = dgvComprobantes.DefaultCellStyle.BackColor
        ' The strings must match exactly the ones Cls writes into str_estado; any other state
        ' keeps the default background.
        Select Case comp.str_estado
            Case "ERROR"
                colorFila = colorError
            Case "YA CARGADA"
                colorFila = colorYaCargada
            Case "FALTA RUBRO"
                colorFila = colorPendiente
            Case "REGISTRADA"
                colorFila = colorRegistrada
        End Select
        e.CellStyle.BackColor = colorFila

        ' Only the displayed text changes; str_error stays empty, so the summary still does not
        ' count this row as having an error.
        If e.ColumnIndex = colObservacion.Index AndAlso comp.ya_cargada AndAlso String.IsNullOrWhiteSpace(comp.str_error) Then
            e.Value = "El comprobante ya está cargado en el sistema."
        End If

        ''rubro sugerido por el sistema: se muestra en cursiva
        If e.ColumnIndex = colRubro.Index AndAlso comp.rubro_sugerido Then
            If fuenteSugerido Is Nothing Then fuenteSugerido = New Font(dgvComprobantes.Font, FontStyle.Italic)
            e.CellStyle.Font = fuenteSugerido
            e.CellStyle.ForeColor = Color.DimGray
        End If

        ''sin otros tributos, la columna "Imputar otros tributos a" queda deshabilitada
        If e.ColumnIndex = colImpuesto.Index AndAlso comp.otros_tributos = 0 Then
            ' Painting the text in the row colour, and the selected text in the selection colour,
            ' hides the value so the cell looks empty for rows without other taxes.
            e.CellStyle.ForeColor = colorFila
            e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
        End If

    End Sub

    Private Sub dgvComprobantes_CellToolTipTextNeeded(sender As Object, e As DataGridViewCellToolTipTextNeededEventArgs) Handles dgvComprobantes.CellToolTipTextNeeded

        Dim comp As ClsImportarComprobantesAfip.comprobante_afip = ComprobanteFila(e.RowIndex)
        If comp Is Nothing Then Exit Sub

        ' The tooltip text is the comprobante's origen_sugerencia followed by a note that it can
        ' be changed.
        If e.ColumnIndex = colRubro.Index AndAlso comp.rubro_sugerido Then
            e.ToolTipText = comp.origen_sugerencia & " Puede cambiarlo."
        End If

    End Sub

    Private Sub dgvComprobantes_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvComprobantes.CellBeginEdit

        Dim comp As ClsImportarComprobantesAfip.comprobante_afip = ComprobanteFila(e.RowIndex)
        If comp Is Nothing Then Exit Sub

        ''los comprobantes ya cargados o con error no se pueden editar
        If Not comp.vImportable Then
            e.Cancel = True
            Exit Sub
        End If

        ''sin otros tributos, no tiene sentido elegir a qué impuesto imputarlos
        If e.ColumnIndex = colImpuesto.Index AndAlso comp.otros_tributos = 0 Then
            e.Cancel = True
        End If

    End Sub

    Private Sub dgvComprobantes_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvComprobantes.CurrentCellDirtyStateChanged

        ''para que el check y el combo hagan commit enseguida
        If dgvComprobantes.IsCurrentCellDirty Then
            ' Checkbox and combo cells otherwise keep their value pending until the cell loses
            ' focus; committing here makes CellValueChanged fire right after the click or the
            ' choice.
            dgvComprobantes.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

    Private Sub dgvComprobantes_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvComprobantes.CellValueChanged

        ' Rebinds and ResetBindings can raise CellValueChanged; the flag keeps them from rerunning
        ' the rubro logic.
        If CargandoGrilla Then Exit Sub

        Dim comp As ClsImportarComprobantesAfip.comprobante_afip = ComprobanteFila(e.RowIndex)
        If comp Is Nothing Then Exit Sub

        If e.ColumnIndex = colRubro.Index Then
            ''elegir el rubro también aplica al comprobante el centro de costo del rubro
            AplicarRubro(comp, comp.gasto_tipo_id)

            ''un rubro sugerido, una vez elegido, queda como dato del usuario
            If Cls.ConfirmarRubro(comp) > 0 Then dgvComprobantes.Invalidate()
        End If

        ' The state is recalculated after every edit, then the row is repainted so its colour and
        ' observation follow the new state.
        Cls.ActualizarEstado(comp)

        dgvComprobantes.InvalidateRow(e.RowIndex)

        ActualizarResumen()

    End Sub

    Private Sub dgvComprobantes_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvComprobantes.DataError

        ' Hides the grid's default error dialog, for example when a bound id has no matching entry
        ' in a combo column's list.
        e.ThrowException = False

    End Sub

    ''' <summary>
    ''' Sets the rubro and copies its cost centre only when the rubro has one above 0; an unknown id
    ''' or 0 leaves the current centre as it is. For example, a rubro with centro_costo_id 3 also
    ''' sets the comprobante's centre to 3.
    ''' </summary>
    Private Sub AplicarRubro(c As ClsImportarComprobantesAfip.comprobante_afip, gastoTipoId As Integer)

        c.gasto_tipo_id = gastoTipoId
        Dim rubro As modEntities.gasto_tipo = Cls.lstGastoTipo.Find(Function(x) x.id = gastoTipoId)
        If rubro IsNot Nothing AndAlso rubro.centro_costo_id > 0 Then
            c.centro_costo_id = rubro.centro_costo_id
        End If

    End Sub

    Private Sub btnAsignar_Click(sender As Object, e As EventArgs) Handles btnAsignar.Click

        ' Commits any edit still pending in the grid before the bulk values are applied.
        dgvComprobantes.EndEdit()

        ' Selected rows that are not importable are left out without any notice.
        Dim comps As List(Of ClsImportarComprobantesAfip.comprobante_afip) =
            ComprobantesSeleccionados.
            Where(Function(x) x.vImportable).
            ToList

        If comps.Count = 0 Then
            MessageBox.Show("Seleccione en la grilla los comprobantes a los que quiere asignar el rubro.", "Asignar",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' If(..., 0) turns a missing SelectedValue into 0, and the placeholder entry is 0 as well,
        ' so 0 always means nothing chosen.
        Dim gastoTipoId As Integer = CInt(If(cbxRubroMasivo.SelectedValue, 0))
        ' A hidden cost-centre combo always counts as 0, so its value is ignored when cost centres
        ' are not used.
        Dim centroCostoId As Integer = CInt(If(cbxCentroMasivo.Visible, If(cbxCentroMasivo.SelectedValue, 0), 0))
        Dim impuestoId As Integer = CInt(If(cbxImpuestoMasivo.SelectedValue, 0))
        If gastoTipoId = 0 AndAlso centroCostoId = 0 AndAlso impuestoId = 0 Then
            MessageBox.Show("Elija el rubro de gasto (y si corresponde el centro de costo o el impuesto de otros tributos) a asignar.", "Asignar",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Each value is applied only if it is above 0; for example, choosing only a cost centre
        ' changes the centre and leaves the rubro and the tax as they were.
        For Each comp As ClsImportarComprobantesAfip.comprobante_afip In comps
            If gastoTipoId > 0 Then
                AplicarRubro(comp, gastoTipoId)
            End If
            If centroCostoId > 0 Then
                comp.centro_costo_id = centroCostoId
            End If
            ''el impuesto al que van los otros tributos sólo se asigna si el comprobante trae otros tributos
            If impuestoId > 0 AndAlso comp.otros_tributos <> 0 Then
                comp.impuesto_id = impuestoId
            End If
            ' The state is recalculated per comprobante after its values change, before the rubros
            ' are confirmed.
            Cls.ActualizarEstado(comp)
        Next

        ''elegir un rubro en forma masiva es una confirmación explícita del usuario
        If gastoTipoId > 0 Then
            For Each comp As ClsImportarComprobantesAfip.comprobante_afip In comps
                Cls.ConfirmarRubro(comp)
            Next
        End If

        ' ResetBindings repaints the grid from the changed objects; the flag keeps the
        ' CellValueChanged events it causes from being handled again.
        CargandoGrilla = True
        bgsComprobantes.ResetBindings(False)
        CargandoGrilla = False

        ActualizarResumen()

    End Sub

    ''' <summary>
    ''' Handles both buttons; the sender decides whether the importable comprobantes are checked or
    ''' unchecked.
    ''' </summary>
    Private Sub btnMarcarTodos_Click(sender As Object, e As EventArgs) Handles btnMarcarTodos.Click, btnDesmarcarTodos.Click

        dgvComprobantes.EndEdit()

        ' Only importable comprobantes change, so rows that are already loaded or have an error
        ' keep their checkbox value.
        For Each comp As ClsImportarComprobantesAfip.comprobante_afip In Cls.lstComprobantes.Where(Function(x) x.vImportable)
            comp.importar = (sender Is btnMarcarTodos)
        Next

        CargandoGrilla = True
        bgsComprobantes.ResetBindings(False)
        CargandoGrilla = False

        ActualizarResumen()

    End Sub

    Private Sub btnAsignarProveedor_Click(sender As Object, e As EventArgs) Handles btnAsignarProveedor.Click

        ''sólo se pueden corregir (reasignando el proveedor) los comprobantes no registrados
        Dim comps As List(Of ClsImportarComprobantesAfip.comprobante_afip) =
            ComprobantesSeleccionados.
            Where(Function(x) x.str_estado <> "REGISTRADA").
            ToList
        ' Returns without a message when nothing, or only registered comprobantes, is selected.
        If comps.Count = 0 Then Exit Sub

        ' A single CUIT is required because the chosen supplier is then applied to every
        ' comprobante with that CUIT.
        If comps.Select(Function(x) x.cuit_emisor).Distinct.Count > 1 Then
            MessageBox.Show("Seleccione comprobantes de un mismo CUIT para asignarles el proveedor.", "Asignar proveedor",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim frm As Form = modPermisos.ClsPermisos.loadMForm(New modEntidad.DlgProveedor)
        ' MdiParent is cleared so the form can be shown modally with ShowDialog.
        frm.MdiParent = Nothing
        ' The chosen supplier is taken from the dialog's Tag, which must be set when it closes
        ' with OK.
        If frm.ShowDialog = DialogResult.OK AndAlso frm.Tag IsNot Nothing Then
            Dim prov As modEntities.proveedor = frm.Tag

            Dim cuit As String = comps.First.cuit_emisor
            ' Applies to every unregistered comprobante in the file with the same CUIT, not only
            ' the selected ones.
            For Each comp As ClsImportarComprobantesAfip.comprobante_afip In Cls.lstComprobantes.Where(Function(x) x.cuit_emisor = cuit AndAlso x.str_estado <> "REGISTRADA")
                comp.Proveedor = prov
            Next

            Me.Cursor = Cursors.WaitCursor
            ' The whole list is validated again, so states and errors reflect the new supplier
            ' before the rebind.
            Cls.Validar()
            Me.Cursor = Cursors.Default

            ActualizarGrilla()
        End If
        ' The dialog is disposed whether or not a supplier was chosen.
        frm.Dispose()

    End Sub

    Private Sub cmsComprobantes_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsComprobantes.Opening

        ' The context menu does not open while there are no comprobantes loaded.
        e.Cancel = (Cls.lstComprobantes.Count = 0)

    End Sub

#End Region

    ''' <summary>
    ''' Recomputes the summary text and the register button from Cls.lstComprobantes; it is called
    ''' after every change that can affect which comprobantes will be registered.
    ''' </summary>
    Private Sub ActualizarResumen()

        Dim lst As List(Of ClsImportarComprobantesAfip.comprobante_afip) = Cls.lstComprobantes

        If lst.Count = 0 Then
            lblResumen.Text = ""
            btnRegistrar.Enabled = False
            Exit Sub
        End If

        ' To register means checked and importable; btnRegistrar_Click uses the same filter, so
        ' the summary and the confirmation agree.
        Dim lstSeleccionados As List(Of ClsImportarComprobantesAfip.comprobante_afip) = lst.Where(Function(x) x.importar AndAlso x.vImportable).ToList
        ' Counts checked rows still on the placeholder rubro id 0.
        Dim sinRubro As Integer = lstSeleccionados.Where(Function(x) x.gasto_tipo_id = 0).Count
        Dim enBase As Integer = lst.Where(Function(x) x.ya_cargada).Count
        ' Counts rows with a non-empty str_error, which may include rows that are not checked.
        Dim conObservacion As Integer = lst.Where(Function(x) Not String.IsNullOrWhiteSpace(x.str_error)).Count
        Dim registradas As Integer = lst.Where(Function(x) x.str_estado = "REGISTRADA").Count

        ' For example, 10 comprobantes with 4 checked and importable, one of them without rubro,
        ' gives "Comprobantes en el archivo: 10 | A registrar: 4 por <sum> (sin rubro: 1)" on the
        ' first line.
        lblResumen.Text = $"Comprobantes en el archivo: {lst.Count}  |  A registrar: {lstSeleccionados.Count} por {lstSeleccionados.Sum(Function(x) x.total):C2}" &
            If(sinRubro > 0, $"  (sin rubro: {sinRubro})", "") & vbCrLf &
            $"Ya cargados: {enBase}  |  Con error: {conObservacion}" & If(registradas > 0, $"  |  Registrados: {registradas}", "")

        ' The button is only enabled when there is at least one comprobante to register, and its
        ' text shows how many.
        btnRegistrar.Enabled = lstSeleccionados.Count > 0
        btnRegistrar.Text = $"Registrar {lstSeleccionados.Count} factura(s)"

    End Sub

    Private Sub btnRegistrar_Click(sender As Object, e As EventArgs) Handles btnRegistrar.Click

        ' Commits any pending cell edit so the pre-check sees the latest values.
        dgvComprobantes.EndEdit()

        ' Any message returned by Cls stops the registration before the confirmation is shown.
        Dim errores As List(Of String) = Cls.ControlarAntesDeRegistrar
        If errores.Count > 0 Then
            ' Shows at most 15 messages; with 20 errors, 15 are listed and "... y 5 más." is
            ' added.
            Dim mensajes As String = String.Join(vbCrLf, errores.Take(15))
            If errores.Count > 15 Then mensajes &= vbCrLf & $"... y {errores.Count - 15} más."
            MessageBox.Show("Revise los siguientes comprobantes antes de registrar:" & vbCrLf & vbCrLf & mensajes, "Registrar facturas",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim lstAregistrar As List(Of ClsImportarComprobantesAfip.comprobante_afip) = Cls.lstComprobantes.Where(Function(x) x.importar AndAlso x.vImportable).ToList

        ' Comprobantes whose rubro is still marked as suggested are counted to warn about them in
        ' the confirmation.
        Dim sinRevisar As Integer = lstAregistrar.Where(Function(x) x.rubro_sugerido).Count
        Dim sTextoSinRevisar As String = If(sinRevisar > 0,
            $"{vbCrLf}{sinRevisar} tienen el rubro sugerido por el sistema (en cursiva) sin revisar.", "")

        ' The default button is the second one (No), so pressing Enter does not register.
        If MessageBox.Show(
                $"Se registrarán {lstAregistrar.Count} facturas de compra por un total de {lstAregistrar.Sum(Function(x) x.total):C2}.{sTextoSinRevisar}{vbCrLf}{vbCrLf}¿Está seguro que desea continuar?",
                "Registrar facturas",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        Dim cantRegistradas As Integer = 0
        Try
            ' The count shown comes from RegistrarFacturas; an exception is shown as a warning
            ' instead.
            cantRegistradas = Cls.RegistrarFacturas
            Me.Cursor = Cursors.Default
            MessageBox.Show($"Se registraron {cantRegistradas} facturas de compra.", "Registrar facturas", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Registrar facturas", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' The grid is rebuilt after both success and failure, so states changed by the attempt are
        ' shown.
        ActualizarGrilla()

    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click

        ' Closes the form without any further check on the loaded comprobantes.
        Me.Close()

    End Sub

End Class
