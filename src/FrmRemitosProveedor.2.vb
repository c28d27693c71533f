' Manages a tab of supplier delivery notes (remitos). It searches them for one supplier by date
' range, branch, number and direction, lists them, and shows the selected note's lines either
' grouped by product or as single movements. Every refresh goes through btnBuscarRemitos_Click,
' which fills Cls.lstRemitos and rebinds bgsRemitos. Selecting a row sets Cls.Remito, which the
' context-menu actions then read. The menu's Opening handler first disables every item and then
' re-enables only what the note's state, the session branch, the configuration and the user's
' permissions allow.
Imports System.ComponentModel
Imports modComunicacion
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modPermisos
Imports modReportes
Imports modStock
Imports modTesoreria

Public Class FrmRemitosProveedor

    ''' <summary>
    ''' Feeds dgvRemitos. It is bound to the grid only once a search returns rows, and its
    ''' DataSource is cleared when a search comes back empty.
    ''' </summary>
    Private bgsRemitos As New BindingSource
    ''' <summary>
    ''' Lines of the selected remito grouped by product. Only one of this source and
    ''' bgsRemitoMovimiento holds data at a time; the other is set to Nothing.
    ''' </summary>
    Private bgsRemitoLineaAgrupado As New BindingSource
    ''' <summary>
    ''' Lines of the selected remito as single movements. It is filled only when grouping by product
    ''' is unchecked.
    ''' </summary>
    Private bgsRemitoMovimiento As New BindingSource

    ''' <summary>
    ''' Foreground colour that PintarRemitosAnulados gives to annulled remitos, for both normal and
    ''' selected rows.
    ''' </summary>
    Dim COLOR_ANULACION As Color = Color.Red
    ''' <summary>
    ''' Captured in Load from the grid's default cell foreground colour, before any row gets its own
    ''' style.
    ''' </summary>
    Private COL_BACK As Color
    ''' <summary>
    ''' Captured in Load from the grid's default selection foreground colour.
    ''' </summary>
    Private COL_SEL_BACK As Color

    ''' <summary>
    ''' Raised after an action changes data, so the host can reload other views. Handlers here pass
    ''' "1" after creating or invoicing, "2" after annulling and "3" after re-entering products.
    ''' </summary>
    Public Event RefreshNeeded(ByVal Motivo As String)
    ''' <summary>
    ''' Holds the search results (lstRemitos), the selected remito (Remito), the supplier and the
    ''' configuration. It also owns the connection and transaction that the handlers below use.
    ''' </summary>
    Private Cls As New ClsRemitosProveedor
    ''' <summary>
    ''' Must be assigned before Load runs, because Load copies it into Cls and uses it to decide
    ''' which buttons exist and which forms open.
    ''' </summary>
    Public Property Cfg As New Cfg_RemitosProveedor

    Dim ClsEst As New ClsEstilo
    Dim desde As DateTime
    Dim hasta As DateTime

    ''' <summary>
    ''' Id of the last remito that selection handling processed. A search that finds nothing resets
    ''' it to 0.
    ''' </summary>
    Private remitoAnteriorSeleccionadoId As Integer = 0

    ''' <summary>
    ''' Stores the session object in the shared ClsVariablesSesion.Instancia, so every later
    ''' permission and branch check in this form reads this session.
    ''' </summary>
    Public Sub New(ByVal Proveedor As proveedor, ByVal VariableDeSesion As ClsVariablesSesion)
        ' Llamada necesaria para el Diseñador.
        Me.InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ClsVariablesSesion.Instancia = VariableDeSesion
        ' Every form this tab opens, and every search, is scoped to this supplier.
        Cls.Proveedor = Proveedor
    End Sub

    Public Sub Iniciar()
        ' Runs the Load handler directly, for hosts that use the form's controls (for example
        ' through Pestaña) without showing the form itself.
        Call FrmRemitosProveedor_Load(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Points the list at one remito. It narrows both dates to that remito's date, picks the
    ''' direction from which entity is set, searches, and selects the matching row.
    ''' </summary>
    Public Sub UbicarRemito(ByVal unRemito As remito)
        Me.dtpDesde.Value = unRemito.fechahora
        Me.dtpHasta.Value = unRemito.fechahora
        ' Sets the branch filter to value 0 instead of the session branch, so the search below is
        ' not limited to the branch used at load.
        cbxSucursales.SelectedValue = 0
        ' A remito with an origin entity came from a supplier and is listed under INGRESO. One
        ' with a destination entity goes to a supplier and is listed under EGRESO. If neither is
        ' set, the current direction stays.
        If unRemito.entidad_origen_id > 0 Then
            cbxTipoRemito.Text = "de INGRESO"
        ElseIf unRemito.entidad_destino_id > 0 Then
            cbxTipoRemito.Text = "de EGRESO"
        End If
        Call btnBuscarRemitos_Click(Nothing, Nothing)

        ' Clears the selection left by the search, so that only the target row ends up selected.
        For Each r As DataGridViewRow In dgvRemitos.SelectedRows
            r.Selected = False
        Next
        For Each r As DataGridViewRow In dgvRemitos.Rows
            ' Matches on id because the grid holds the remito objects loaded by the new search,
            ' not the instance passed in.
            If DirectCast(r.DataBoundItem, remito).id = unRemito.id Then
                r.Selected = True
                ' Setting CurrentCell makes the row current and scrolls it into view. The
                ' selection handler reads CurrentRow, so this is what lets it load this remito.
                dgvRemitos.CurrentCell = r.Cells(Me.numeroRemitoCol.Index)
                Exit For
            End If
        Next
        ' Called explicitly so the detail grids show the target remito even if no SelectionChanged
        ' event fired while the rows were changed above.
        Call dgvRemitos_SelectionChanged(Nothing, Nothing)
    End Sub

    Public ReadOnly Property Pestaña As TabPage
        Get
            ' The tab page that holds the whole remitos UI, so a host can place it in its own
            ' TabControl.
            Return tbpRemitos
        End Get
    End Property

    ''' <summary>
    ''' Lets other forms ask for a refresh of this list after they change data. It simply reruns the
    ''' search.
    ''' </summary>
    Public Sub RefrescarOrdenesEntrega()
        Call btnBuscarRemitos_Click(Nothing, Nothing)
    End Sub

    Public Sub FrmRemitosProveedor_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call ClsEst.AplicarEstilo(Me, False)
        Call ColocarHotKeys(False)

        btnRemReimprimir.Image = My.Resources.Resources.print

        ' Must happen before the first search at the end of Load, because the search goes through
        ' Cls.
        Cls.Cfg = Cfg
        COL_BACK = Me.dgvRemitos.DefaultCellStyle.ForeColor
        COL_SEL_BACK = Me.dgvRemitos.DefaultCellStyle.SelectionForeColor

        ' Columns are defined in the designer; turning off auto-generation stops every public
        ' property of remito and the line view model from becoming a column.
        Me.dgvRemitos.AutoGenerateColumns = False
        Me.dgvRemitoLineaAgrupado.AutoGenerateColumns = False
        Me.dgvRemitoMovimiento.AutoGenerateColumns = False

        Me.dgvRemitoLineaAgrupado.DataSource = Me.bgsRemitoLineaAgrupado
        Me.dgvRemitoMovimiento.DataSource = Me.bgsRemitoMovimiento

        ' The amount column appears only when valued remitos are enabled; under NO it keeps its
        ' designer state.
        Select Case Cfg.utilizaRemitosValorizados
            Case Cfg_RemitosProveedor.cfg_utilizaRemitosValorizados.NO

            Case Cfg_RemitosProveedor.cfg_utilizaRemitosValorizados.SI
                Me.importeRemitoCol.Visible = True
        End Select

        'CAMBIAR FECHAS PARA QUE MUESTRE DE FECHA PARTIDA HACIA DELANTE Y LA FECHA DE HOY PARA ATRAS
        Call modEntities.parametro.GetBusquedaInicialDesdeHasta(Me.dtpDesde.Value, Me.dtpHasta.Value, "Remitos Proveedor", 4)
        ' Index 0 is INGRESO. The search handler maps index 0 to INGRESO and any other index to
        ' EGRESO.
        Me.cbxTipoRemito.SelectedIndex = 0
        modEntities.sucursal.SetComboBox(Me.cbxSucursales, False, True, False)
        ' Starts the branch filter on the session's branch. UbicarRemito later overrides this with
        ' 0.
        Me.cbxSucursales.SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id

        ' Hides actions that some project configurations do not use. The first project value
        ' changes nothing here.
        Select Case Cfg.proyecto
            Case Cfg_RemitosProveedor.cfg_proyecto.DISTRIBUIDORA_BELVITIX

            Case Cfg_RemitosProveedor.cfg_proyecto.EL_NONO
                btnRemitoEgreso.Visible = False
                btnRemReimprimir.Visible = False
                btnRemNC.Visible = False
                btnRemNCPrueba.Visible = False
                Me.btnReingresarProductos.Visible = False

            Case Cfg_RemitosProveedor.cfg_proyecto.SR_JALRAVIO
                Me.btnRemitoEgreso.Visible = False

        End Select

        ' The conciliation entry needs both the product-quantity mode and the permission. Without
        ' both, the entry and its separator are removed from the drop-down, not just hidden, so
        ' that no empty separator is left behind.
        If Not (Cfg.tipoDeProducto = Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD And ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "REMITOS CONCILIAR STOCK")) Then
            Me.tsddBtnAgregar.DropDownItems.Remove(Me.btnRemitoIngresoConciliar)
            Me.tsddBtnAgregar.DropDownItems.Remove(Me.tssSeparadorRemIngConc)
        Else
            Me.btnRemitoIngresoConciliar.Visible = True
        End If

        Me.btnModificarObservaciones.Enabled = True

        ' When the stock-product filter parameter is "1", the filter panel is shown. Otherwise the
        ' panel is collapsed and grouping by product is forced on.
        If parametro.GetValor("CHECK FILTRO PRODUCTO STK ID") = "1" Then
            Me.spcDcha.Panel1Collapsed = False
        Else
            Me.spcDcha.Panel1Collapsed = True
            Me.chkAgruparPorProducto.Checked = True
        End If

        Me.GridFinder1.Grilla = Me.dgvRemitos

        ' The supplier-catalog parameter decides whether the supplier's own product code column is
        ' shown. The search handler reads the same parameter to decide whether to pass the
        ' supplier along.
        If parametro.GetValor("USA CATALOGO PROVEEDOR", "0", "1=El sistema guarda en la tabla producto_calculo la relación entre productos y proveedores, con los costos y códigos que éstos manejan. 0=No lo usa, y el código de proveedor se toma de la tabla Producto.") = "1" Then
            colCodProvCatalogo.Visible = True
        Else
            colCodProvCatalogo.Visible = False
        End If

        ' The NFU entry button shows only for one project value. Its click is handled by
        ' btnRemitoIngreso_Click, which checks the sender.
        Me.btnRemitoIngresoNFU.Visible = (Cfg_RemitosProveedor.cfg_proyecto.NORTARIO = Cfg.proyecto)

        ' Exactly one detail panel stays visible: the grouped grid when grouping is checked, the
        ' movements grid otherwise.
        splDetalleRemito.Panel1Collapsed = Not chkAgruparPorProducto.Checked
        splDetalleRemito.Panel2Collapsed = chkAgruparPorProducto.Checked

        ' Runs the first search only after the filters, columns and panels above are set, since
        ' the search reads them.
        Call btnBuscarRemitos_Click(Nothing, Nothing)
    End Sub

    Private Sub FrmRemitosProveedor_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Passes the tab's parent TabControl. The handler searches and adds hotkeys only if the
        ' remitos tab is the selected one.
        Call tbcPestanias_SelectedIndexChanged(tbpRemitos.Parent, New EventArgs)
    End Sub

    ''' <summary>
    ''' The single refresh path. The date check happens first, even though the pickers are disabled
    ''' while a number is typed. Every run forces grouping by product back on, so after any refresh
    ''' the detail opens grouped.
    ''' </summary>
    Public Sub btnBuscarRemitos_Click(sender As Object, e As EventArgs) Handles btnBuscarRemitos.Click
        If dtpDesde.Value <= dtpHasta.Value Then
            ' Checking the box raises CheckedChanged. If one row is still selected, that rebuilds
            ' the detail before the new results are bound.
            chkAgruparPorProducto.Checked = True
            Me.Cursor = Cursors.WaitCursor
            ' Clears the previous results so that CargarLstRemitos builds a new list.
            Cls.lstRemitos = Nothing
            Me.gbxComprobantes.Text = "Comprobantes" & " - " & cbxTipoRemito.Text

            ' The supplier is passed only when the supplier catalog is in use; otherwise the
            ' search gets Nothing for that argument.
            Dim p As proveedor = Nothing
            If parametro.GetValor("USA CATALOGO PROVEEDOR", "0", "1=El sistema guarda en la tabla producto_calculo la relación entre productos y proveedores, con los costos y códigos que éstos manejan. 0=No lo usa, y el código de proveedor se toma de la tabla Producto.") = "1" Then
                p = Cls.Proveedor
            End If

            ' Index 0 searches INGRESO remitos and any other index searches EGRESO. The typed
            ' number and the grouping flag go along with the dates and the branch.
            If Me.cbxTipoRemito.SelectedIndex = 0 Then
                Call Cls.CargarLstRemitos(Me.dtpDesde.Value, Me.dtpHasta.Value, remito.EnumTipoRemito.INGRESO, Me.cbxSucursales.SelectedValue, Me.txtNumero.Text, Me.chkAgruparPorProducto.Checked, p)
            Else
                Call Cls.CargarLstRemitos(Me.dtpDesde.Value, Me.dtpHasta.Value, remito.EnumTipoRemito.EGRESO, Me.cbxSucursales.SelectedValue, Me.txtNumero.Text, Me.chkAgruparPorProducto.Checked, p)
            End If

            ' Annulled remitos are shown only when the checkbox is fully checked; otherwise they
            ' are filtered out of a copy of the list. The full list stays in Cls.lstRemitos.
            If Cls.lstRemitos.Count > 0 Then
                If Me.cbxRemitosAnulados.CheckState = CheckState.Checked Then
                    bgsRemitos.DataSource = New SortList(Of remito)(Cls.lstRemitos)
                Else
                    bgsRemitos.DataSource = New SortList(Of remito)(Cls.lstRemitos.FindAll(Function(x) Not x.anulado))
                End If

                Me.dgvRemitos.DataSource = Me.bgsRemitos
                ' The newest number comes first. The sort raises Sorted, which repaints annulled
                ' rows as well.
                Me.dgvRemitos.Sort(Me.numeroRemitoCol, System.ComponentModel.ListSortDirection.Descending)


                Call Me.PintarRemitosAnulados()

                Me.CambiarPropiedadesDeLaGrilla()
            Else
                ' With no results, all three sources are emptied so that no detail from an earlier
                ' search remains.
                bgsRemitos.DataSource = Nothing
                bgsRemitoLineaAgrupado.DataSource = Nothing
                bgsRemitoMovimiento.DataSource = Nothing
                remitoAnteriorSeleccionadoId = 0
            End If
            Me.Cursor = Cursors.Default
        Else
            MessageBox.Show("La Fecha Desde debe ser Menor o Igual que la Fecha Hasta", "Fechas", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the branch and depot columns to the side of the movement that is not the supplier.
    ''' INGRESO shows the destination; EGRESO shows the origin.
    ''' </summary>
    Private Sub CambiarPropiedadesDeLaGrilla()

        If Me.dgvRemitos.RowCount > 0 Then
            ' The branch rule compares against the combo's item text, while the search uses
            ' SelectedIndex. The two must stay in agreement if the combo items change.
            If cbxTipoRemito.SelectedItem.Equals("de INGRESO") Then
                dgvRemitos.Columns("sucursalRemitoCol").DataPropertyName = "v_DestinoDelRemito"
                dgvRemitos.Columns("sucursalRemitoCol").HeaderText = "Sucursal"
                dgvRemitos.Columns("sucursalRemitoCol").ToolTipText = "Sucursal destino"
                dgvRemitos.Columns("depositoRemitoCol").DataPropertyName = "v_PrimerDepositoDestino"
                dgvRemitos.Columns("depositoRemitoCol").HeaderText = "Depósito"
                dgvRemitos.Columns("depositoRemitoCol").ToolTipText = "Depósito destino"
            Else
                dgvRemitos.Columns("sucursalRemitoCol").DataPropertyName = "v_OrigenDelRemito"
                dgvRemitos.Columns("sucursalRemitoCol").HeaderText = "Sucursal"
                dgvRemitos.Columns("sucursalRemitoCol").ToolTipText = "Sucursal origen"
                dgvRemitos.Columns("depositoRemitoCol").DataPropertyName = "v_PrimerDepositoOrigen"
                dgvRemitos.Columns("depositoRemitoCol").HeaderText = "Depósito"
                dgvRemitos.Columns("depositoRemitoCol").ToolTipText = "Depósito origen"
            End If
        End If
    End Sub

    Private Sub cbxRemitosAnulados_CheckStateChanged(sender As Object, e As EventArgs) Handles cbxRemitosAnulados.CheckStateChanged
        ' Changing the annulled filter reruns the whole search rather than filtering the grid in
        ' place.
        Call btnBuscarRemitos_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Loads the detail for a single selected row. With zero or several rows selected, Cls.Remito
    ''' is cleared and both detail grids are emptied.
    ''' </summary>
    Private Sub dgvRemitos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvRemitos.SelectionChanged
        If dgvRemitos.CurrentRow IsNot Nothing AndAlso dgvRemitos.SelectedRows.Count = 1 Then
            ' Every action handler and menu rule reads this field, so it must follow the grid's
            ' current row.
            Cls.Remito = dgvRemitos.CurrentRow.DataBoundItem
            If Not remitoAnteriorSeleccionadoId = Cls.Remito.id Then
                remitoAnteriorSeleccionadoId = Cls.Remito.id
            End If

            splDetalleRemito.Panel1Collapsed = Not chkAgruparPorProducto.Checked
            splDetalleRemito.Panel2Collapsed = chkAgruparPorProducto.Checked

            ' Fetches the lines in the shape that matches the checkbox and binds them to the
            ' visible grid. The other source is cleared so a stale list cannot show when the
            ' panels switch.
            If chkAgruparPorProducto.Checked Then
                bgsRemitoLineaAgrupado.DataSource = New SortList(Of remitoLineaViewModel)(Cls.getRemitoLineas(chkAgruparPorProducto.Checked).ToList)
                ' Sorts by the order-number column. Its text is hidden in CellFormatting, but the
                ' values still set the order.
                dgvRemitoLineaAgrupado.Sort(Me.colNroOrden, System.ComponentModel.ListSortDirection.Ascending)
                bgsRemitoMovimiento.DataSource = Nothing
            Else
                bgsRemitoMovimiento.DataSource = New SortList(Of remitoLineaViewModel)(Cls.getRemitoLineas(chkAgruparPorProducto.Checked).ToList)
                dgvRemitoMovimiento.Sort(Me.colMovimientoCodigoBarra, System.ComponentModel.ListSortDirection.Ascending)
                bgsRemitoLineaAgrupado.DataSource = Nothing
            End If

            Me.gbxDetalle.Text = "Detalle Remito" + " Nro.: " + Cls.Remito.num_remito
        Else
            Cls.Remito = Nothing
            Me.gbxDetalle.Text = "Detalle"
            bgsRemitoLineaAgrupado.DataSource = Nothing
            bgsRemitoMovimiento.DataSource = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the detail in the new shape, but only while one row is selected. With no or several
    ''' rows selected, the panels switch on the next selection.
    ''' </summary>
    Private Sub chkAgruparPorProducto_CheckedChanged(sender As Object, e As EventArgs) Handles chkAgruparPorProducto.CheckedChanged
        If dgvRemitos.CurrentRow IsNot Nothing AndAlso dgvRemitos.SelectedRows.Count = 1 Then
            dgvRemitos_SelectionChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the menu's enabled state on every opening: everything is disabled first, then each
    ''' action is enabled only when its rule holds for the current selection.
    ''' </summary>
    Private Sub cmsRemito_Opening(sender As Object, e As CancelEventArgs) Handles cmsRemito.Opening
        Dim sc As Object

        For Each sc In cmsRemito.Items
            sc.Enabled = False
        Next
        'Para que no se vean los botones de SimpleCommerce si no se usa la venta web
        Me.btnSimpleCommerce.Enabled = cfg_Configuracion.Param_USA_VENTA_WEB_SIMPLECOMMERCE
        ' The web-sales button is shown only when that feature is configured.
        Me.btnSimpleCommerce.Visible = Me.btnSimpleCommerce.Enabled
        Me.btnModificarObservaciones.Enabled = True
        ' Single-selection rules. They rely on Cls.Remito having been set by the selection
        ' handler.
        If Me.dgvRemitos.SelectedRows.Count = 1 AndAlso Cls.Remito.id > 0 Then

            ' Annulling needs a non-annulled remito and the annul permission. The direction
            ' branches below add a branch check.
            Dim autorizadoPuedeAnular = Not Cls.Remito.anulado AndAlso ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "ANULAR_REMITO_DE_PROVEEDORES")
            If Me.cbxTipoRemito.SelectedItem = "de EGRESO" Then
                ' Re-entering products is offered only for EGRESO. It needs at least one line
                ' still pending whose stock product is set or whose product is not a stock
                ' product.
                btnReingresarProductos.Enabled = (Not Cls.Remito.anulado AndAlso Cls.Remito.lst_RemitoLinea.Exists(Function(x) (x.producto_stk_id > 0 OrElse Not x.Producto.es_producto_stk) AndAlso x.v_pendiente))
            Else
                btnReingresarProductos.Enabled = False
            End If
            If Not Cls.Remito.anulado AndAlso Cls.Remito.vTipoXEntidad = "INGRESO" Then
                ' Invoicing an INGRESO remito needs the invoice-from-remito setting, at least one
                ' line not yet invoiced, and either the session branch being the origin or
                ' destination or the cross-branch permission. Partial remitos (vRemitoParcialAdic
                ' = 1) are left out.
                If Cfg.generarFacturaAPartirDeRemito = Cfg_RemitosProveedor.cfg_generarFacturaAPartirDeRemito.SI AndAlso Cls.Remito.v_TieneLineasSinFactura AndAlso ((ClsVariablesSesion.Instancia.Sucursal.id = Cls.Remito.sucursal_origen_id) OrElse (ClsVariablesSesion.Instancia.Sucursal.id = Cls.Remito.sucursal_destino_id) OrElse ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "GENERAR FACTURA-REMITO PROVEEDOR DESDE OTRA SUCURSAL")) AndAlso Not Cls.Remito.vRemitoParcialAdic = 1 Then
                    'Los remitos generados por la app no se pueden generar la factura asi porque mezcla los productos y los lotes
                    btnGenerarFactura.Enabled = True
                    btnGenerarFacturaPrueba.Enabled = True
                    btnGenerarFacturaPrueba.Visible = True
                End If
                ' An INGRESO remito can be annulled only from its destination branch.
                btnAnularRemito.Enabled = If(ClsVariablesSesion.Instancia.Sucursal.id <> Cls.Remito.sucursal_destino_id, False, autorizadoPuedeAnular)
                ' A partial remito can be continued through btnSeguirCargandoRemito_Click.
                If Cls.Remito.vRemitoParcialAdic = 1 Then
                    btnSeguirCargandoRemito.Enabled = True
                End If
            ElseIf Not Cls.Remito.anulado AndAlso Cls.Remito.vTipoXEntidad = "EGRESO" AndAlso ClsVariablesSesion.Instancia.Sucursal.id = Cls.Remito.sucursal_origen_id Then
                ' Both credit-note buttons follow the remito's pending flag.
                btnRemNC.Enabled = Cls.Remito.vPendiente
                btnRemNCPrueba.Enabled = Cls.Remito.vPendiente
                btnAnularRemito.Enabled = If(ClsVariablesSesion.Instancia.Sucursal.id <> Cls.Remito.sucursal_origen_id, False, autorizadoPuedeAnular)
            End If

            ' Modifying requires a non-annulled remito received at the session branch from a
            ' supplier entity, plus the modify permission.
            If Not Cls.Remito.anulado AndAlso ClsVariablesSesion.Instancia.Sucursal.id = Cls.Remito.sucursal_destino_id AndAlso Cls.Remito.entidad_origen_id > 0 AndAlso ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "MODIFICAR REMITO PROVEEDOR") Then
                btnModificarRemito.Enabled = True
            End If

            ' Reprint rules. An EGRESO-shaped remito (origin branch to a destination entity) needs
            ' the reprint permission. An NFU remito can always be reprinted or mailed. Any other
            ' remito needs a configured receipt report.
            If Cls.Remito.sucursal_origen_id > 0 AndAlso Cls.Remito.entidad_destino_id > 0 Then
                If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "REIMPRIMIR REMITO PROVEEDOR EGRESO") Then
                    Me.btnRemReimprimir.Enabled = True
                    Me.btnRemReimprimir.ToolTipText = ""
                Else
                    Me.btnRemReimprimir.Enabled = False
                    Me.btnRemReimprimir.ToolTipText = "No tiene la autorización: REIMPRIMIR REMITO PROVEEDOR"
                End If
            Else
                If Cls.Remito.tipo = "NFU" Then
                    Me.btnRemReimprimir.Enabled = True
                    Me.btnRemReimprimir.ToolTipText = ""
                    Me.btnEnviarPorMail.Enabled = True
                Else

                    If Not String.IsNullOrWhiteSpace(cfg_Configuracion.Param_REPORTE_COMPROBANTE_REMITO) Then
                        Me.btnRemReimprimir.Enabled = True
                        Me.btnRemReimprimir.ToolTipText = ""
                    Else
                        Me.btnRemReimprimir.Enabled = False
                        Me.btnRemReimprimir.ToolTipText = "El remito no es de EGRESO, no se puede generar un Comprobante."
                    End If
                End If
            End If

            ' The lots button is shown only when lot control is on, and is enabled only if some
            ' line has a lot.
            Me.btnVerVencimientos.Visible = cfg_Configuracion.Param_USA_CONTROL_LOTE
            Me.btnVerVencimientos.Enabled = Cls.Remito.lst_RemitoLinea.Exists(Function(x) x.vLote <> "")

            ' The exclude/include toggle is enabled only when some product line still has a
            ' pending quantity to invoice. Its caption is set from the remito's current flag, and
            ' the click handler later reads that caption to choose the action.
            If Not Cls.Remito.anulado AndAlso Cls.Remito.lst_RemitoLinea.Exists(Function(x) (x.producto_id > 0 OrElse x.producto_stk_id > 0) AndAlso x.v_CantPendienteIngr(False) > 0) Then
                Me.btnExcluirDelControlDeFactPend.Enabled = True
                If (Cls.Remito.excluir_control_factura) Then
                    Me.btnExcluirDelControlDeFactPend.Text = "Incluir en el Control de Fact. Pend."
                    Me.btnExcluirDelControlDeFactPend.ToolTipText = "El Remito saldrá como pendiente de Carga de Factura, si tuviese, en los reportes correspondientes"
                Else
                    Me.btnExcluirDelControlDeFactPend.Text = "Excluir del Control de Fact. Pend."
                    Me.btnExcluirDelControlDeFactPend.ToolTipText = "El Remito no saldrá como pendiente de Carga de Factura en los reportes correspondientes"
                End If
            Else
                Me.btnExcluirDelControlDeFactPend.Text = "Excluir del Control de Fact. Pend."
                Me.btnExcluirDelControlDeFactPend.ToolTipText = ""
            End If

        End If
        ' Multi-selection allows only invoicing, and only when every selected remito qualifies.
        If Me.dgvRemitos.SelectedRows.Count > 1 Then
            Dim remitos As List(Of remito) = (From r As DataGridViewRow In Me.dgvRemitos.SelectedRows
                                              Select DirectCast(r.DataBoundItem, remito)).ToList()

            If Cfg.generarFacturaAPartirDeRemito = Cfg_RemitosProveedor.cfg_generarFacturaAPartirDeRemito.SI Then
                ' And binds tighter than Or, so a remito blocks the action when (origin > 0 And
                ' session ≠ origin) Or session ≠ destination. For session branch 5: origin 0,
                ' destination 5 passes; origin 3, destination 5 blocks unless the cross-branch
                ' permission is held.
                If Not remitos.Exists(Function(x) x.sucursal_origen_id > 0 And ClsVariablesSesion.Instancia.Sucursal.id <> x.sucursal_origen_id _
                         Or ClsVariablesSesion.Instancia.Sucursal.id <> x.sucursal_destino_id) _
                        OrElse ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "GENERAR FACTURA-REMITO PROVEEDOR DESDE OTRA SUCURSAL") Then
                    For Each r As DataGridViewRow In Me.dgvRemitos.SelectedRows
                        ' Each selected row is written into Cls.Remito while it is checked, so
                        ' after the loop Cls.Remito holds the last row examined, not the current
                        ' row.
                        Cls.Remito = r.DataBoundItem
                        If Not Cls.Remito.anulado AndAlso Cls.Remito.vTipoXEntidad = "INGRESO" AndAlso Cls.Remito.v_TieneLineasSinFactura AndAlso Not Cls.Remito.vRemitoParcialAdic = 1 Then
                            btnGenerarFactura.Enabled = True
                            btnGenerarFacturaPrueba.Enabled = True
                        Else
                            btnGenerarFactura.Enabled = False
                            btnGenerarFacturaPrueba.Enabled = False
                            ' The first remito that fails disables both invoice buttons and stops
                            ' the loop, so all selected remitos must pass.
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Continuing a partial remito works on one remito only, so it is switched off for
            ' multi-selection.
            btnSeguirCargandoRemito.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same disable-then-enable pattern for the detail grid's menu. Only the lots action exists
    ''' here, and it needs a single grouped line selected.
    ''' </summary>
    Private Sub cmsRemitoLinea_Opening(sender As Object, e As CancelEventArgs) Handles cmsRemitoLinea.Opening
        Dim sc As Object
        For Each sc In cmsRemitoLinea.Items
            sc.Enabled = False
        Next
        If Me.dgvRemitoLineaAgrupado.SelectedRows.Count = 1 Then
            btnVerVencimientosRL.Visible = cfg_Configuracion.Param_USA_CONTROL_LOTE
            btnVerVencimientosRL.Enabled = Cls.Remito.lst_RemitoLinea.Exists(Function(x) x.vLote <> "")
        End If
    End Sub

    Private Sub btnGenerarFactura_Click(sender As Object, e As EventArgs) Handles btnGenerarFactura.Click
        ' Builds the remito list from all selected rows, so invoicing works for multi-selection.
        ' The third argument is True here and False in the test variant below; the rest is
        ' identical.
        Dim frm As Form = ClsPermisos.loadForm(New FrmFacturaCompraCantidad(Cls.Proveedor, Cls.ArmarListaRemito(Me.dgvRemitos.SelectedRows), True, ClsVariablesSesion.Instancia, False, False, False))
        If frm.ShowDialog() = DialogResult.OK Then
            Call btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded("1")
        End If
    End Sub

    Private Sub btnGenerarFacturaPrueba_Click(sender As Object, e As EventArgs) Handles btnGenerarFacturaPrueba.Click
        Dim frm As Form = ClsPermisos.loadForm(New FrmFacturaCompraCantidad(Cls.Proveedor, Cls.ArmarListaRemito(Me.dgvRemitos.SelectedRows), False, ClsVariablesSesion.Instancia, False, False, False))
        If frm.ShowDialog() = DialogResult.OK Then
            Call btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded("1")
        End If
    End Sub

    ''' <summary>
    ''' Shared by the real and the test credit-note buttons. The sender's Name decides the flag
    ''' passed on: the test button passes False.
    ''' </summary>
    Private Sub btnRemNC_Click(sender As Object, e As EventArgs) Handles btnRemNC.Click, btnRemNCPrueba.Click
        Dim Situacion As Boolean
        Select Case Cfg.tipoDeProducto
            Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                Situacion = If(sender.name = btnRemNCPrueba.Name, False, True)

                Dim lst_remito As New List(Of remito)
                ' In quantity mode, a clone of the current row's remito is passed, so changes made
                ' in the registration form do not touch the object bound to the grid.
                lst_remito.Add(DirectCast(Me.dgvRemitos.CurrentRow.DataBoundItem, remito).Clone)
                Dim frm As Form = ClsPermisos.loadForm(New FrmRegistracionProv(Cls.Proveedor, lst_remito, Situacion, False, False))
                'Se carga pestaña inicializa
                If TypeOf (frm) Is FrmRegistracionProv Then
                    ' The form opens only these tabs and in its SinPintar mode.
                    DirectCast(frm, FrmRegistracionProv).MostrarPestanias("MERCADERIA, gasto, remito")
                    'SinPintar para indicar que está imprimiendo un archivo con detalles de borrador de Nota de credito
                    DirectCast(frm, FrmRegistracionProv).SinPintar()
                End If

                If frm.ShowDialog() = DialogResult.OK Then
                    Call btnBuscarRemitos_Click(Nothing, Nothing)
                    RaiseEvent RefreshNeeded("1")
                End If
            Case Else
                Dim Ingresar As Boolean = If(sender.name = btnRemNCPrueba.Name, False, True)

                ' Other product modes reuse the purchase-invoice form with the selected remitos.
                ' The last two flags are True, unlike plain invoicing.
                Dim frm As Form = ClsPermisos.loadForm(New FrmFacturaCompraCantidad(Cls.Proveedor, Cls.ArmarListaRemito(Me.dgvRemitos.SelectedRows), Ingresar, ClsVariablesSesion.Instancia, False, True, True))
                If frm.ShowDialog() = DialogResult.OK Then
                    Call btnBuscarRemitos_Click(Nothing, Nothing)
                    RaiseEvent RefreshNeeded("1")
                End If
        End Select
    End Sub

    Private Sub btnAnularRemito_Click(sender As Object, e As EventArgs) Handles btnAnularRemito.Click
        ' The permission is checked again at click time, not just when the menu opens.
        If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "ANULAR_REMITO_DE_PROVEEDORES", True) Then
            If MessageBox.Show("¿Está seguro de que desea anular el Remito Nro.: " + Cls.Remito.num_remito + "?", "Anular Remito", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Dim clsRem As New modStock.ClsRemito
                clsRem.Remito = Cls.Remito
                Dim Resultados As String = ""
                Dim estaAnulado As Boolean = False
                ' Opens the transaction on Cls. Whichever annulment branch runs, it is committed
                ' or rolled back below through Cls.gettrn.
                Cls.IniciarTrn()

                Try
                    ' Partial remitos are annulled without stock movements. The others are
                    ' annulled according to the configured product mode.
                    If Cls.Remito.vRemitoParcialAdic = 1 Then
                        clsRem.AnularRemitoSinMovimientos()
                    Else
                        Select Case Cfg.tipoDeProducto
                            Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                                Call clsRem.AnularRemitoCantidad(False, True)
                            Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_STK
                                Call clsRem.AnularRemitoStock(False)
                            Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_STK_Y_CANTIDAD
                                Dim ClsProducto As New modStock.ClsProductoExistencia
                                ' Only this branch fills Resultados, with web-sales sync errors.
                                ' The annulment is still committed when it is not empty.
                                Call ClsProducto.AnularRemitoProveedorExistencia(Cls.Remito, Resultados)
                        End Select
                    End If
                    Cls.gettrn.Commit()
                    estaAnulado = True
                Catch ex As Exception
                    ' On any exception, all work is rolled back, the error is shown, and
                    ' estaAnulado stays False, so no refresh or event follows.
                    Cls.gettrn.Rollback()
                    MessageBox.Show("Error al intentar anular el remito." + vbNewLine + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                If (estaAnulado) Then
                    ' The local annulment succeeded; this only reports a failed web-sales stock
                    ' upload.
                    If Not String.IsNullOrWhiteSpace(Resultados) Then
                        MessageBox.Show("El stock se actualizó en el sistema, pero no se pudo subir al sistema de Venta Web." & vbNewLine & Resultados)
                    End If
                    MessageBox.Show("El Remito Nro.: " + clsRem.Remito.num_remito + " se ha anulado con éxito.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Call Me.btnBuscarRemitos_Click(Nothing, Nothing)
                    RaiseEvent RefreshNeeded("2")
                End If
            End If
        End If
    End Sub

    Private Sub btnModificarRemito_Click(sender As Object, e As EventArgs) Handles btnModificarRemito.Click
        If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "MODIFICAR REMITO PROVEEDOR", True) Then
            Dim frm As New FrmModificarRemito(ClsVariablesSesion.Instancia, Cls.Remito)
            If DirectCast(frm, Form).ShowDialog = DialogResult.OK Then
                Call Me.btnBuscarRemitos_Click(Nothing, Nothing)
            End If
        End If
    End Sub


    Private Sub btnVerVencimientos_Click(sender As Object, e As EventArgs) Handles btnVerVencimientos.Click
        If dgvRemitos.CurrentRow.DataBoundItem IsNot Nothing Then
            ' The lines are reset to Nothing and then read back through the property, so the
            ' dialog gets what the property returns after the reset, not the list checked when the
            ' menu opened.
            Cls.Remito.lst_RemitoLinea = Nothing
            Dim frmLotes As Form = ClsPermisos.loadForm(New modStock.DlgProductoLoteDetalle(Nothing, Nothing, Nothing, Nothing, Cls.Remito.lst_RemitoLinea))
            frmLotes.Show()
        End If
    End Sub

    Private Sub btnVerVencimientosRL_Click(sender As Object, e As EventArgs) Handles btnVerVencimientosRL.Click
        If dgvRemitoLineaAgrupado.CurrentRow.DataBoundItem IsNot Nothing Then
            Cls.Remito.lst_RemitoLinea = Nothing

            Dim remito_lineas_filtradas As New List(Of remito_linea)
            ' Only the lines for the product of the grouped row under the cursor are kept. The row
            ' is read late-bound for producto_id.
            remito_lineas_filtradas = Cls.Remito.lst_RemitoLinea.FindAll(Function(x) x.producto_id = dgvRemitoLineaAgrupado.CurrentRow.DataBoundItem.producto_id).ToList

            Dim frmLotes As Form = ClsPermisos.loadForm(New modStock.DlgProductoLoteDetalle(Nothing, Nothing, Nothing, Nothing, remito_lineas_filtradas))
            frmLotes.Show()

        End If
    End Sub

    ''' <summary>
    ''' The action comes from the caption that cmsRemito_Opening set: a caption with "EXCLUIR"
    ''' excludes the remito (True), any other caption includes it (False).
    ''' </summary>
    Private Sub btnExcluirDelControlDeFactPend_Click(sender As Object, e As EventArgs) Handles btnExcluirDelControlDeFactPend.Click
        If dgvRemitos.CurrentRow.DataBoundItem IsNot Nothing Then

            If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "EXCLUIR CONTROL FACTURA PENDIENTE", True) Then

                Dim detalleMsg As String = ""
                Dim accion As Boolean = False

                If (btnExcluirDelControlDeFactPend.Text.ToUpper.Contains("EXCLUIR")) Then
                    detalleMsg = "¿Está seguro que desea excluir el Remito del control de Facturas Pendientes? El mismo no va a aparecer en los reportes correspondientes."
                    accion = True
                Else
                    detalleMsg = "¿Está seguro que desea incluir el Remito en el control de Facturas Pendientes? El mismo va a aparecer en los reportes correspondientes."
                    accion = False
                End If

                ' No is the default button, so pressing Enter does not change the flag.
                If MessageBox.Show(detalleMsg, "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    If (Cls.ExcluirControlFactPendientes(Cls.Remito, accion)) Then
                        MessageBox.Show("La operación se realizó con éxito.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Call Me.btnBuscarRemitos_Click(Nothing, Nothing)
                    Else
                        MessageBox.Show("La operación no se pudo realizar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shared by the normal and NFU entry buttons; only the NFU button sets deFabricaNFU.
    ''' Project-specific forms are checked first in order, and then the session-wide product mode
    ''' decides, not Cfg.
    ''' </summary>
    Public Sub btnRemitoIngreso_Click(sender As Object, e As EventArgs) Handles btnRemitoIngreso.Click, btnRemitoIngresoNFU.Click
        ' Entry needs at least one depot for the session's branch.
        If modEntities.ClsEnumerados.Instancia.lst_DepositoSucursal.Count = 0 Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim deFabricaNFU As Boolean = False
            If sender Is btnRemitoIngresoNFU Then
                deFabricaNFU = True
            End If
            Dim frm As Form
            ' Valued remitos in one project open the priced entry form, with no NFU flag.
            If Cfg.utilizaRemitosValorizados = Cfg_RemitosProveedor.cfg_utilizaRemitosValorizados.SI AndAlso Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.DISTRIBUIDORA_BELVITIX Then
                frm = ClsPermisos.loadForm(New FrmRemitoIngStkPrecio(Cls.Proveedor, Nothing))
            ElseIf Cfg.tipoDeProducto = Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD AndAlso Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.NORTARIO Then
                frm = ClsPermisos.loadForm(New FrmRemitoIngresoProductoStk(Cls.Proveedor, deFabricaNFU))
            ElseIf Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.SR_JALRAVIO Then
                frm = ClsPermisos.loadForm(New FrmRemitoIngresoCantidad(modEntities.ClsVariablesSesion.Instancia, Cls.Proveedor, False))
            Else
                ' This uses the global session configuration's product mode, so it can differ from
                ' Cfg.tipoDeProducto.
                Select Case modEntities.ClsVariablesSesion.Instancia.cfg.tipoDeProducto
                    Case modEntities.cfg_Configuracion.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                        frm = ClsPermisos.loadForm(New FrmRemitoIngresoCantidad(modEntities.ClsVariablesSesion.Instancia, Cls.Proveedor, False))
                    Case modEntities.cfg_Configuracion.cfg_tipoDeProducto.PRODUCTO_STK
                        frm = ClsPermisos.loadForm(New FrmRemitoIngresoProductoStk(Cls.Proveedor, False))
                    Case Else
                        frm = ClsPermisos.loadForm(New FrmRemitoExistencia(True, Cls.Proveedor, Nothing, Nothing, Nothing, deFabricaNFU))
                End Select
            End If

            If frm.ShowDialog = DialogResult.OK Then
                Call Me.btnBuscarRemitos_Click(Nothing, Nothing)
                RaiseEvent RefreshNeeded("1")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an outgoing remito: the quantity form in product-quantity mode, otherwise the
    ''' existence form in egress mode (first argument False).
    ''' </summary>
    Public Sub btnRemitoEgreso_Click(sender As Object, e As EventArgs) Handles btnRemitoEgreso.Click
        Dim frm As Form
        Select Case Me.Cfg.tipoDeProducto
            Case Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                frm = ClsPermisos.loadForm(New FrmRemito(Cls.Proveedor, Nothing, Nothing))
            Case Else
                frm = ClsPermisos.loadForm(New FrmRemitoExistencia(False, Cls.Proveedor, Nothing, Nothing, Nothing, False))
        End Select

        If frm.ShowDialog = DialogResult.OK Then
            Call Me.btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded("1")
        End If
    End Sub

    Public Sub btnRemitoIngresoConciliar_Click(sender As Object, e As EventArgs) Handles btnRemitoIngresoConciliar.Click
        ' Checks the branch's depot id string, where the other entry actions check the depot list.
        If ClsVariablesSesion.Instancia.Sucursal.StringIdsDepositosSucursal = "" Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The same quantity entry form as normal entry, opened with its last flag True for
            ' conciliation.
            Dim frm As Form = ClsPermisos.loadForm(New FrmRemitoIngresoCantidad(modEntities.ClsVariablesSesion.Instancia, Cls.Proveedor, True))
            If frm.ShowDialog() = DialogResult.OK Then
                Call btnBuscarRemitos_Click(Nothing, Nothing)
                RaiseEvent RefreshNeeded("1")
            End If
        End If
    End Sub

    Private Sub dtpHasta_ValueChanged(sender As Object, e As EventArgs) Handles dtpHasta.ValueChanged

    End Sub

    Private Sub dtpDesde_ValueChanged(sender As Object, e As EventArgs) Handles dtpDesde.ValueChanged

    End Sub

    ''' <summary>
    ''' Colours only annulled rows, and only when annulled remitos are shown. Rows that are not
    ''' annulled keep their default style.
    ''' </summary>
    Public Sub PintarRemitosAnulados()
        If Me.cbxRemitosAnulados.CheckState = CheckState.Checked Then
            For Each r As DataGridViewRow In Me.dgvRemitos.Rows
                If DirectCast(r.DataBoundItem, remito).anulado Then
                    With r.DefaultCellStyle
                        .ForeColor = COLOR_ANULACION
                        .SelectionForeColor = COLOR_ANULACION
                    End With
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sorting rebinds the rows, so annulled rows are coloured again after every sort.
    ''' </summary>
    Private Sub dgvRemitos_Sorted(sender As Object, e As EventArgs) Handles dgvRemitos.Sorted
        Call Me.PintarRemitosAnulados()
    End Sub

    ''' <summary>
    ''' Shared by reprint and mail; the sender decides Email. INGRESO remitos use the configured
    ''' receipt report, and other directions pass an empty report name.
    ''' </summary>
    Private Sub btnRemReimprimir_Click(sender As Object, e As EventArgs) Handles btnRemReimprimir.Click, btnEnviarPorMail.Click
        If dgvRemitos.CurrentRow IsNot Nothing Then
            Dim Email As Boolean = sender Is btnEnviarPorMail
            Dim reporte As String = If(Cls.Remito.vTipoXEntidad = "INGRESO", cfg_Configuracion.Param_REPORTE_COMPROBANTE_REMITO, "")

            Call Cls.ImprimirRemito(Email, reporte)

        End If
    End Sub

    ''' <summary>
    ''' The "NUEVO" hotkey for invoicing is always added. Key-down handling and basic hotkeys are
    ''' added only when agregarTodo is True, which happens when the tab is selected, not at Load.
    ''' </summary>
    Private Sub ColocarHotKeys(agregarTodo As Boolean)
        If agregarTodo Then
            Call ClsEst.ManejarKeyDown(tbpRemitos.FindForm, True)
            Call ClsEst.HotKeysBasicas(tbpRemitos, tbpRemitos.FindForm)
        End If

        Call ClsEst.AddHotKey(tbpRemitos.FindForm, btnGenerarFactura, "NUEVO", "Generar Factura")
    End Sub

    Private Sub btnReingresarProductos_Click(sender As Object, e As EventArgs) Handles btnReingresarProductos.Click
        ' Passes a clone of the current remito, so the bound object is not changed by the dialog.
        Dim frm As Form = ClsPermisos.loadForm(New FrmReingresarProductos(DirectCast(Me.dgvRemitos.CurrentRow.DataBoundItem, remito).Clone))
        If frm.ShowDialog() = DialogResult.OK Then
            btnBuscarRemitos_Click(Nothing, Nothing)
            RaiseEvent RefreshNeeded("3")
        End If
    End Sub

    Private Sub btnModificarObservaciones_Click(sender As Object, e As EventArgs) Handles btnModificarObservaciones.Click
        If dgvRemitos.CurrentRow IsNot Nothing Then
            Dim remito As remito = dgvRemitos.CurrentRow.DataBoundItem
            ' The input limit is taken from the observations column's length in the database.
            Dim cantCarac As Decimal = ClsEnumerados.Instancia.getLengthColumn("remito", "observaciones")
            Dim frmObserv As New FrmIngresar("", "Observaciones", remito.observaciones, "S"c, cantCarac, False, False)

            If frmObserv.ShowDialog() = DialogResult.OK Then
                ' The form returns the entered text in Tag. Non-empty text is saved directly;
                ' empty text needs confirmation before it overwrites the existing note.
                If frmObserv.Tag.Length > 0 Then
                    remito.observaciones = frmObserv.Tag
                    ' Saves on Cls's connection with no transaction, then refreshes to show the
                    ' new value.
                    remito.Update(Cls.getConn, Nothing)
                    Call btnBuscarRemitos_Click(Nothing, Nothing)
                ElseIf MessageBox.Show("¿Esta seguro que desea guardar una observación vacía?", "Guardar observaciones Remito", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    remito.observaciones = frmObserv.Tag
                    remito.Update(Cls.getConn, Nothing)
                    Call btnBuscarRemitos_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' While a number is typed, the date pickers are disabled, so the search is driven by the
    ''' number. Their values still reach the search.
    ''' </summary>
    Private Sub txtNumero_TextChanged(sender As Object, e As EventArgs) Handles txtNumero.TextChanged
        If txtNumero.TextLength > 0 Then
            dtpDesde.Enabled = False
            dtpHasta.Enabled = False
        Else
            dtpDesde.Enabled = True
            dtpHasta.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Uploads the remito's products to web sales on a worker task, while the UI thread pumps
    ''' messages behind a progress bar.
    ''' </summary>
    Private Sub btnZalritix_Click(sender As Object, e As EventArgs) Handles btnSimpleCommerce.Click
        If cfg_Configuracion.Param_USA_VENTA_WEB_SIMPLECOMMERCE AndAlso Cls.Remito IsNot Nothing Then

            'IMPORTAR TODOS LOS PRODUCTOS QUE TIENE QUE SUBIR EN EL REMITO
            Dim f = New Form
            f = FuncUtiles.CargarBarraDeProgreso("Se están actualizando los datos en la web...")

            Dim resultadoWS As String = ""
            Dim resultadoFinal As String = ""

            Dim t As New Threading.Tasks.Task(
                  Sub()
                      ' Groups lines by their effective product id, using the product itself or
                      ' the stock product's parent product, and keeps one product per group. For
                      ' example, two stock lines for product 10 and one direct line for product 10
                      ' give one product.
                      Dim lstProductos As List(Of producto) = (From p In Me.Cls.Remito.lst_RemitoLinea
                                                               Where p.producto_id > 0 Or p.producto_stk_id > 0
                                                               Group By
                                                                   idProd = If(p.producto_id > 0, p.producto_id, p.Producto_Stk.producto_id)
                                                               Into Group
                                                               Select If(Group.First.producto_id > 0, Group.First.Producto, Group.First.Producto_Stk.Producto)).ToList

                      modWebServices.api_zalritix.SendProducts(lstProductos, resultadoWS)

                      ' An empty resultadoWS means the bulk send reported no errors.
                      If String.IsNullOrWhiteSpace(resultadoWS) Then
                          resultadoFinal = "Se enviaron correctamente todos los productos al sistema de Venta Web."
                      Else
                          resultadoFinal = "No se pudieron subir al sistema de Venta Web los datos de uno o varios productos. Detalle: " & vbNewLine & vbNewLine & resultadoWS & vbNewLine & vbNewLine
                      End If

                      'INSERCION DE LOS PRODUCTOS PADRE
                      For Each pDetalle In lstProductos
                          If pDetalle.padre_producto_id > 0 Then
                              ' Each parent product's result is read on its own and appended to
                              ' resultadoWS, so the message icon at the end reflects any failure.
                              Dim resultadoPadre As String = ""
                              modWebServices.api_zalritix.SendProduct(pDetalle.PadreProducto, resultadoPadre)

                              If Not String.IsNullOrWhiteSpace(resultadoPadre) Then
                                  resultadoWS &= resultadoPadre
                                  resultadoFinal += $"No se pudieron subir al sistema de Venta Web los datos del Producto Padre {pDetalle.PadreProducto.descripcion}. Detalle: " & vbNewLine & vbNewLine & resultadoPadre
                              End If
                          End If
                      Next

                      'ARMADO DE LA LISTA DE PRODUCTOS CON ERROR (PRECIO 0 E IMAGEN)
                      Dim lstErroresProductos As List(Of producto) = lstProductos.FindAll(Function(x) x.vPrecioVta = 0 OrElse Not x.vLstFotos.Exists(Function(y) y.vEsImagen))
                      Dim errorHtmlCorretos As String = " | "
                      Dim productosCatch As String = String.Join(errorHtmlCorretos, lstErroresProductos.Select(Function(x) x.descripcion))

                      If lstErroresProductos.Any() Then
                          resultadoFinal += $"Los siguientes productos no estarán visibles porque no poseen precio o imágenes: {productosCatch}."
                      End If
                  End Sub)

            t.Start()
            Try
                ' Polls until the task ends, keeping the UI responsive. A faulted task is rethrown
                ' here as its AggregateException.
                While t.Status <> System.Threading.Tasks.TaskStatus.RanToCompletion
                    Application.DoEvents()
                    If t.IsFaulted Then Throw t.Exception
                End While
            Finally
                ' The progress bar closes whether the task succeeded or threw.
                Call FuncUtiles.CerrarBarraDeProgreso(f)
            End Try

            If Not String.IsNullOrWhiteSpace(resultadoFinal) Then
                ' The warning icon appears only if a send failed (resultadoWS not empty). Missing
                ' prices or images alone show the information icon.
                MessageBox.Show($"{resultadoFinal}.", "Atención", MessageBoxButtons.OK, IIf(Not String.IsNullOrWhiteSpace(resultadoWS), MessageBoxIcon.Warning, MessageBoxIcon.Information))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the order-number text to the background colour, in normal and selected state. The value
    ''' stays in the cell and still drives the sort, but is not visible.
    ''' </summary>
    Private Sub dgvRemitoLineaAgrupado_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvRemitoLineaAgrupado.CellFormatting
        If dgvRemitoLineaAgrupado.Columns(e.ColumnIndex).Name = "colNroOrden" Then
            Dim cell = dgvRemitoLineaAgrupado.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If cell.Value IsNot Nothing Then
                e.CellStyle.ForeColor = e.CellStyle.BackColor
                e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
            End If
        End If

    End Sub

    Private Sub dgvRemitos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvRemitos.DataBindingComplete
        ' The type column is shown only if some remito in the full result list, including
        ' filtered-out annulled ones, has a non-empty type.
        Me.colTipo.Visible = Cls.lstRemitos.Exists(Function(x) x.tipo <> "")

        For Each r As DataGridViewRow In dgvRemitos.Rows
            Dim rto As remito = r.DataBoundItem
            ' Partial remitos are shaded dark grey, selected or not, so they stand out as still
            ' being loaded.
            If rto.vRemitoParcialAdic = 1 Then
                r.DefaultCellStyle.BackColor = Color.DarkGray
                r.DefaultCellStyle.SelectionBackColor = Color.DarkGray
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reopens a partial remito in the entry form that matches it. The form-choice order mirrors
    ''' btnRemitoIngreso_Click, but each form gets the existing remito.
    ''' </summary>
    Private Sub btnSeguirCargandoRemito_Click(sender As Object, e As EventArgs) Handles btnSeguirCargandoRemito.Click
        If modEntities.ClsEnumerados.Instancia.lst_DepositoSucursal.Count = 0 Then
            MessageBox.Show("La Sucursal no tiene Depósitos dados de alta", "Sin Depósitos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim frm As Form
            ' For valued remitos in this project no form is created. frm stays Nothing, and the
            ' check at the end skips the dialog.
            If Cfg.utilizaRemitosValorizados = Cfg_RemitosProveedor.cfg_utilizaRemitosValorizados.SI AndAlso Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.DISTRIBUIDORA_BELVITIX Then

            ElseIf Cfg.tipoDeProducto = Cfg_RemitosProveedor.cfg_tipoDeProducto.PRODUCTO_CANTIDAD AndAlso Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.NORTARIO Then
                frm = ClsPermisos.loadForm(New FrmRemitoIngresoProductoStk(Cls.Remito, Cls.Proveedor, False))
            ElseIf Cfg.proyecto = Cfg_RemitosProveedor.cfg_proyecto.SR_JALRAVIO Then
                ' This project passes Nothing instead of the supplier.
                frm = ClsPermisos.loadForm(New FrmRemitoIngresoCantidad(Cls.Remito, Nothing, False))
            Else
                Select Case modEntities.ClsVariablesSesion.Instancia.cfg.tipoDeProducto
                    Case modEntities.cfg_Configuracion.cfg_tipoDeProducto.PRODUCTO_CANTIDAD
                        frm = ClsPermisos.loadForm(New FrmRemitoIngresoCantidad(Cls.Remito, Cls.Proveedor, True))
                    Case modEntities.cfg_Configuracion.cfg_tipoDeProducto.PRODUCTO_STK
                        frm = ClsPermisos.loadForm(New FrmRemitoIngresoProductoStk(Cls.Remito, Cls.Proveedor, True))
                    Case Else
                        frm = ClsPermisos.loadForm(New FrmRemitoExistencia(Cls.Remito, "", True, Cls.Proveedor, False))
                End Select
            End If

            If frm IsNot Nothing AndAlso frm.ShowDialog = DialogResult.OK Then
                Call Me.btnBuscarRemitos_Click(Nothing, Nothing)
                RaiseEvent RefreshNeeded("1")
            End If
        End If
    End Sub

    Private Sub QuitarHotKeys()
        ClsEst.ManejarKeyDown(tbpRemitos.FindForm, False)

    End Sub

    ''' <summary>
    ''' Also called from Shown. Showing the remitos tab refreshes the list and adds the hotkeys.
    ''' Leaving it forces grouping back on and removes the key-down handling.
    ''' </summary>
    Public Sub tbcPestanias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcRemitos.SelectedIndexChanged

        ' Reads the selected page from the tab's current parent, so this works wherever a host has
        ' placed the tab.
        Dim pagina As TabPage = DirectCast(DirectCast(tbpRemitos.Parent, TabControl).SelectedTab, TabPage)
        If pagina Is tbpRemitos Then
            Call btnBuscarRemitos_Click(Nothing, Nothing)
            ColocarHotKeys(True)
        Else
            chkAgruparPorProducto.Checked = True
            Call QuitarHotKeys()
        End If

    End Sub

End Class
