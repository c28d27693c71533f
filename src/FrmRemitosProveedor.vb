' Lists a supplier's delivery notes (remitos) for a date range, branch and direction, and shows
' the lines of the selected one in one of two detail grids. It also opens the forms that create,
' continue, modify, annul, invoice, reprint or publish remitos. The helper Cls holds the shared
' state: the supplier, the loaded list, and the current remito, which SelectionChanged sets and
' the context-menu actions read. Most actions end by calling btnBuscarRemitos_Click to reload the
' grid, then raise RefreshNeeded so the host can refresh as well. Cfg must be assigned before
' Load, which copies it into Cls and decides which buttons and menu entries are shown.
Imports modEstilos
Imports modEntities
Imports modEntities.ClsVariablesSesion
Imports modFunciones
Imports modPermisos
Imports System.ComponentModel

Public Class FrmRemitosProveedor
    ''' <summary>
    ''' Feeds the header grid. Each search gives it a new SortList, either the whole loaded list or
    ''' only the non-annulled remitos; when nothing is found it is set to Nothing.
    ''' </summary>
    Private bgsRemitos As New BindingSource
    ' The detail sources know their row type before the grids bind to them (Mono's grid maps its columns only then).
    Private bgsRemitoLineaAgrupado As New BindingSource With {.DataSource = GetType(remitoLineaViewModel)}
    ''' <summary>
    ''' Holds the ungrouped (per movement) lines. It is filled only when grouping by product is off,
    ''' and cleared otherwise, so just one detail grid has data at a time.
    ''' </summary>
    Private bgsRemitoMovimiento As New BindingSource With {.DataSource = GetType(remitoLineaViewModel)}
    ''' <summary>
    ''' Fore color that PintarRemitosAnulados gives to annulled rows, for both normal and selected
    ''' state.
    ''' </summary>
    Private COLOR_ANULACION As Color = Color.Red
    ''' <summary>
    ''' Captured in Load from the grid's default fore color, before any row is repainted.
    ''' </summary>
    Private COL_BACK As Color
    Private COL_SEL_BACK As Color

    ''' <summary>
    ''' Raised after an operation changes data, with a small code. Actions that create or invoice
    ''' remitos pass 1, annulling passes 2 and re-entering products passes 3.
    ''' </summary>
    Public Event RefreshNeeded(Motivo As String)

    ''' <summary>
    ''' Shared state for the form: the supplier, the list loaded by the last search, the current
    ''' remito, and the connection and transaction helpers used by annul and observation edits.
    ''' </summary>
    Private Cls As New ClsRemitosProveedor
    ''' <summary>
    ''' Must be set before Load runs, because Load copies it into Cls.Cfg and reads it to show or
    ''' hide buttons, columns and menu entries.
    ''' </summary>
    Public Property Cfg As New Cfg_RemitosProveedor
    Private ClsEst As New ClsEstilo(Nothing)
    Private desde As Date
    Private hasta As Date

    ''' <summary>
    ''' Id of the last remito whose detail was shown. It is reset to 0 when a search returns no
    ''' remitos.
    ''' </summary>
    Private remitoAnteriorSeleccionadoId As Integer = 0

    ''' <summary>
    ''' Sets the global session instance before anything else reads it; Load and the permission
    ''' checks all use ClsVariablesSesion.Instancia.
    ''' </summary>
    Sub New(Proveedor As proveedor, VariableDeSesion As ClsVariablesSesion)
        InitializeComponent()
        ' Replaces the process-wide session object, so every other form that reads Instancia sees
        ' this one from now on.
        modEntities.ClsVariablesSesion.Instancia = VariableDeSesion
        Cls.Proveedor = Proveedor
    End Sub

    ''' <summary>
    ''' Runs the same setup as the Load event on demand. If the form is shown later, Load runs that
    ''' setup a second time.
    ''' </summary>
    Public Sub Iniciar()
        Me.FrmRemitosProveedor_Load(Me, Nothing)
    End Sub

    ''' <summary>
    ''' En base a un remito, posiciona la grilla sobre el mismo.
    ''' </summary>
    Public Sub UbicarRemito(unRemito As modEntities.remito)
        ' Both ends of the range are set to the remito's own date, so the search can only return
        ' remitos from that date range.
        Me.dtpDesde.Value = unRemito.fechahora
        Me.dtpHasta.Value = unRemito.fechahora
        ' Resets the branch filter before searching, so the target remito is not hidden by the
        ' branch chosen earlier.
        Me.cbxSucursales.SelectedValue = 0
        ' The direction is derived from which entity is set: an origin entity means an incoming
        ' remito, a destination entity means an outgoing one. If neither is set, the type combo is
        ' left as it was.
        If unRemito.entidad_origen_id > 0 Then
            Me.cbxTipoRemito.Text = "de INGRESO"
        ElseIf unRemito.entidad_destino_id > 0 Then
            Me.cbxTipoRemito.Text = "de EGRESO"
        End If
        ' Reloads the grid with the filters set above; the row loop below can only find the remito
        ' if this search returned it.
        Me.btnBuscarRemitos_Click(Nothing, Nothing)

        ' Clears any selection left by the search, so only the matching row ends up selected.
        For Each fila As DataGridViewRow In Me.dgvRemitos.SelectedRows
            fila.Selected = False
        Next

        For Each fila As DataGridViewRow In Me.dgvRemitos.Rows
            ' Matches on id because the search creates new remito objects, so the passed instance
            ' is not the one bound to the grid.
            If CType(fila.DataBoundItem, remito).id = unRemito.id Then
                fila.Selected = True
                ' Moving the current cell also moves CurrentRow, which SelectionChanged uses to
                ' choose the remito whose lines are shown.
                Me.dgvRemitos.CurrentCell = fila.Cells(Me.numeroRemitoCol.Index)
                Exit For
            End If
        Next

        ' Called directly so the detail grid and Cls.Remito follow the new selection even if the
        ' grid did not fire SelectionChanged.
        Me.dgvRemitos_SelectionChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Exposes the tab page that holds the whole remito view, so a host can place it in its own tab
    ''' control.
    ''' </summary>
    Public ReadOnly Property Pestaña As TabPage
        Get
            Return Me.tbpRemitos
        End Get
    End Property

    Public Sub RefrescarOrdenesEntrega()
        Me.btnBuscarRemitos_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Public so that Iniciar can call it directly. The order matters here: Cls.Cfg is set before
    ''' any search runs, and the search at the end uses the combos set up in between.
    ''' </summary>
    Public Sub FrmRemitosProveedor_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ClsEst.AplicarEstilo(Me, False)
        ColocarHotKeys(False)
        Me.btnRemReimprimir.Image = My.Resources.Resources.print

        ' CargarLstRemitos and the annul code read configuration from Cls, so this copy has to
        ' exist before the first search.
        Cls.Cfg = Cfg

        COL_BACK = dgvRemitos.DefaultCellStyle.ForeColor
        COL_SEL_BACK = dgvRemitos.DefaultCellStyle.SelectionForeColor

        ' With auto-generation off, only the designer columns appear, and their DataPropertyName
        ' values choose which remito properties are shown.
        dgvRemitos.AutoGenerateColumns = False
        dgvRemitoLineaAgrupado.AutoGenerateColumns = False
        dgvRemitoMovimiento.AutoGenerateColumns = False

        ' The detail grids are bound once here. Later changes only swap the DataSource of their
        ' BindingSources.
        dgvRemitoLineaAgrupado.DataSource = bgsRemitoLineaAgrupado
        dgvRemitoMovimiento.DataSource = bgsRemitoMovimiento

        ' The amount column is shown only when valued remitos are enabled; for any other value it
        ' keeps its designer visibility.
        Select Case Cfg.utilizaRemitosValorizados
            Case Cfg_RemitosProveedor.cfg_utilizaRemitosValorizados.SI
                Me.importeRemitoCol.Visible = True
        End Select

        ' Fills the starting date range through the parameter helper, under the key "Remitos
        ' Proveedor", before the first search.
        modEntities.parametro.GetBusquedaInicialDesdeHasta(Me.dtpDesde.Value, Me.dtpHasta.Value, "Remitos Proveedor", 4)

        ' Index 0 means incoming remitos; btnBuscarRemitos_Click treats any other index as
        ' outgoing.
        Me.cbxTipoRemito.SelectedIndex = 0
        modEntities.sucursal.SetComboBox(Me.cbxSucursales, False, True, False)
        ' Starts the branch filter on the session's branch; UbicarRemito later sets it to 0.
        Me.cbxSucursales.SelectedValue = modEntities.ClsVariablesSesion.Instancia.Sucursal.id

        ' For two project values some actions are hidden entirely; cmsRemito_Opening still sets
        ' Enabled on them, but they stay invisible.
        Select Case Me.Cfg.proyecto
            Case Cfg_RemitosProveedor.cfg_proyecto.SR_JALRAVIO
                Me.btnRemitoEgreso.Visible = False
            Case Cfg_RemitosProveedor.cfg_proyecto.EL_NONO
                Me.btnRemitoEgreso.Visible = False
                Me.btnRemReimprimir.Visible = False
                Me.btnRemNC.Visible = False
                Me.btnRemNCPrueba.Visible = False
                Me.btnReingresarProductos.Visible = False
        End Select

        ' The reconcile option stays only when the product type is PRODUCTO_CANTIDAD and the user
        ' holds the reconcile permission. Otherwise both the item and its separator are removed
        ' from the dropdown, not just hidden.
        If Not (Cfg.tipoDeProducto = Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD And
            ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                         "REMITOS CONCILIAR STOCK", False, "", "Creado dinamicamente, agregar descripcion")) Then
            Me.tsddBtnAgregar.DropDownItems.Remove(Me.btnRemitoIngresoConciliar)
            Me.tsddBtnAgregar.DropDownItems.Remove(Me.tssSeparadorRemIngConc)
        Else
            Me.btnRemitoIngresoConciliar.Visible = True
        End If

        Me.btnModificarObservaciones.Enabled = True

        ' When this system parameter is not "1", the filter panel is collapsed and grouping by
        ' product is forced on.
        If "1" = modEntities.parametro.GetValor("CHECK FILTRO PRODUCTO STK ID", "0", "", CType(1, modEntities.ClsEnumerados.Acceso), "SISTEMA") Then
            Me.spcDcha.Panel1Collapsed = False
        Else
            Me.spcDcha.Panel1Collapsed = True
            Me.chkAgruparPorProducto.Checked = True
        End If

        ' Connects the grid finder to the header grid, so it searches the rows that are bound
        ' there.
        Me.GridFinder1.Grilla = Me.dgvRemitos

        ' The supplier catalogue code column is shown only when the catalogue parameter is "1".
        ' The search reads the same parameter to decide whether to pass the supplier.
        If modEntities.parametro.GetValor("USA CATALOGO PROVEEDOR", "0", "1=El sistema guarda en la tabla producto_calculo la relación entre productos y proveedores, con los costos y códigos que éstos manejan. 0=No lo usa, y el código de proveedor se toma de la tabla Producto.", CType(1, modEntities.ClsEnumerados.Acceso), "SISTEMA") = "1" Then
            Me.colCodProvCatalogo.Visible = True
        Else
            Me.colCodProvCatalogo.Visible = False
        End If

        Me.btnRemitoIngresoNFU.Visible = Cfg_RemitosProveedor.cfg_proyecto.NORTARIO = Me.Cfg.proyecto
        ' Only one detail panel is visible at a time: grouped lines in Panel1, individual
        ' movements in Panel2.
        Me.splDetalleRemito.Panel1Collapsed = Not Me.chkAgruparPorProducto.Checked
        Me.splDetalleRemito.Panel2Collapsed = Me.chkAgruparPorProducto.Checked

        ' First load of the grid, using the date range, type and branch prepared above.
        Me.btnBuscarRemitos_Click(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Runs the tab-change logic once the form appears, so the search and hotkeys match whether the
    ''' remito tab is the selected one.
    ''' </summary>
    Private Sub FrmRemitosProveedor_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.tbcPestanias_SelectedIndexChanged(Me.tbpRemitos.Parent, New EventArgs)
    End Sub

    ''' <summary>
    ''' Public because UbicarRemito, RefrescarOrdenesEntrega and almost every action call it to
    ''' reload. It does nothing but show a message when Desde is later than Hasta.
    ''' </summary>
    Public Sub btnBuscarRemitos_Click(sender As Object, e As EventArgs) Handles btnBuscarRemitos.Click
        If Me.dtpDesde.Value <= Me.dtpHasta.Value Then

            ' Each search resets the view to grouped lines; if the box was unchecked, its
            ' CheckedChanged handler runs here, before the new list is loaded.
            Me.chkAgruparPorProducto.Checked = True

            Me.Cursor = Cursors.WaitCursor

            ' Cleared so the Count check below only sees what CargarLstRemitos loads for this
            ' search.
            Me.Cls.lstRemitos = Nothing
            Me.gbxComprobantes.Text = "Comprobantes - " + Me.cbxTipoRemito.Text

            Dim ProveedorGrilla As modEntities.proveedor = Nothing
            ' The supplier is passed to the search only when the supplier catalogue is in use;
            ' otherwise the last argument stays Nothing.
            If "1" = modEntities.parametro.GetValor("USA CATALOGO PROVEEDOR", "0", "1=El sistema guarda en la tabla producto_calculo la relación entre productos y proveedores, con los costos y códigos que éstos manejan. 0=No lo usa, y el código de proveedor se toma de la tabla Producto.", CType(1, modEntities.ClsEnumerados.Acceso), "SISTEMA") Then
                ProveedorGrilla = Me.Cls.Proveedor
            End If

            ' Index 0 of the type combo selects incoming remitos; every other index searches
            ' outgoing ones.
            If Me.cbxTipoRemito.SelectedIndex = 0 Then
                ' The remito number typed in txtNumero and the grouping flag are passed along with
                ' the date range and branch.
                Me.Cls.CargarLstRemitos(Me.dtpDesde.Value, Me.dtpHasta.Value, remito.EnumTipoRemito.INGRESO, Me.cbxSucursales.SelectedValue, Me.txtNumero.Text, Me.chkAgruparPorProducto.Checked, ProveedorGrilla)
            Else
                Me.Cls.CargarLstRemitos(Me.dtpDesde.Value, Me.dtpHasta.Value, remito.EnumTipoRemito.EGRESO, Me.cbxSucursales.SelectedValue, Me.txtNumero.Text, Me.chkAgruparPorProducto.Checked, ProveedorGrilla)
            End If

            If Me.Cls.lstRemitos.Count > 0 Then
                ' Unless the annulled checkbox is fully checked, annulled remitos are filtered out
                ' before binding. An indeterminate check state therefore also hides them.
                If Me.cbxRemitosAnulados.CheckState <> CheckState.Checked Then
                    Me.bgsRemitos.DataSource = New SortList(Of remito)(Me.Cls.lstRemitos.FindAll(Function(x) Not x.anulado))
                Else
                    Me.bgsRemitos.DataSource = New SortList(Of remito)(Me.Cls.lstRemitos)
                End If

                Me.dgvRemitos.DataSource = Me.bgsRemitos
                ' Newest numbers first. The sort also raises Sorted, which repaints annulled rows.
                Me.dgvRemitos.Sort(Me.numeroRemitoCol, ComponentModel.ListSortDirection.Descending)

                ' Painting runs after the sort so that the colors are applied to the rows in their
                ' final order.
                Me.PintarRemitosAnulados()
                Me.CambiarPropiedadesDeLaGrilla()
            Else
                ' With no results, both detail sources are cleared as well, because
                ' SelectionChanged is not guaranteed to run when the list empties.
                Me.bgsRemitos.DataSource = Nothing
                bgsRemitoLineaAgrupado.DataSource = Nothing
                bgsRemitoMovimiento.DataSource = Nothing
                Me.remitoAnteriorSeleccionadoId = 0
            End If

            Me.Cursor = Cursors.Default
        Else
            MessageBox.Show("La Fecha Desde debe ser Menor o Igual que la Fecha Hasta", "Fechas", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the branch and deposit columns to the side that belongs to this firm: the
    ''' destination for incoming remitos, the origin for outgoing ones. Nothing is changed when the
    ''' grid is empty.
    ''' </summary>
    Private Sub CambiarPropiedadesDeLaGrilla()
        If Me.dgvRemitos.RowCount > 0 Then
            ' Compares against the literal combo text, so renaming that item in the combo would
            ' send every search down the outgoing branch here.
            If Me.cbxTipoRemito.SelectedItem.Equals("de INGRESO") Then
                Me.dgvRemitos.Columns("sucursalRemitoCol").DataPropertyName = "v_DestinoDelRemito"
                Me.dgvRemitos.Columns("sucursalRemitoCol").HeaderText = "Sucursal"
                Me.dgvRemitos.Columns("sucursalRemitoCol").ToolTipText = "Sucursal destino"
                Me.dgvRemitos.Columns("depositoRemitoCol").DataPropertyName = "v_PrimerDepositoDestino"
                Me.dgvRemitos.Columns("depositoRemitoCol").HeaderText = "Depósito"
                Me.dgvRemitos.Columns("depositoRemitoCol").ToolTipText = "Depósito destino"
            Else
                Me.dgvRemitos.Columns("sucursalRemitoCol").DataPropertyName = "v_OrigenDelRemito"
                Me.dgvRemitos.Columns("sucursalRemitoCol").HeaderText = "Sucursal"
                Me.dgvRemitos.Columns("sucursalRemitoCol").ToolTipText = "Sucursal origen"
                Me.dgvRemitos.Columns("depositoRemitoCol").DataPropertyName = "v_PrimerDepositoOrigen"
                Me.dgvRemitos.Columns("depositoRemitoCol").HeaderText = "Depósito"
                Me.dgvRemitos.Columns("depositoRemitoCol").ToolTipText = "Depósito origen"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the search, because annulled remitos are filtered out when the list is bound, not
    ''' hidden row by row.
    ''' </summary>
    Private Sub cbxRemitosAnulados_CheckStateChanged(sender As Object, e As EventArgs) Handles cbxRemitosAnulados.CheckStateChanged
        Me.btnBuscarRemitos_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Also called directly by UbicarRemito and chkAgruparPorProducto_CheckedChanged with Nothing
    ''' arguments. Details are shown only when exactly one row is selected; otherwise Cls.Remito
    ''' becomes Nothing.
    ''' </summary>
    Private Sub dgvRemitos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvRemitos.SelectionChanged
        If Me.dgvRemitos.CurrentRow IsNot Nothing AndAlso dgvRemitos.SelectedRows.Count = 1 Then
            ' This is the remito object from the bound list. The context-menu actions read
            ' Cls.Remito, so it must follow the selection.
            Me.Cls.Remito = dgvRemitos.CurrentRow.DataBoundItem

            If Me.remitoAnteriorSeleccionadoId <> Me.Cls.Remito.id Then
                Me.remitoAnteriorSeleccionadoId = Me.Cls.Remito.id
            End If

            Me.splDetalleRemito.Panel1Collapsed = Not Me.chkAgruparPorProducto.Checked
            Me.splDetalleRemito.Panel2Collapsed = Me.chkAgruparPorProducto.Checked

            If Me.chkAgruparPorProducto.Checked Then
                ' getRemitoLineas receives the grouping flag and builds the line view models; the
                ' result is wrapped in a SortList so the grid can sort it.
                Me.bgsRemitoLineaAgrupado.DataSource = New SortList(Of remitoLineaViewModel)(Me.Cls.getRemitoLineas(Me.chkAgruparPorProducto.Checked).ToList)
                ' Sorting by the order-number column keeps the grouped lines in that order even
                ' though CellFormatting hides the column's text.
                Me.dgvRemitoLineaAgrupado.Sort(Me.colNroOrden, ListSortDirection.Ascending)
                ' The other source is cleared so only the visible panel holds data.
                Me.bgsRemitoMovimiento.DataSource = Nothing
            Else
                Me.bgsRemitoMovimiento.DataSource = New SortList(Of remitoLineaViewModel)(Me.Cls.getRemitoLineas(Me.chkAgruparPorProducto.Checked).ToList)
                ' Ungrouped movements are ordered by barcode.
                Me.dgvRemitoMovimiento.Sort(Me.colMovimientoCodigoBarra, ListSortDirection.Ascending)
                Me.bgsRemitoLineaAgrupado.DataSource = Nothing
            End If

            gbxDetalle.Text = "Detalle Remito Nro.: " & Cls.Remito.num_remito
        Else
            ' Zero or several selected rows leave no current remito, and both detail grids are
            ' emptied.
            Me.Cls.Remito = Nothing
            gbxDetalle.Text = "Detalle"
            Me.bgsRemitoLineaAgrupado.DataSource = Nothing
            Me.bgsRemitoMovimiento.DataSource = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the detail only when a single remito is selected, because SelectionChanged would
    ''' otherwise just clear the grids.
    ''' </summary>
    Private Sub chkAgruparPorProducto_CheckedChanged(sender As Object, e As EventArgs) Handles chkAgruparPorProducto.CheckedChanged
        If Me.dgvRemitos.CurrentRow IsNot Nothing AndAlso dgvRemitos.SelectedRows.Count = 1 Then
            Me.dgvRemitos_SelectionChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Every item starts disabled, and the rules below enable only what applies to the current
    ''' selection. Items that no rule reaches stay disabled.
    ''' </summary>
    Private Sub cmsRemito_Opening(sender As Object, e As CancelEventArgs) Handles cmsRemito.Opening
        For Each Boton In cmsRemito.Items
            Boton.Enabled = False
        Next

        ' The web-sales item is shown only when that integration parameter is on.
        Me.btnSimpleCommerce.Enabled = cfg_Configuracion.Param_USA_VENTA_WEB_SIMPLECOMMERCE
        Me.btnSimpleCommerce.Visible = Me.btnSimpleCommerce.Enabled

        Me.btnModificarObservaciones.Enabled = True

        ' Single-remito rules. They read Cls.Remito, which SelectionChanged has already set to the
        ' selected row.
        If dgvRemitos.SelectedRows.Count = 1 AndAlso Me.Cls.Remito.id > 0 Then
            ' Annulling needs a non-annulled remito and the annul permission; further down, each
            ' direction also requires that the session branch owns the remito.
            Dim puedeSerAnuladoEnCero As Boolean = Not Me.Cls.Remito.anulado AndAlso
                ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                               "ANULAR_REMITO_DE_PROVEEDORES", False, "", "Creado dinamicamente, agregar descripcion")

            ' Re-entering products applies only to outgoing remitos that still have a pending line
            ' whose product is a stock item with an id or not a stock product at all.
            If Me.cbxTipoRemito.SelectedItem = "de EGRESO" Then
                Me.btnReingresarProductos.Enabled = Not Me.Cls.Remito.anulado AndAlso
                    Me.Cls.Remito.lst_RemitoLinea.Exists(Function(x) (x.producto_stk_id > 0 OrElse Not x.Producto.es_producto_stk) AndAlso
                                                                                            x.v_pendiente = True)
            Else
                Me.btnReingresarProductos.Enabled = False
            End If

            ' Incoming, non-annulled remitos can be invoiced and annulled from here, subject to
            ' the checks below.
            If (Not Me.Cls.Remito.anulado) AndAlso Me.Cls.Remito.vTipoXEntidad = "INGRESO" Then
                If Me.Cfg.generarFacturaAPartirDeRemito = Cfg_RemitosProveedor.cfg_generarFacturaAPartirDeRemito.Permitir _
                    AndAlso Me.Cls.Remito.v_TieneLineasSinFactura Then
                    ' Invoicing needs the session branch to be the remito's origin or destination,
                    ' or the permission to invoice from another branch. Partial remitos
                    ' (vRemitoParcialAdic = SI) are never invoiced from this menu.
                    If modEntities.ClsVariablesSesion.Instancia.Sucursal.id = Me.Cls.Remito.sucursal_origen_id _
                        OrElse modEntities.ClsVariablesSesion.Instancia.Sucursal.id = Me.Cls.Remito.sucursal_destino_id _
                    OrElse ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                                          "GENERAR FACTURA-REMITO PROVEEDOR DESDE OTRA SUCURSAL", False, "", "Creado dinamicamente, agregar descripcion") Then
                        If Not Me.Cls.Remito.vRemitoParcialAdic = modEntities.remito.RemitoParcialAdic.SI Then
                            Me.btnGenerarFactura.Enabled = True
                            Me.btnGenerarFacturaPrueba.Enabled = True
                            Me.btnGenerarFacturaPrueba.Visible = True
                        End If
                    End If
                End If

                ' For incoming remitos only the destination branch may annul. For example, with
                ' the session on branch 3 and a remito whose destination is 5, the item stays
                ' disabled whatever the permission says.
                Me.btnAnularRemito.Enabled = If(modEntities.ClsVariablesSesion.Instancia.Sucursal.id <> Me.Cls.Remito.sucursal_destino_id, False, puedeSerAnuladoEnCero)

                ' A partial remito can be continued, which is the only case in which the continue
                ' item is enabled.
                If Me.Cls.Remito.vRemitoParcialAdic = modEntities.remito.RemitoParcialAdic.SI Then
                    Me.btnSeguirCargandoRemito.Enabled = True
                End If
            ElseIf (Not Me.Cls.Remito.anulado) AndAlso Me.Cls.Remito.vTipoXEntidad = "EGRESO" Then
                ' Outgoing remitos are handled only from their origin branch. The credit note
                ' items follow vPendiente, and the inner check always yields
                ' puedeSerAnuladoEnCero, because the outer If already requires the branch to
                ' match.
                If modEntities.ClsVariablesSesion.Instancia.Sucursal.id = Me.Cls.Remito.sucursal_origen_id Then
                    Me.btnRemNC.Enabled = Me.Cls.Remito.vPendiente
                    Me.btnRemNCPrueba.Enabled = Me.Cls.Remito.vPendiente
                    Me.btnAnularRemito.Enabled = If(modEntities.ClsVariablesSesion.Instancia.Sucursal.id <> Me.Cls.Remito.sucursal_origen_id, False, puedeSerAnuladoEnCero)
                End If
            End If

            ' Modifying needs a non-annulled incoming remito (one with an origin entity) whose
            ' destination is the session branch, plus the modify permission.
            If Not Me.Cls.Remito.anulado AndAlso Me.Cls.Remito.sucursal_destino_id = modEntities.ClsVariablesSesion.Instancia.Sucursal.id AndAlso
                Me.Cls.Remito.entidad_origen_id > 0 AndAlso
               ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                          "MODIFICAR REMITO PROVEEDOR", False, "", "Creado dinamicamente, agregar descripcion") Then
                Me.btnModificarRemito.Enabled = True
            End If

            ' An origin branch together with a destination entity marks an outgoing remito;
            ' reprinting it needs its own permission, and the tooltip says why when that
            ' permission is missing.
            If Me.Cls.Remito.sucursal_origen_id > 0 AndAlso Me.Cls.Remito.entidad_destino_id > 0 Then
                If ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                                  "REIMPRIMIR REMITO PROVEEDOR EGRESO", False, "", "Creado dinamicamente, agregar descripcion") Then
                    Me.btnRemReimprimir.Enabled = True
                    Me.btnRemReimprimir.ToolTipText = ""
                Else
                    Me.btnRemReimprimir.Enabled = False
                    Me.btnRemReimprimir.ToolTipText = "No tiene la autorización: REIMPRIMIR REMITO PROVEEDOR"
                End If
            ElseIf Me.Cls.Remito.tipo = "NFU" Then
                Me.btnRemReimprimir.Enabled = True
                Me.btnRemReimprimir.ToolTipText = ""
                Me.btnEnviarPorMail.Enabled = True
            ElseIf Not String.IsNullOrWhiteSpace(cfg_Configuracion.Param_REPORTE_COMPROBANTE_REMITO) Then
                Me.btnRemReimprimir.Enabled = True
                Me.btnRemReimprimir.ToolTipText = ""
            Else
                Me.btnRemReimprimir.Enabled = False
                Me.btnRemReimprimir.ToolTipText = "El remito no es de EGRESO, no se puede generar un Comprobante."
            End If

            Me.btnVerVencimientos.Visible = cfg_Configuracion.Param_USA_CONTROL_LOTE
            ' The lot and expiry view is enabled only when some line has a lot.
            Me.btnVerVencimientos.Enabled = Me.Cls.Remito.lst_RemitoLinea.Exists(Function(x) x.vLote <> "")

            ' The exclusion toggle applies only to non-annulled remitos that still have a product
            ' line with a quantity pending to be invoiced.
            If Not Me.Cls.Remito.anulado AndAlso Me.Cls.Remito.lst_RemitoLinea.Exists(Function(x) (x.producto_id > 0 OrElse x.producto_stk_id > 0) AndAlso x.v_CantPendienteIngr(False) > 0) Then
                Me.btnExcluirDelControlDeFactPend.Enabled = True

                If Me.Cls.Remito.excluir_control_factura = True Then
                    'Está Excluído => El texto del botón sugiere "incluir"
                    Me.btnExcluirDelControlDeFactPend.Text = "Incluir en el Control de Fact. Pend."
                    Me.btnExcluirDelControlDeFactPend.ToolTipText = "El Remito saldrá como pendiente de Carga de Factura, si tuviese, en los reportes correspondientes"
                Else
                    'No está Excluido => El texto del botón sugiere "Excluir"
                    Me.btnExcluirDelControlDeFactPend.Text = "Excluir del Control de Fact. Pend."
                    Me.btnExcluirDelControlDeFactPend.ToolTipText = "El Remito no saldrá como pendiente de Carga de Factura en los reportes correspondientes"
                End If
            Else
                ' When the toggle does not apply, its caption is reset to the "Excluir" wording so
                ' a stale "Incluir" text is not left behind.
                Me.btnExcluirDelControlDeFactPend.Text = "Excluir del Control de Fact. Pend."
                Me.btnExcluirDelControlDeFactPend.ToolTipText = ""
            End If
        End If

        ' With several rows selected, only invoicing can be enabled, and only if every selected
        ' remito is suitable.
        If Me.dgvRemitos.SelectedRows.Count > 1 Then
            ' Collects the bound remito of each selected row, in the order of SelectedRows.
            Dim rmtSel As List(Of remito) = Me.dgvRemitos.SelectedRows.Cast(Of Object).Select(Function(r As Object) CType(r, DataGridViewRow)).Select(Function(r As DataGridViewRow) CType(r.DataBoundItem, remito)).ToList
            ' Without the cross-branch permission, every selected remito must have the session
            ' branch as destination and either no origin branch or the session branch as origin.
            ' For example, a remito with origin 0 and destination equal to the session branch
            ' passes, while one with destination 4 blocks the whole selection.
            If Me.Cfg.generarFacturaAPartirDeRemito = Cfg_RemitosProveedor.cfg_generarFacturaAPartirDeRemito.Permitir AndAlso
                    (Not rmtSel.Exists(Function(x) (x.sucursal_origen_id > 0 And modEntities.ClsVariablesSesion.Instancia.Sucursal.id <> x.sucursal_origen_id) Or
                                                modEntities.ClsVariablesSesion.Instancia.Sucursal.id <> x.sucursal_destino_id) OrElse
                     modPermisos.ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                                          "GENERAR FACTURA-REMITO PROVEEDOR DESDE OTRA SUCURSAL", False, "", "Creado dinamicamente, agregar descripcion")) Then

                ' Sets Cls.Remito to each row in turn, so after the loop it refers to the last row
                ' checked, not to the row that was clicked.
                For Each Fila As DataGridViewRow In Me.dgvRemitos.SelectedRows
                    Me.Cls.Remito = CType(Fila.DataBoundItem, remito)
                    If (Not Me.Cls.Remito.anulado) AndAlso Me.Cls.Remito.vTipoXEntidad = "INGRESO" AndAlso Me.Cls.Remito.v_TieneLineasSinFactura AndAlso Not Me.Cls.Remito.vRemitoParcialAdic = remito.RemitoParcialAdic.SI Then
                        Me.btnGenerarFactura.Enabled = True
                        Me.btnGenerarFacturaPrueba.Enabled = True
                    Else
                        Me.btnGenerarFactura.Enabled = False
                        Me.btnGenerarFacturaPrueba.Enabled = False
                        ' The first unsuitable remito disables invoicing for the whole selection
                        ' and stops the loop.
                        Exit For
                    End If
                Next
            End If
            ' Continuing a partial remito works on one remito only, so it is always disabled for
            ' multi-selection.
            Me.btnSeguirCargandoRemito.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The line menu offers only the lot view, and only when exactly one grouped line is selected.
    ''' </summary>
    Private Sub cmsRemitoLinea_Opening(sender As Object, e As CancelEventArgs) Handles cmsRemitoLinea.Opening
        For Each Boton In cmsRemitoLinea.Items
            Boton.Enabled = False
        Next

        If Me.dgvRemitoLineaAgrupado.SelectedRows.Count = 1 Then
            Me.btnVerVencimientosRL.Visible = cfg_Configuracion.Param_USA_CONTROL_LOTE
            ' Checks the lines of the whole remito, not just the selected line, when deciding
            ' whether to enable the lot view.
            Me.btnVerVencimientosRL.Enabled = Me.Cls.Remito.lst_RemitoLinea.Exists(Function(x) x.vLote <> "")
        End If
    End Sub

    Private Sub btnGenerarFactura_Click(sender As Object, e As EventArgs) Handles btnGenerarFactura.Click
        ' ArmarListaRemito builds the remito list from the selected rows, so several remitos can
        ' go into one invoice. The third argument is True here and False in the test variant
        ' below; that is the only difference between the two handlers.
        Dim unaFactura As Form = modPermisos.ClsPermisos.loadForm(New FrmFacturaCompraCantidad(Me.Cls.Proveedor, Me.Cls.ArmarListaRemito(dgvRemitos.SelectedRows), True, ClsVariablesSesion.Instancia,
        False, False, False), True)
        ' Reloads and notifies the host only when the invoice form closes with OK.
        If unaFactura.ShowDialog = DialogResult.OK Then
            Me.btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded(1)
        End If
    End Sub

    Private Sub btnGenerarFacturaPrueba_Click(sender As Object, e As EventArgs) Handles btnGenerarFacturaPrueba.Click
        Dim unaFactura As Form = modPermisos.ClsPermisos.loadForm(New FrmFacturaCompraCantidad(Me.Cls.Proveedor, Me.Cls.ArmarListaRemito(dgvRemitos.SelectedRows), False, ClsVariablesSesion.Instancia,
        False, False, False), True)
        If unaFactura.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded(1)
        End If
    End Sub

    Private Sub btnRemNC_Click(sender As Object, e As EventArgs) Handles btnRemNC.Click, btnRemNCPrueba.Click
        ' One handler serves both credit note buttons. forceRemitoRemito is True for the real
        ' button and False only when the sender is the test button.
        Dim forceRemitoRemito As Boolean = sender.name <> Me.btnRemNCPrueba.Name

        Select Case Me.Cfg.tipoDeProducto
            ' For quantity products the registration form receives a clone of the current row's
            ' remito, so edits made in that form do not touch the object bound to the grid.
            Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                Dim ListaRemitos As New List(Of remito)
                ListaRemitos.Add(CType(dgvRemitos.CurrentRow.DataBoundItem, remito).Clone)

                Dim unaRemitoCantidad As Form = modPermisos.ClsPermisos.loadForm(New FrmRegistracionProv(Me.Cls.Proveedor, ListaRemitos, forceRemitoRemito, False, False), True)
                ' The tab and paint calls are made only when loadForm hands back the registration
                ' form itself.
                If TypeOf (unaRemitoCantidad) Is FrmRegistracionProv Then
                    CType(unaRemitoCantidad, FrmRegistracionProv).MostrarPestanias("MERCADERIA, gasto, remito")
                    CType(unaRemitoCantidad, FrmRegistracionProv).SinPintar()
                End If
                If unaRemitoCantidad.ShowDialog = DialogResult.OK Then
                    Me.btnBuscarRemitos_Click(Nothing, Nothing)
                    RaiseEvent RefreshNeeded(1)
                End If
            Case Else
                ' Other product types pass every selected row to the invoice form, with its last
                ' two flags set to True.
                Dim unaRemito As Form = modPermisos.ClsPermisos.loadForm(New FrmFacturaCompraCantidad(Me.Cls.Proveedor, Me.Cls.ArmarListaRemito(Me.dgvRemitos.SelectedRows), forceRemitoRemito, ClsVariablesSesion.Instancia, False, True, True), True)
                If unaRemito.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.btnBuscarRemitos_Click(Nothing, Nothing)
                    RaiseEvent RefreshNeeded(1)
                End If
        End Select
    End Sub

    Private Sub btnAnularRemito_Click(sender As Object, e As EventArgs) Handles btnAnularRemito.Click
        ' Checks the annul permission again at click time, then asks for confirmation. Either a
        ' failed check or a "No" leaves everything unchanged.
        If modPermisos.ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                                      "ANULAR_REMITO_DE_PROVEEDORES", True, "", "Creado dinamicamente, agregar descripcion") AndAlso
            MessageBox.Show("¿Está seguro de que desea anular el Remito Nro.: " & Me.Cls.Remito.num_remito & "?" _
            , "Anular Remito", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            ' This stock helper works on the same remito object that is selected in the grid.
            Dim ClsRem As New modStock.ClsRemito

            ClsRem.Remito = Me.Cls.Remito

            Dim mensajeError As String = ""
            Dim seCreoElRto As Boolean = False
            'Arma la transacción para toda la operación
            Me.Cls.IniciarTrn()
            Try
                'Mueve el stock
                Select Case Me.Cfg.tipoDeProducto
                    Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                        If Me.Cls.Remito.vRemitoParcialAdic = modEntities.remito.RemitoParcialAdic.SI Then
                            ClsRem.AnularRemitoSinMovimientos()
                        Else
                            ClsRem.AnularRemitoCantidad(False, True)
                        End If
                    Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_STK
                        ClsRem.AnularRemitoStock(False)
                    Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_STK_Y_CANTIDAD
                        Dim clsProdExi As New modStock.ClsProductoExistencia

                        If Me.Cls.Remito.vRemitoParcialAdic = modEntities.remito.RemitoParcialAdic.SI Then
                            ClsRem.AnularRemitoSinMovimientos()
                        Else
                            ' This path can report a problem through mensajeError without raising
                            ' an exception; that text is shown after the commit as a web-sales
                            ' upload warning.
                            clsProdExi.AnularRemitoProveedorExistencia(Me.Cls.Remito, mensajeError)
                        End If
                End Select

                Me.Cls.gettrn.Commit()

                ' Set only after a successful commit, so the success message and the reload below
                ' never follow a rollback.
                seCreoElRto = True
            Catch ex As Exception
                ' Any exception in the reversal rolls the whole operation back and shows the error
                ' text.
                Me.Cls.gettrn.Rollback()

                MessageBox.Show("Error al intentar anular el remito." & ControlChars.NewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            'finalmente , el resultado de la operación
            If seCreoElRto = True Then
                ' A non-empty mensajeError means the stock change was saved but the web-sales
                ' update failed.
                If Not String.IsNullOrWhiteSpace(mensajeError) Then
                    MessageBox.Show("El stock se actualizó en el sistema, pero no se pudo subir al sistema de Venta Web." & ControlChars.NewLine & mensajeError)
                End If

                MessageBox.Show("El Remito Nro.: " & ClsRem.Remito.num_remito & " se ha anulado con éxito.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.btnBuscarRemitos_Click(Nothing, Nothing)
                ' Code 2 tells the host that a remito was annulled.
                RaiseEvent RefreshNeeded(2)
            End If
        End If
    End Sub

    Private Sub btnModificarRemito_Click(sender As Object, e As EventArgs) Handles btnModificarRemito.Click
        If modPermisos.ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                                      "MODIFICAR REMITO PROVEEDOR",
                                                      True, "", "Creado dinamicamente, agregar descripcion") Then
            ' The remito form receives the current remito directly, and the list is reloaded only
            ' when that form returns OK.
            If New modStock.FrmModificarRemito(modEntities.ClsVariablesSesion.Instancia, Cls.Remito).ShowDialog _
                = DialogResult.OK Then
                Me.btnBuscarRemitos_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub btnVerVencimientos_Click(sender As Object, e As EventArgs) Handles btnVerVencimientos.Click
        ' Opens the lot detail for every line of the current remito.
        If Me.dgvRemitos.CurrentRow.DataBoundItem IsNot Nothing Then
            ' The line list is set to Nothing just before it is read, so the dialog gets whatever
            ' the property returns after that reset, not the list held before.
            Me.Cls.Remito.lst_RemitoLinea = Nothing

            modPermisos.ClsPermisos.loadForm(New modStock.DlgProductoLoteDetalle(Nothing, Nothing, Nothing, Nothing,
                                                                                 Me.Cls.Remito.lst_RemitoLinea), True).Show()
        End If
    End Sub

    ''' <summary>
    ''' Opens the lot detail only for the lines of the product in the selected grouped row.
    ''' </summary>
    Private Sub btnVerVencimientosRL_Click(sender As Object, e As EventArgs) Handles btnVerVencimientosRL.Click
        If Me.dgvRemitoLineaAgrupado.CurrentRow.DataBoundItem IsNot Nothing Then
            Me.Cls.Remito.lst_RemitoLinea = Nothing
            Dim aux As New List(Of remito_linea)
            ' Matches lines by producto_id through late binding on the grouped row's view model,
            ' so lines with another producto_id are left out.
            aux = Me.Cls.Remito.lst_RemitoLinea.FindAll(Function(x) x.producto_id = dgvRemitoLineaAgrupado.CurrentRow.DataBoundItem.producto_id).ToList
            modPermisos.ClsPermisos.loadForm(New modStock.DlgProductoLoteDetalle(Nothing, Nothing, Nothing, Nothing, aux), True).Show()
        End If
    End Sub

    ''' <summary>
    ''' Toggles whether the remito counts as pending invoice. The direction comes from the button
    ''' caption that cmsRemito_Opening set from excluir_control_factura.
    ''' </summary>
    Private Sub btnExcluirDelControlDeFactPend_Click(sender As Object, e As EventArgs) _
        Handles btnExcluirDelControlDeFactPend.Click
        If Me.dgvRemitos.CurrentRow.DataBoundItem IsNot Nothing AndAlso
            modPermisos.ClsPermisos.EstaAutorizadoPara(modEntities.ClsVariablesSesion.Instancia.Usuario,
                                                       "EXCLUIR CONTROL FACTURA PENDIENTE", True, "", "Creado dinamicamente, agregar descripcion") Then
            Dim msg As String = ""
            Dim excluir As Boolean = False

            ' A caption containing "EXCLUIR" means the remito is included now and will be
            ' excluded; any other caption reverses it.
            If Me.btnExcluirDelControlDeFactPend.Text.ToUpper.Contains("EXCLUIR") Then
                'Cuando el texto de la opción sugiere "excluir", se pregunta si realmente se quiere excluir
                msg = "¿Está seguro que desea excluir el Remito del control de Facturas Pendientes? El mismo no va a " _
                    & "aparecer en los reportes correspondientes."
                excluir = True
            Else
                'Cuando el texto de la opción sugiere "incluir", se pregunta si realmente se quiere incluir
                msg = "¿Está seguro que desea incluir el Remito en el control de Facturas Pendientes? El mismo va a " _
                    & "aparecer en los reportes correspondientes."
                excluir = False
            End If

            ' The default button is No, so pressing Enter does not change the remito.
            If MessageBox.Show(msg, "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' The flag is written through Cls, and the grid is reloaded only on success.
                If Me.Cls.ExcluirControlFactPendientes(Me.Cls.Remito, excluir) Then
                    MessageBox.Show("La operación se realizó con éxito.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.btnBuscarRemitos_Click(Nothing, Nothing)
                Else
                    MessageBox.Show("La operación no se pudo realizar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public and shared by the normal and the NFU items; the NFU item is hidden unless the project
    ''' setting is NORTARIO. A branch with no deposits cannot receive, so nothing opens in that
    ''' case.
    ''' </summary>
    Public Sub btnRemitoIngreso_Click(sender As Object, e As EventArgs) Handles btnRemitoIngreso.Click, btnRemitoIngresoNFU.Click
        If ClsEnumerados.Instancia.lst_DepositoSucursal.Count = 0 Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim remitoNFU As Boolean = False
            Dim unRemito As Form
            Dim VariablesSesion = modEntities.ClsVariablesSesion.Instancia

            ' NFU is decided by which item was clicked. Only the NORTARIO branch and the existencia
            ' branch forward the flag. The other forms ignore it.
            If sender Is Me.btnRemitoIngresoNFU Then
                remitoNFU = True
            End If

            ' Precedence runs from project-specific forms to the generic choice. The first
            ' matching condition wins, so a project with valued remitos set to 0 gets the price
            ' form whatever its product type.
            If Me.Cfg.utilizaRemitosValorizados = 0 AndAlso Me.Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.DISTRIBUIDORA_BELVITIX Then
                unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngStkPrecio(Me.Cls.Proveedor, Nothing), True)
            ElseIf Me.Cfg.tipoDeProducto = 0 AndAlso Me.Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.NORTARIO Then
                unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoProductoStk(Me.Cls.Proveedor, remitoNFU), True)
            ElseIf Me.Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.SR_JALRAVIO Then
                unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoCantidad(VariablesSesion, Me.Cls.Proveedor, False), True)
            Else
                ' The generic choice reads the product type from the session's cfg, not from
                ' Me.Cfg: 0 opens the stock-item form, 1 the quantity form, and any other value
                ' the existence form.
                Select Case VariablesSesion.cfg.tipoDeProducto
                    Case 0
                        unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoProductoStk(Me.Cls.Proveedor, False), True)
                    Case 1
                        unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoCantidad(VariablesSesion, Me.Cls.Proveedor, False), True)
                    Case Else
                        unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoExistencia(True, Me.Cls.Proveedor, Nothing, Nothing, Nothing, remitoNFU), True)
                End Select
            End If

            ' Reloads and notifies the host only when the entry form returns OK.
            If unRemito.ShowDialog = DialogResult.OK Then
                Me.btnBuscarRemitos_Click(Nothing, Nothing)
                RaiseEvent RefreshNeeded(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public so the host can trigger it. Quantity products use FrmRemito; any other type uses the
    ''' existence form, with False as its first argument where the incoming entry passes True.
    ''' </summary>
    Public Sub btnRemitoEgreso_Click(sender As Object, e As EventArgs) Handles btnRemitoEgreso.Click
        Dim unRemito As Form

        Select Case Cfg.tipoDeProducto
            Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemito(Me.Cls.Proveedor, Nothing, Nothing), True)
            Case Else
                unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoExistencia(False, Me.Cls.Proveedor, Nothing, Nothing, Nothing, False), True)
        End Select

        If unRemito.ShowDialog = DialogResult.OK Then
            Me.btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded(1)
        End If
    End Sub

    Public Sub btnRemitoIngresoConciliar_Click(sender As Object, e As EventArgs) Handles btnRemitoIngresoConciliar.Click
        ' This checks the branch's deposit id string rather than the deposit list used by the
        ' other entry buttons, but the message is the same.
        If modEntities.ClsVariablesSesion.Instancia.Sucursal.StringIdsDepositosSucursal = "" Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The quantity entry form opened with True as its last argument is the reconcile
            ' variant; the normal quantity entry passes False.
            If modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoCantidad(modEntities.ClsVariablesSesion.Instancia, Me.Cls.Proveedor, True), True).ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.btnBuscarRemitos_Click(Nothing, Nothing)
                RaiseEvent RefreshNeeded(1)
            End If
        End If
    End Sub

    Private Sub dtpHasta_ValueChanged(sender As Object, e As EventArgs) Handles dtpHasta.ValueChanged
    End Sub

    Private Sub dtpDesde_ValueChanged(sender As Object, e As EventArgs) Handles dtpDesde.ValueChanged
    End Sub

    ''' <summary>
    ''' Pinta los remitos en forma diferenciada, según su estado
    ''' </summary>
    Public Sub PintarRemitosAnulados()
        ' Colors annulled rows only when they are listed, which is only when the checkbox is fully
        ' checked. The style is set on each row's own DefaultCellStyle, so it overrides the grid
        ' default.
        If Me.cbxRemitosAnulados.CheckState = CheckState.Checked Then
            For Each Fila As DataGridViewRow In Me.dgvRemitos.Rows
                ' Every bound item in this grid is a remito, so the row's DataBoundItem is taken
                ' as a remito directly.
                Dim fac As remito = Fila.DataBoundItem
                If fac.anulado Then
                    With Fila.DefaultCellStyle
                        .ForeColor = COLOR_ANULACION
                        .SelectionForeColor = COLOR_ANULACION
                    End With
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Repaints after every sort, including the one in btnBuscarRemitos_Click.
    ''' </summary>
    Private Sub dgvRemitos_Sorted(sender As Object, e As EventArgs) Handles dgvRemitos.Sorted
        Me.PintarRemitosAnulados()
    End Sub

    ''' <summary>
    ''' Shared by reprint and mail; the mail flag is True only when the sender is the mail item.
    ''' </summary>
    Private Sub btnRemReimprimir_Click(sender As Object, e As EventArgs) Handles btnRemReimprimir.Click, btnEnviarPorMail.Click
        If Me.dgvRemitos.CurrentRow IsNot Nothing Then
            Dim EnviarMail As Boolean = sender Is btnEnviarPorMail
            ' The configured remito report is passed only for incoming remitos; outgoing ones get
            ' an empty report name.
            Me.Cls.ImprimirRemito(EnviarMail, If(Me.Cls.Remito.vTipoXEntidad = "INGRESO", cfg_Configuracion.Param_REPORTE_COMPROBANTE_REMITO, ""))
        End If
    End Sub

    ''' <summary>
    ''' With False, only the "NUEVO" hotkey for invoicing is registered. With True, key handling and
    ''' the basic hotkeys are added first, on the form that contains the tab.
    ''' </summary>
    Private Sub ColocarHotKeys(agregarTodo As Boolean)
        If agregarTodo Then
            ClsEst.ManejarKeyDown(Me.tbpRemitos.FindForm, True)
            ClsEst.HotKeysBasicas(Me.tbpRemitos, Me.tbpRemitos.FindForm)
        End If

        ClsEst.AddHotKey(Me.tbpRemitos.FindForm, Me.btnGenerarFactura, "NUEVO", "Generar Factura")
    End Sub

    ''' <summary>
    ''' The re-entry form works on a clone of the current row's remito. Code 3 tells the host that
    ''' products were re-entered.
    ''' </summary>
    Private Sub btnReingresarProductos_Click(sender As Object, e As EventArgs) Handles btnReingresarProductos.Click
        Dim frm As Form = modPermisos.ClsPermisos.loadForm(New modStock.FrmReingresarProductos(CType(Me.dgvRemitos.CurrentRow.DataBoundItem, remito).Clone), True)
        If frm.ShowDialog = DialogResult.OK Then
            Me.btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded(3)
        End If
    End Sub

    Private Sub btnModificarObservaciones_Click(sender As Object, e As EventArgs) Handles btnModificarObservaciones.Click
        If Me.dgvRemitos.CurrentRow IsNot Nothing Then
            Dim remito As modEntities.remito = Me.dgvRemitos.CurrentRow.DataBoundItem
            ' The allowed length comes from the observaciones column of the remito table, so the
            ' input dialog cannot exceed what the column holds.
            Dim largoColumObservacion As Decimal = ClsEnumerados.Instancia.getLengthColumn("remito", "observaciones")
            Dim FrmObservaciones As New FrmIngresar("", "Observaciones", remito.observaciones, "S"c, largoColumObservacion, False, False)

            If FrmObservaciones.ShowDialog = DialogResult.OK Then
                ' Tag holds the text entered in the dialog. Non-empty text is saved at once, while
                ' an empty text needs a second confirmation, because it erases the existing note.
                If FrmObservaciones.Tag.Length > 0 Then
                    remito.observaciones = FrmObservaciones.Tag
                    ' Saves through Cls's connection with no transaction, then reloads so the grid
                    ' shows the new text.
                    remito.Update(Cls.getConn, Nothing)
                    Me.btnBuscarRemitos_Click(Nothing, Nothing)
                Else
                    If MessageBox.Show("¿Esta seguro que desea guardar una observación vacía?", "Guardar observaciones Remito", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        remito.observaciones = FrmObservaciones.Tag
                        remito.Update(Cls.getConn, Nothing)
                        Me.btnBuscarRemitos_Click(Nothing, Nothing)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' While a number is typed, the date pickers are disabled; btnBuscarRemitos_Click still checks
    ''' and sends both dates along with the number.
    ''' </summary>
    Private Sub txtNumero_TextChanged(sender As Object, e As EventArgs) Handles txtNumero.TextChanged
        If Me.txtNumero.TextLength > 0 Then
            Me.dtpDesde.Enabled = False
            Me.dtpHasta.Enabled = False
        Else
            Me.dtpDesde.Enabled = True
            Me.dtpHasta.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sends the products of the current remito's lines to the web-sales service. It shows a
    ''' progress form while a background task works, then reports the result.
    ''' </summary>
    Private Sub btnZalritix_Click(sender As Object, e As EventArgs) Handles btnSimpleCommerce.Click
        If cfg_Configuracion.Param_USA_VENTA_WEB_SIMPLECOMMERCE AndAlso Cls.Remito IsNot Nothing Then
            ' Replaced at once by the progress form that the helper returns.
            Dim fActualizando As New Form
            fActualizando = modFunciones.FuncUtiles.CargarBarraDeProgreso("Se están actualizando los datos en la web...")

            Dim mensajeError As String = ""
            Dim mensajeResultado As String = ""

            Dim tskGrabar As Task = New Task(Sub()
                                                 ' Takes the lines with a product or stock product
                                                 ' and groups them by product id, using the stock
                                                 ' item's product when producto_id is 0. It keeps one
                                                 ' product per group, taken from the group's first
                                                 ' line. For example, two lines with producto_id 7
                                                 ' and a stock line whose item belongs to product 7
                                                 ' give a single product 7.
                                                 Dim ProductoActualizar As List(Of producto) = Me.Cls.Remito.lst_RemitoLinea.Where(Function(x) x.producto_id > 0 Or x.producto_stk_id > 0).GroupBy(Function(x) If(x.producto_id > 0, x.producto_id, x.Producto_Stk.producto_id), Function(idProd, a) New With {idProd, .Group = a}).Select(Function(a) If(a.Group.First.producto_id > 0, a.Group.First.Producto, a.Group.First.Producto_Stk.Producto)).ToList()

                                                 ' Fills mensajeError when the service reports a
                                                 ' problem; an empty text counts as full success.
                                                 modWebServices.api_zalritix.SendProducts(ProductoActualizar, mensajeError)

                                                 ' Both branches set mensajeResultado, so after a
                                                 ' completed task it is never empty and the closing
                                                 ' message is always shown.
                                                 If String.IsNullOrWhiteSpace(mensajeError) Then
                                                     mensajeResultado = "Se enviaron correctamente todos los productos al sistema de Venta Web."
                                                 Else
                                                     mensajeResultado = "No se pudieron subir al sistema de Venta Web los datos de uno o varios productos. Detalle: " &
                                                         ControlChars.NewLine & ControlChars.NewLine &
                                                         mensajeError & ControlChars.NewLine & ControlChars.NewLine
                                                 End If


                                                 For Each producto As producto In ProductoActualizar
                                                     If producto.padre_producto_id > 0 Then
                                                         ' Each parent send has its own error text. A parent
                                                         ' failure is added to mensajeError, which chooses
                                                         ' the icon of the final message.
                                                         Dim errorPadre As String = ""
                                                         modWebServices.api_zalritix.SendProduct(producto.PadreProducto,
                                                                                                 errorPadre)
                                                         If Not String.IsNullOrWhiteSpace(errorPadre) Then
                                                             mensajeResultado &= String.Format("No se pudieron subir al sistema de Venta Web los datos del Producto Padre {0}. " &
                                                                                               "Detalle: ", producto.PadreProducto.descripcion) & ControlChars.NewLine & ControlChars.NewLine & errorPadre
                                                             mensajeError &= errorPadre
                                                         End If
                                                     End If
                                                 Next

                                                 ' Products with no sale price or no image file are
                                                 ' listed, because they will not be visible on the
                                                 ' web even if they were sent.
                                                 Dim ProductosQueNoSubioPrecioOImg = ProductoActualizar.FindAll(Function(x) x.vPrecioVta = 0 OrElse Not x.vLstFotos.Exists(Function(y) y.vEsImagen))
                                                 Dim NombreProductos As String = String.Join(" | ", ProductosQueNoSubioPrecioOImg.Select(Function(x) x.descripcion))

                                                 If ProductosQueNoSubioPrecioOImg.Any Then
                                                     mensajeResultado &= String.Format("Los siguientes productos no estarán visibles porque no poseen precio o imágenes: {0}.", NombreProductos)
                                                 End If
                                             End Sub)
            ' The lambda writes to mensajeError and mensajeResultado, which are read only after
            ' the loop below sees that the task has finished.
            tskGrabar.Start()
            ' The task runs off the UI thread while DoEvents keeps the progress form painting. A
            ' faulted task ends the wait; the progress form is closed and the error is shown.
            While tskGrabar.Status <> TaskStatus.RanToCompletion AndAlso Not tskGrabar.IsFaulted
                Application.DoEvents()
            End While

            ' Closed before any message box, whether the task finished or faulted.
            modFunciones.FuncUtiles.CerrarBarraDeProgreso(fActualizando)

            If tskGrabar.IsFaulted Then
                ' Shows the innermost exception message, not the aggregate wrapper.
                MessageBox.Show("No se pudieron subir los datos al sistema de Venta Web." & ControlChars.NewLine & tskGrabar.Exception.GetBaseException.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            If Not String.IsNullOrWhiteSpace(mensajeResultado) Then
                ' The icon is Exclamation when any product or parent send failed, and Information
                ' otherwise.
                MessageBox.Show($"{mensajeResultado}.", "Atención", MessageBoxButtons.OK,
                                IIf(Not String.IsNullOrWhiteSpace(mensajeError), MessageBoxIcon.Exclamation, MessageBoxIcon.Information))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order-number column keeps its values for sorting, but its text is painted in the
    ''' background color so it does not show, selected or not.
    ''' </summary>
    Private Sub dgvRemitoLineaAgrupado_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvRemitoLineaAgrupado.CellFormatting
        If Me.dgvRemitoLineaAgrupado.Columns(e.ColumnIndex).Name = NameOf(Me.colNroOrden) Then
            If Me.dgvRemitoLineaAgrupado.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing Then
                e.CellStyle.ForeColor = e.CellStyle.BackColor
                e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
            End If
        End If

    End Sub

    ''' <summary>
    ''' The type column is shown when any remito in the loaded list, including annulled ones that
    ''' may be filtered out, has a non-empty type.
    ''' </summary>
    Private Sub dgvRemitos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvRemitos.DataBindingComplete
        Me.colTipo.Visible = Me.Cls.lstRemitos.Exists(Function(x) x.tipo <> "")

        For Each Fila As DataGridViewRow In Me.dgvRemitos.Rows
            ' Partial remitos get a dark gray background in both normal and selected state, so
            ' they stand out from finished ones.
            If CType(Fila.DataBoundItem, remito).vRemitoParcialAdic = remito.RemitoParcialAdic.SI Then
                Fila.DefaultCellStyle.BackColor = System.Drawing.Color.DarkGray
                Fila.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.DarkGray
            End If
        Next
    End Sub

    ''' <summary>
    ''' Continues loading the selected partial remito. The form is chosen in the same order as for a
    ''' new incoming remito, but each constructor receives the existing remito.
    ''' </summary>
    Private Sub btnSeguirCargandoRemito_Click(sender As Object, e As EventArgs) Handles btnSeguirCargandoRemito.Click
        If modEntities.ClsEnumerados.Instancia.lst_DepositoSucursal.Count = 0 Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim unRemito As Form = Nothing

            If Not (Me.Cfg.utilizaRemitosValorizados = 0 AndAlso Me.Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.DISTRIBUIDORA_BELVITIX) Then
                If Me.Cfg.tipoDeProducto = 0 AndAlso Me.Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.NORTARIO Then
                    unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoProductoStk(Me.Cls.Remito, Me.Cls.Proveedor, False), True)
                ElseIf Me.Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.SR_JALRAVIO Then
                    ' This branch passes no supplier and False, while the generic quantity branch
                    ' below passes the supplier and True.
                    unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoCantidad(Me.Cls.Remito, Nothing, False), True)
                Else
                    ' Like the new-remito path, this switches on the session cfg product type, not
                    ' on Me.Cfg.
                    Select Case modEntities.ClsVariablesSesion.Instancia.cfg.tipoDeProducto
                        Case 0
                            unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoProductoStk(Me.Cls.Remito, Me.Cls.Proveedor, True), True)
                        Case 1
                            unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoIngresoCantidad(Me.Cls.Remito, Me.Cls.Proveedor, True), True)
                        Case Else
                            unRemito = modPermisos.ClsPermisos.loadForm(New modStock.FrmRemitoExistencia(Me.Cls.Remito, "", True, Cls.Proveedor, False), True)
                    End Select
                End If

            End If

            ' The valued-remitos branch above opens no form, so unRemito stays Nothing there.
            If unRemito IsNot Nothing AndAlso unRemito.ShowDialog = DialogResult.OK Then
                Me.btnBuscarRemitos_Click(Nothing, Nothing)
                RaiseEvent RefreshNeeded(1)
            End If
        End If
    End Sub

    Private Sub QuitarHotKeys()
        ClsEst.ManejarKeyDown(Me.tbpRemitos.FindForm, False)
    End Sub

    ''' <summary>
    ''' When the remito tab becomes selected, the list is reloaded and the full hotkeys are added.
    ''' When another tab is chosen, grouping is reset and key handling is removed. The sender is
    ''' ignored; the tab page's parent is read instead.
    ''' </summary>
    Public Sub tbcPestanias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcRemitos.SelectedIndexChanged
        If CType(Me.tbpRemitos.Parent, TabControl).SelectedTab Is Me.tbpRemitos Then
            Me.btnBuscarRemitos_Click(Nothing, Nothing)
            ColocarHotKeys(True)
        Else
            ' Forcing grouping here means the view starts grouped the next time the tab is opened.
            Me.chkAgruparPorProducto.Checked = True
            QuitarHotKeys()
        End If
    End Sub
End Class
