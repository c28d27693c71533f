' Form for searching, reviewing and acting on purchase orders. The constructors store the session
' in the shared `ClsVariablesSesion.Instancia` and can fix a supplier in `Cls`, which also hides
' the supplier column. Setup runs from the Load handler: it styles the form, binds the grids to
' their binding sources, sets the branch and date filters and runs a first search through
' `btnBuscar_Click`. That search fills `Cls.lst_ordenCompra` and then `FiltrarOrdenes` narrows it
' for the view chosen by the top links. When the row context menu opens, each action is enabled or
' disabled from the state of the selected order.
Imports System.ComponentModel
Imports modEntities
Imports modPermisos
Imports modEstilos
Imports modFunciones
Imports modWebServices
Imports modTesoreria
Imports modReportes
Imports modStock
Imports modTesoreria.ClsEntityExtension
Imports modEntidad
Imports modComunicacion
Imports Telerik.WinControls.UI

Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits Form

    Public Sub New(ClsVarSesion As ClsVariablesSesion)
        ' Every constructor replaces the shared session instance, so other code reading
        ' `Instancia` sees this session from here on.
        ClsVariablesSesion.Instancia = ClsVarSesion

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Sub New(Proveedor As proveedor, ClsVarSesion As ClsVariablesSesion, Optional prov As Boolean = True)
        ClsVariablesSesion.Instancia = ClsVarSesion
        ' The supplier is set before `InitializeComponent`, but the column can only be hidden
        ' after it, because the grid columns exist only once the designer code has run.
        Cls.Proveedor = Proveedor
        ResetProv = prov

        InitializeComponent()

        dgvOrdenesCompra.Columns(colProveedor.Index).Visible = False
    End Sub

    ''' <summary>
    ''' `OcultarAcciones` is a comma-separated list of tokens that `VerificarAcciones` later matches
    ''' to hide controls; a null or empty string hides nothing.
    ''' </summary>
    Sub New(OcultarAcciones As String, ClsVarSesion As ClsVariablesSesion, Optional Proveedor As proveedor = Nothing)
        If Not String.IsNullOrEmpty(OcultarAcciones) Then
            listaOcultarAcciones = OcultarAcciones.Split(",").ToList
        End If

        ClsVariablesSesion.Instancia = ClsVarSesion

        ' The column is hidden only when a supplier is given, so the grid still shows suppliers
        ' when no supplier is fixed.
        If Proveedor IsNot Nothing Then Cls.Proveedor = Proveedor

        ' This call is required by the designer.
        InitializeComponent()

        If Proveedor IsNot Nothing Then
            dgvOrdenesCompra.Columns(colProveedor.Index).Visible = False
        End If
    End Sub

    Public Sub Iniciar()
        ' Runs the Load setup directly. If the form is later shown, Load runs it again, including
        ' the search.
        FrmAutorizarOrdenesCompra_Load(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Exposes the main tab page so a host container can display this form's content.
    ''' </summary>
    Public ReadOnly Property Pestaña As TabPage
        Get
            Return tbpGestionDeCompras
        End Get
    End Property

    Public Sub RefrescarOrdenesCompra()
        ' Reuses the search handler, so a refresh applies the current date, branch and
        ' associated-voucher filters.
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    Public Sub FrmAutorizarOrdenesCompra_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        'leyenda orden vencida
        pnlLeyendaVencida.BackColor = Color.Gold
        ' The style setting is applied after the hard-coded gold, so a configured colour can
        ' replace it; the overdue cells copy whatever colour the legend ends up with.
        ClsEstilo.AplicarPropiedad(pnlLeyendaVencida, "BackColor", "SEMAFORO_AMARILLO")

        btnHabilitarVencida.Image = My.Resources.Resources.lock

        pnlLeyendaVencida.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom

        ' Column generation is turned off so only the designer columns appear, each bound through
        ' its `DataPropertyName`.
        dgvOrdenesCompra.AutoGenerateColumns = False
        dgvOrdenCompraLinea.AutoGenerateColumns = False
        dgvGastoCompraLinea.AutoGenerateColumns = False
        dgvImpuestos.AutoGenerateColumns = False

        ' Grids are bound to binding sources once here; later refreshes swap the binding source's
        ' `DataSource`, not the grid's.
        dgvOrdenesCompra.DataSource = bgsOrdenesCompra
        dgvOrdenCompraLinea.DataSource = bgsOrdenesCompraLinea
        dgvGastoCompraLinea.DataSource = bgsGastoLinea
        dgvImpuestos.DataSource = bgsImpuestos

        btnAutorizar.Image = My.Resources.Resources.lock
        btnModificarOC.Image = My.Resources.Resources.lock
        btnEliminarOrdenCompra.Image = My.Resources.Resources.lock

        With cbxSucursal
            ' Only users with this permission get the full branch list; the others stay on their
            ' session branch and the branch panel is hidden.
            If (ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "VER ORDEN COMPRA SUCURSALES", False, "", "Autorizar ver orden de compra sucursales.")) Then
                .DisplayMember = "v_EmpresaSucursal"
                .ValueMember = "id"
                .DataSource = ClsEnumerados.Instancia.lst_SucursalConLogin(True, False, False)
                .SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
            Else
                .SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
                pnlSucursal.Visible = False
            End If
        End With
        cbxCompAsociado.Text = "AMBOS"
        ' The default range looks back `ordencompra.vDiasVencimiento` days. For example, with 30
        ' days the range runs from today minus 30 days to today.
        dtpDesde.Value = ClsMain.FechaHoy.AddDays(ordencompra.vDiasVencimiento * -1)
        dtpHasta.Value = ClsMain.FechaHoy
        btnBuscar_Click(Nothing, Nothing)

        'configuro el panel que resume la orden seleccionada:
        spcDerecha.Panel2Collapsed = True

        ' Runs after the first search and before `GridFinder1` is set up, so permission-based
        ' visibility and hidden actions are applied before the user can act.
        RestringirFunciones()

        'configuro el control GF
        GridFinder1.Timer(10000)
        GridFinder1.Grilla = dgvOrdenesCompra

        GridFinder1.BackColor = Color.LightBlue
        For Each c As Control In GridFinder1.Controls
            c.BackColor = Color.LightBlue
        Next
        GridFinder1.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub RestringirFunciones()
        Dim usurest As New usuario_autorizado

        'Verificar si tiene acceso a ver todas las sucursales:
        If Not usuario_autorizado.EstaAutorizado("VER ORDEN COMPRA SUCURSALES", "Habilita un filtro de selección de otras sucursales para autorizar órdenes de compra.", 0) Then
            cbxSucursal.Enabled = False
        End If

        'Recargar factura
        Dim PermisoCargarFactura As Boolean = ClsPermisos.getPermisoForm(New FrmRegistracionProv(New proveedor, Nothing, True, False, ""))
        btnCargarFactura.Visible = PermisoCargarFactura
        btnCargarFacturaPrueba.Visible = PermisoCargarFactura

        'Recargar Gasto Caja
        Dim PermisoGasto As Boolean = ClsPermisos.getPermisoForm(New FrmRegistracionProv(New proveedor, Nothing, True, True, ""))
        btnCargarGastoCaja.Visible = PermisoGasto
        btnCargarGastoCajaPru.Visible = PermisoGasto
        btnSeparadorFacturas.Visible = PermisoGasto

        ' Runs last, so hidden-action tokens override visibility that the permission checks turned
        ' on.
        VerificarAcciones()
    End Sub

    Private Sub FrmAutorizarOrdenesCompraNuevo_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Calls the tab-change handler with the tab control as sender, so the setup for the
        ' current tab runs once when the form first appears.
        tbcPestanias_SelectedIndexChanged(tbpGestionDeCompras.Parent, New EventArgs)
    End Sub

    Protected Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        ' The initial branch-combo text "AMBOS" reaches this call as
        ' `cbxCompAsociado.SelectedItem`, together with the dates and the selected branch.
        Cls.CargarOrdenes(dtpDesde.Value, dtpHasta.Value, cbxSucursal.SelectedItem, cbxCompAsociado.SelectedItem)
        bgsOrdenesCompra.DataSource = Cls.lst_ordenCompra
        FiltrarOrdenes()
    End Sub
#Region "Funcionalidad de links superiores"
    'sirve para seleccionar que datos ver en la grilla.
    Private Sub lklRecibidas_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklRecibidas.LinkClicked
        lklRecibidas.LinkVisited = True
        lklRecibidas.Font = New Font("Verdana", 9, FontStyle.Bold)

        lklNuevas.LinkVisited = False
        lklNuevas.Font = New Font("Verdana", 9, FontStyle.Regular)

        lklAutorizadas.LinkVisited = False
        lklAutorizadas.Font = New Font("Verdana", 9, FontStyle.Regular)

        ' The "received" view reads the `vCantidadPendienteARecibir...` properties for the
        ' pending-quantity columns. The other two views read the `v_CantidadPendiente...Linea`
        ' properties.
        colCantPendienteFact.DataPropertyName = "vCantidadPendienteARecibirFact"
        colCantPendienteRemito.DataPropertyName = "vCantidadPendienteARecibirRemito"

        'recargo las ordenes que satisfacen el criterio, y las muestro
        FiltrarOrdenes()
    End Sub
    Private Sub lklAutorizadas_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklAutorizadas.LinkClicked
        lklAutorizadas.LinkVisited = True
        lklAutorizadas.Font = New Font("Verdana", 9, FontStyle.Bold)

        lklNuevas.LinkVisited = False
        lklNuevas.Font = New Font("Verdana", 9, FontStyle.Regular)

        lklRecibidas.LinkVisited = False
        lklRecibidas.Font = New Font("Verdana", 9, FontStyle.Regular)

        ' This view binds the same properties as the "new" view; the two differ only in which link
        ' is marked visited, so any other difference is left to `FiltrarOrdenes`.
        colCantPendienteFact.DataPropertyName = "v_CantidadPendienteFacturaLinea"
        colCantPendienteRemito.DataPropertyName = "v_CantidadPendienteRemitoLinea"

        FiltrarOrdenes()
    End Sub
    Private Sub lklFiltros_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklNuevas.LinkClicked
        lklNuevas.LinkVisited = True
        lklNuevas.Font = New Font("Verdana", 9, FontStyle.Bold)

        lklAutorizadas.LinkVisited = False
        lklAutorizadas.Font = New Font("Verdana", 9, FontStyle.Regular)

        lklRecibidas.LinkVisited = False
        lklRecibidas.Font = New Font("Verdana", 9, FontStyle.Regular)

        colCantPendienteFact.DataPropertyName = "v_CantidadPendienteFacturaLinea"
        colCantPendienteRemito.DataPropertyName = "v_CantidadPendienteRemitoLinea"

        FiltrarOrdenes()
    End Sub
#End Region

    Protected Function ControlVencida() As Boolean
        ' True unless the order is overdue and has no additional entry "habilitada" with value
        ' "1"; a non-overdue order always passes.
        If Cls.Ordencompra.vVencida AndAlso Not Cls.Ordencompra.hasAdicional("habilitada", "1") Then Return False
        Return True
    End Function

    Private Sub VerificarAcciones()
        ' Nothing to hide when the list is missing or empty.
        If listaOcultarAcciones Is Nothing OrElse Not listaOcultarAcciones.Any() Then Return
        For Each ocultar As String In listaOcultarAcciones
            ' Tokens are trimmed, so "OCULTAR TOTALES, OCULTAR CARGA REMITO" matches both despite
            ' the space after the comma. Matching is case-sensitive, and unknown tokens are
            ' ignored.
            Select Case ocultar.Trim
                Case "OCULTAR TOTALES"
                    colTotal.Visible = False
                    colPrecioUnitarioLinea.Visible = False
                    colTotalLinea.Visible = False
                    colImporteGasto.Visible = False
                    lblGTotal.Visible = False
                    lblGDiferencia.Visible = False
                Case "OCULTAR CARGA FACTURAS"
                    btnCargarFactura.Visible = False
                    btnCargarFacturaPrueba.Visible = False
                Case "OCULTAR CARGA REMITO"
                    btnCargarRemito.Visible = False
                Case "OCULTAR CAJA CHICA"
                    btnCargarGastoCaja.Visible = False
                    btnCargarGastoCajaPru.Visible = False
                Case "OCULTAR RESPONSABLE COMPRA"
                    btnUsuarioCompra.Visible = False
                Case "OCULTAR RECIBIR COMPRA"
                    btnUsuarioRecibe.Visible = False
                Case "OCULTAR AGREGAR ORDENES"
                    tsddBtnAgregar.Visible = False
            End Select
        Next
    End Sub
    Private Sub dgvOrdenesCompra_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvOrdenesCompra.DataBindingComplete
        For Each dr As Windows.Forms.DataGridViewRow In dgvOrdenesCompra.Rows
            ' Every bound item is cast to `ordencompra`. Non-overdue rows are reset explicitly,
            ' because a row can keep an old style after the data is rebound.
            If CType(dr.DataBoundItem, ordencompra).vVencida Then
                'Agrego Codigo para habilitar el cambio de color de la celda cuando la OC esta vencida
                dr.Cells(colOrdVencida.Index).Style.BackColor = Me.pnlLeyendaVencida.BackColor
                dr.Cells(colOrdVencida.Index).Style.SelectionBackColor = Me.pnlLeyendaVencida.BackColor
                dr.Cells(colOrdVencida.Index).ToolTipText = "Orden Vencida"
            Else
                dr.Cells(colOrdVencida.Index).Style.BackColor = dgvOrdenesCompra.DefaultCellStyle.BackColor
                dr.Cells(colOrdVencida.Index).Style.SelectionBackColor = dgvOrdenesCompra.DefaultCellStyle.SelectionBackColor
                dr.Cells(colOrdVencida.Index).ToolTipText = ""
            End If
        Next
    End Sub
    Private Sub cmsLineasAuth_Opening(sender As Object, e As CancelEventArgs) Handles cmsLineasAuth.Opening
        ' Everything starts disabled, so with no selection all menu actions stay off, and any
        ' action a branch below does not set stays off.
        For Each i As ToolStripItem In cmsLineasAuth.Items : i.Enabled = False : Next
        Dim UsaOrdenCompraGasto As Boolean = cfg_Configuracion.Param_USA_ORDEN_COMPRA_GASTO
        If UnRegistroSeleccionadoCorrectamente() Then
            With Cls.Ordencompra
                If .vVencida Then
                    ' An overdue order allows only the unlock action, whatever its state.
                    For Each t In cmsLineasAuth.Items : t.Enabled = False : Next
                    btnHabilitarVencida.Enabled = True
                    btnHabilitarVencida.Visible = True
                Else
                    btnHabilitarVencida.Visible = False
                    btnAutorizar.Enabled = .estado = "INICIADO"
                    ' Invoice loading needs an approved or received order with no invoice yet and
                    ' at least one line with a pending invoice quantity. The test variant also
                    ' needs that line to have `impuesto_id` = 0. Example: an approved order whose
                    ' only pending line has `impuesto_id` 5 enables the regular button but not the
                    ' test one.
                    btnCargarFactura.Enabled = (.estado = "APROBADO" OrElse .estado = "RECIBIDO") AndAlso .factura_id = 0 AndAlso .lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0)
                    btnCargarFacturaPrueba.Enabled = (.estado = "APROBADO" OrElse .estado = "RECIBIDO") AndAlso .factura_id = 0 AndAlso .lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0 AndAlso x.impuesto_id = 0)
                    btnCargarRemito.Enabled = (.estado = "APROBADO" OrElse .estado = "RECIBIDO") AndAlso .lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteRemitoLinea > 0)
                    ' Petty-cash expense needs an approved, uninvoiced order with no line linked
                    ' to any voucher line and no product lines. The test variant also rejects
                    ' lines that carry a tax.
                    btnCargarGastoCajaPru.Enabled = .estado = "APROBADO" AndAlso .factura_id = 0 AndAlso .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any).Count = 0 AndAlso Not .lst_OrdencompraLinea.Exists(Function(x) x.impuesto_id > 0) AndAlso Not .lst_OrdencompraLinea.Exists(Function(x) x.producto_id > 0)
                    btnCargarGastoCaja.Enabled = .estado = "APROBADO" AndAlso .factura_id = 0 AndAlso .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any).Count = 0 AndAlso Not .lst_OrdencompraLinea.Exists(Function(x) x.producto_id > 0)
                    ' Deletion is allowed only when there is no invoice, no expense and no line
                    ' linked to an invoice line or delivery-note line.
                    btnEliminarOrdenCompra.Enabled = .factura_id = 0 AndAlso .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.FindAll(Function(oclcl) oclcl.factura_linea_id > 0 OrElse oclcl.remito_linea_id > 0).Any).Count = 0 AndAlso .gasto_id = 0
                    btnModificarOC.Enabled = .estado = "INICIADO" AndAlso .factura_id = 0 AndAlso .lst_OrdencompraLinea.FindAll(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any).Count = 0 AndAlso .gasto_id = 0
                    ' A purchase responsible can be assigned only after authorization and only
                    ' once.
                    btnUsuarioCompra.Enabled = .usuario_auth_id > 0 AndAlso .usuario_compra_id = 0
                    ' Receiving stays available after authorization until a receiver is set and at
                    ' least one line is linked to a voucher line.
                    btnUsuarioRecibe.Enabled = If(.usuario_auth_id > 0, .usuario_recibe_id = 0 OrElse Not .lst_OrdencompraLinea.Exists(Function(l) l.lst_ordencompra_linea_comprobante_linea.Any), False)
                End If
            End With
            ' Printing is enabled only for a single correctly selected order.
            btnImprimirOC.Enabled = True
        ElseIf dgvOrdenesCompra.SelectedRows.Count > 1 Then
            btnHabilitarVencida.Visible = False
            'si las ordenes elegidas no están vencidas, entonces quiero ver la opción de generar factuar/remito
            btnCargarFactura.Enabled = Cls.PodemosGenerarFacturaDeVariasOrdenesCompra(dgvOrdenesCompra.SelectedRows)
            btnCargarFacturaPrueba.Enabled = Cls.PodemosGenerarFacturaPruebaDeVariasOrdenesCompra(dgvOrdenesCompra.SelectedRows)
            btnCargarRemito.Enabled = Cls.PodemosGenerarRemitoDeVariasOrdenesCompra(dgvOrdenesCompra.SelectedRows)
        End If
    End Sub
End Class
