' The form lists purchase orders for a date range and branch and shows an order's lines, expenses
' and taxes in grids fed by four binding sources. The constructors store the shared session
' instance, and optionally a supplier on Cls, before the form is loaded. The Load handler styles
' the form, binds the grids, fills the filters and runs a first search through btnBuscar_Click. It
' then sets which buttons can be seen, first by permission and then by the list of hidden actions.
' The three link handlers change the properties behind the two pending-quantity columns and
' reapply the filter. After each binding, expired orders get the legend colour in their expiry
' cell.
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Spin
Imports Telerik.WinControls.UI.Docking
Imports modFunciones
Imports modTarjeta.ClsTarjeta
Imports modEntities
Imports modEstilos
Imports modPermisos
Imports modRecursos


Partial Public Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This item is created only in Load, and only when the ministry print-format parameter is on.
    ''' Otherwise it stays Nothing, so any code that uses it must check for that.
    ''' </summary>
    Private WithEvents btnDatosContratacion As ToolStripMenuItem

    ''' <summary>
    ''' Holds the loaded order list, the current order and the optional supplier. Constructors may
    ''' set Proveedor on it before InitializeComponent runs.
    ''' </summary>
    Protected Cls As New ClsAutorizarOrdenesCompra

    ''' <summary>
    ''' Each binding source starts on an empty typed list, so the grids can bind before any search.
    ''' btnBuscar_Click later replaces the DataSource of the orders source.
    ''' </summary>
    Dim bgsOrdenesCompra As New BindingSource(New List(Of ordencompra), "")
    Dim bgsOrdenesCompraLinea As New BindingSource(New List(Of ordencompra_linea), "")
    Dim bgsGastoLinea As New BindingSource(New List(Of gasto_linea), "")
    Dim bgsImpuestos As New BindingSource(New List(Of factura_impuesto), "")

    Protected heredado As Boolean = False
    ''' <summary>
    ''' Stores the prov argument of the supplier constructor, which defaults to True.
    ''' </summary>
    Dim ResetProv As Boolean = False


    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Load reads ClsVariablesSesion.Instancia for styles and permissions, so it has to be set
    ''' before the form loads.
    ''' </summary>
    Sub New(ClsVarSesion As ClsVariablesSesion)
        ClsVariablesSesion.Instancia = ClsVarSesion
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' The supplier column is hidden only after InitializeComponent, because the grid columns exist
    ''' only from then on.
    ''' </summary>
    Sub New(Proveedor As Proveedor, ClsVarSesion As ClsVariablesSesion, Optional prov As Boolean = True)
        ClsVariablesSesion.Instancia = ClsVarSesion
        Cls.Proveedor = Proveedor
        ResetProv = prov
        InitializeComponent()
        dgvOrdenesCompra.Columns(colProveedor.Index).Visible = False
    End Sub

    ''' <summary>
    ''' OcultarAcciones is a comma-separated list. For example, "OCULTAR TOTALES, OCULTAR CAJA
    ''' CHICA" gives two entries, and the second keeps its leading space until VerificarAcciones
    ''' trims it. A null or empty string leaves listaOcultarAcciones as it was.
    ''' </summary>
    Sub New(OcultarAcciones As String, ByVal ClsVarSesion As ClsVariablesSesion, Optional ByVal Proveedor As Proveedor = Nothing)
        If Not String.IsNullOrEmpty(OcultarAcciones) Then
            listaOcultarAcciones = OcultarAcciones.Split(",").ToList()
        End If
        ClsVariablesSesion.Instancia = ClsVarSesion

        If Proveedor IsNot Nothing Then
            Cls.Proveedor = Proveedor
        End If
        InitializeComponent()
        If Proveedor IsNot Nothing Then
            dgvOrdenesCompra.Columns(colProveedor.Index).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the Load logic on demand. If Load also fires, setup runs twice, but the Nothing check
    ''' before the contract-data item stops it from being inserted a second time.
    ''' </summary>
    Public Sub Iniciar()
        FrmAutorizarOrdenesCompra_Load(Me, Nothing)
    End Sub

    Public ReadOnly Property Pestaña As TabPage
        Get
            Return tbpGestionDeCompras
        End Get
    End Property

    ''' <summary>
    ''' Reruns the search with the dates, branch and associated-document filter that are currently
    ''' set.
    ''' </summary>
    Public Sub RefrescarOrdenesCompra()
        btnBuscar_Click(Nothing, Nothing)
    End Sub


    Sub FrmAutorizarOrdenesCompra_Load(sender As Object, e As EventArgs) Handles Me.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        ' Gold is the fallback, and the SEMAFORO_AMARILLO style may then override it. The colour
        ' this leaves is the one DataBindingComplete copies into expired cells, so it has to be
        ' set before the first search below.
        pnlLeyendaVencida.BackColor = Color.Gold
        ClsEstilo.AplicarPropiedad(pnlLeyendaVencida, "BackColor", "SEMAFORO_AMARILLO")
        btnHabilitarVencida.Image = My.Resources.lock
        pnlLeyendaVencida.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom

        ' With auto-generation off, only the designer columns are shown. This is set before the
        ' DataSource so no extra columns get created.
        dgvOrdenesCompra.AutoGenerateColumns = False
        dgvOrdenCompraLinea.AutoGenerateColumns = False
        dgvGastoCompraLinea.AutoGenerateColumns = False
        dgvImpuestos.AutoGenerateColumns = False

        dgvOrdenesCompra.DataSource = bgsOrdenesCompra
        dgvOrdenCompraLinea.DataSource = bgsOrdenesCompraLinea
        dgvGastoCompraLinea.DataSource = bgsGastoLinea
        dgvImpuestos.DataSource = bgsImpuestos

        btnAutorizar.Image = My.Resources.lock
        btnModificarOC.Image = My.Resources.lock
        btnEliminarOrdenCompra.Image = My.Resources.lock

        If cfg_Configuracion.Param_USA_FORMATO_IMPRESION_OC_MINISTERIO AndAlso btnDatosContratacion Is Nothing Then
            btnDatosContratacion = New ToolStripMenuItem("Datos de la contratación")
            ' Placed right after the print item in the lines context menu.
            cmsLineasAuth.Items.Insert(cmsLineasAuth.Items.IndexOf(btnImprimirOC) + 1, btnDatosContratacion)
        End If

        With cbxSucursal
            ' With this permission, the combo lists the branches and preselects the session
            ' branch. Without it, the branch panel is hidden.
            If ClsPermisos.EstaAutorizadoPara(ClsVariablesSesion.Instancia.Usuario, "VER ORDEN COMPRA SUCURSALES", False, "", "Autorizar ver orden de compra sucursales.") Then
                .DisplayMember = "v_EmpresaSucursal"
                .ValueMember = "id"
                .DataSource = ClsEnumerados.Instancia.get_lst_SucursalConLogin(True, False, False)
                .SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
            Else
                .SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
                pnlSucursal.Visible = False
            End If

        End With

        cbxCompAsociado.Text = "AMBOS"

        ' The default range ends today and starts vDiasVencimiento days earlier. For example, a
        ' value of 30 gives a start date 30 days before today.
        dtpDesde.Value = ClsMain.FechaHoy.AddDays(ordencompra.vDiasVencimiento * -1)
        dtpHasta.Value = ClsMain.FechaHoy


        ' The first search runs only after every filter has its default value.
        btnBuscar_Click(Nothing, Nothing)

        spcDerecha.Panel2Collapsed = True

        RestringirFunciones()

        ' Attaches the finder to the orders grid and colours the finder and each of its child
        ' controls light blue.
        GridFinder1.Timer(10000)
        GridFinder1.Grilla = dgvOrdenesCompra
        GridFinder1.BackColor = Color.LightBlue
        For Each ctrl As Control In GridFinder1.Controls
            ctrl.BackColor = Color.LightBlue
        Next
        GridFinder1.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub RestringirFunciones()
        Dim ua As New usuario_autorizado

        ' This is a second check of the branch permission, with its own description. When it
        ' fails, the combo is also disabled.
        If Not usuario_autorizado.EstaAutorizado("VER ORDEN COMPRA SUCURSALES", "Habilita un filtro de selección de otras sucursales para autorizar órdenes de compra.", 0) Then
            cbxSucursal.Enabled = False
        End If

        ' The invoice and expense buttons depend on permission for the registration form. The two
        ' checks differ only in the fourth constructor argument, False for invoices and True for
        ' expenses.
        Dim AccesoCargoFacturas As Boolean = ClsPermisos.getPermisoForm(New FrmRegistracionProv(New Proveedor, Nothing, True, False, ""))
        btnCargarFactura.Visible = AccesoCargoFacturas
        btnCargarFacturaPrueba.Visible = AccesoCargoFacturas

        Dim AccesoCargoGastos As Boolean = ClsPermisos.getPermisoForm(New FrmRegistracionProv(New Proveedor, Nothing, True, True, ""))
        btnCargarGastoCaja.Visible = AccesoCargoGastos
        btnCargarGastoCajaPru.Visible = AccesoCargoGastos
        btnSeparadorFacturas.Visible = AccesoCargoGastos

        ' Runs last, so a hidden action can hide a button that permissions allowed, but it never
        ' shows one.
        VerificarAcciones()
    End Sub


    Private Sub FrmAutorizarOrdenesCompraNuevo_Shown(sender As Object, e As EventArgs) Handles Me.Shown


        ' The tab-change handler is raised once the form is visible, with the tab's parent as
        ' sender, so that setup for the selected tab runs.
        tbcPestanias_SelectedIndexChanged(tbpGestionDeCompras.Parent, New System.EventArgs())
    End Sub

    Protected Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click

        Cls.CargarOrdenes(dtpDesde.Value, dtpHasta.Value, cbxSucursal.SelectedItem, cbxCompAsociado.SelectedItem)

        ' Each search replaces the whole list. FiltrarOrdenes then reapplies the view that is
        ' currently selected. Mono's grid fails when a shorter list comes under a current row past
        ' its end: the first row is made current before.
        bgsOrdenesCompra.Position = 0
        bgsOrdenesCompra.DataSource = Cls.lst_ordenCompra

        FiltrarOrdenes()

    End Sub

    Private Sub lklRecibidas_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklRecibidas.LinkClicked
        lklRecibidas.LinkVisited = True
        lklRecibidas.Font = New Font("Verdana", 9, FontStyle.Bold)

        lklNuevas.LinkVisited = False
        lklNuevas.Font = New Font("Verdana", 9, FontStyle.Regular)
        lklAutorizadas.LinkVisited = False
        lklAutorizadas.Font = New Font("Verdana", 9, FontStyle.Regular)

        ' The received view binds the pending columns to the vCantidadPendienteARecibir
        ' properties. The new and authorized views use the v_CantidadPendiente…Linea properties
        ' instead.
        colCantPendienteFact.DataPropertyName = "vCantidadPendienteARecibirFact"
        colCantPendienteRemito.DataPropertyName = "vCantidadPendienteARecibirRemito"
        FiltrarOrdenes()
    End Sub

    Private Sub lklAutorizadas_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklAutorizadas.LinkClicked
        lklAutorizadas.LinkVisited = True
        lklAutorizadas.Font = New Font("Verdana", 9, FontStyle.Bold)
        lklNuevas.LinkVisited = False
        lklNuevas.Font = New Font("Verdana", 9, FontStyle.Regular)
        lklRecibidas.LinkVisited = False
        lklRecibidas.Font = New Font("Verdana", 9, FontStyle.Regular)

        colCantPendienteFact.DataPropertyName = "v_CantidadPendienteFacturaLinea"
        colCantPendienteRemito.DataPropertyName = "v_CantidadPendienteRemitoLinea"
        FiltrarOrdenes()
    End Sub


    ''' <summary>
    ''' Handles the "new" link and uses the same column bindings as the authorized view.
    ''' </summary>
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
    Protected Function ControlVencida() As Boolean
        ' True when the current order is not expired, or when it carries the additional value
        ' "rehabilitada" = "1". It reads Cls.Ordencompra, so a current order must already be set.
        Return (Not Cls.Ordencompra.vVencida) OrElse (Cls.Ordencompra.hasAdicional("rehabilitada", "1"))
    End Function

    Private Sub VerificarAcciones()
        ' A null or empty list leaves visibility as the permissions set it.
        If listaOcultarAcciones IsNot Nothing AndAlso listaOcultarAcciones.Any Then
            For Each accion In listaOcultarAcciones
                ' Matching is exact and case-sensitive after Trim, and unknown entries are
                ' ignored.
                Select Case accion.Trim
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
        End If
    End Sub
    ''' <summary>
    ''' Runs after every rebind. Both branches set all three properties, so a cell never keeps the
    ''' colour or tooltip of an earlier state. The selection colour matches the back colour, so an
    ''' expired cell stays marked while its row is selected.
    ''' </summary>
    Private Sub dgvOrdenesCompra_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvOrdenesCompra.DataBindingComplete
        For Each row As DataGridViewRow In dgvOrdenesCompra.Rows
            If DirectCast(row.DataBoundItem, ordencompra).vVencida Then
                row.Cells(colOrdVencida.Index).Style.BackColor = pnlLeyendaVencida.BackColor
                row.Cells(colOrdVencida.Index).Style.SelectionBackColor = pnlLeyendaVencida.BackColor
                row.Cells(colOrdVencida.Index).ToolTipText = "Orden Vencida"
            Else
                row.Cells(colOrdVencida.Index).Style.BackColor = dgvOrdenesCompra.DefaultCellStyle.BackColor
                row.Cells(colOrdVencida.Index).Style.SelectionBackColor = dgvOrdenesCompra.DefaultCellStyle.SelectionBackColor
                row.Cells(colOrdVencida.Index).ToolTipText = ""
            End If
        Next
    End Sub

End Class
