' Lists purchase invoice lines (type "COMPRA") for chosen products within a date range, shown in
' dgvFacturas. The constructor sets a default range and runs the Load handler, which styles the
' form and copies the range into the date pickers. A search, started by the button or by Enter in
' txtcod_Bar, looks up products by the typed text, falls back to a product picker dialog, and
' queries invoice lines. Products are remembered in prodsBuscados only when the query returns
' rows, so RefrescarOrdenesEntrega can repeat it later.
Imports modEntities
Imports modEstilos

Public Class FrmProductosComprados
    Private bgsFacturas As New BindingSource, bgsDetalleF As New BindingSource
    Private Cls As New ClsMain
    Private ClsEst As New ClsEstilo(Nothing)
    ''' <summary>
    ''' Range copied into the pickers on Load; setFechas replaces it, while queries read the pickers
    ''' instead.
    ''' </summary>
    Dim desde, hasta As Date
    ''' <summary>
    ''' Products from the last search that returned rows; stays empty until then, which makes
    ''' RefrescarOrdenesEntrega start a fresh search.
    ''' </summary>
    Private prodsBuscados As New List(Of producto)

    Public Event RefreshNeeded(motivo As ClsEnumerados.MotivoRefresh)
    Public Sub New()
        InitializeComponent()

        Iniciar()
    End Sub


    Public Sub Iniciar()
        desde = Cls.FirstDay(ClsMain.FechaHoy.AddMonths(-2))
        hasta = Cls.LastDay(ClsMain.FechaHoy.AddMonths(1))
        ' Load also handles MyBase.Load, so it runs here and again when the form is shown; each
        ' run reapplies the style and these dates.
        FrmProductosComprados_Load(Me, Nothing)
    End Sub


    Public ReadOnly Property Pestaña As TabPage
        Get
            Return tbpFacturas
        End Get
    End Property

    Public Sub RefrescarOrdenesEntrega()
        If prodsBuscados.Any Then
            Me.Cursor = Cursors.WaitCursor
            dgvFacturas.DataSource = factura_linea.FillListByCompraProductos(dtpDesde.Value, dtpHasta.Value, prodsBuscados, "COMPRA")
            Me.Cursor = Cursors.Default
        Else
            btnBuscarFacturas_Click(Nothing, Nothing)
        End If
    End Sub

    Public Sub setFechas(ByVal desde As Date, ByVal hasta As Date)
        ' A Date compared with Nothing matches Date.MinValue, so an unset desde replaces both
        ' dates with a six-month-back range, discarding the passed hasta.
        If desde = Nothing Then
            desde = Cls.FirstDay(ClsMain.FechaHoy.AddMonths(-6))
            hasta = Cls.LastDay(ClsMain.FechaHoy.AddMonths(1))
        End If
        Me.desde = desde
        Me.hasta = hasta
        ' Each assignment fires a ValueChanged handler that moves the other picker's limit.
        dtpDesde.Value = desde
        dtpHasta.Value = hasta
    End Sub


    Private Sub ControlarPermisos()
    End Sub

    Private Sub ConfigurarColumnas()
    End Sub

    Private Sub FrmProductosComprados_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEst.AplicarEstilo(Me, False)

        splPrincipal.Panel2Collapsed = True

        dtpDesde.Value = desde
        dtpHasta.Value = hasta

        dgvFacturas.AutoGenerateColumns = False
        ' The loading-currency cost column only makes sense when more than one currency exists.
        If ClsEnumerados.Instancia.lst_Moneda.Count > 1 Then
            colProdCostoMonedaCarga.Visible = True
        Else
            colProdCostoMonedaCarga.Visible = False
        End If

    End Sub

    Private Sub btnBuscarFacturas_Click(sender As Object, e As EventArgs) Handles btnBuscarFacturas.Click
        Me.Cursor = Cursors.WaitCursor
        Dim lst As New List(Of factura_linea)
        Dim prods As New List(Of producto)
        If txtcod_Bar.Text.Length > 0 Then
            ' The typed text is the only filter given; every other criterion is passed empty, zero
            ' or unset.
            prods = producto.FillListByFilter(Cls.getConn, txtcod_Bar.Text, "", "", 0, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
        End If

        ' With no text or no match, the user picks products; on OK the dialog's Tag must hold a
        ' List(Of producto).
        If prods.Any = False Then
            Using dlg As New modStock.dlgProductoLista
                If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    prods = CType(dlg.Tag, List(Of producto))
                End If
            End Using
        End If

        If prods.Any Then
            lst = factura_linea.FillListByCompraProductos(dtpDesde.Value, dtpHasta.Value, prods, "COMPRA")
            ' On zero rows the grid, prodsBuscados and the typed text are left unchanged and only
            ' a message is shown.
            If lst.Count > 0 Then
                dgvFacturas.DataSource = lst
                prodsBuscados = prods
                txtcod_Bar.Text = ""
            Else
                MessageBox.Show("No se encontraron resultados para el producto con los criterios de búsqueda seleccionado." & Chr(13) & Chr(10) & "Intente ampliando el rango de fechas.", "Buscar Productos Comprados", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CargarDetalleDeFactura()

    End Sub

    Private Sub dgvFacturas_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFacturas.SelectionChanged
    End Sub

    Private Sub dgvFacturas_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturas.DataBindingComplete

    End Sub
    Private Sub dgvFacturaLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs)
    End Sub

    Private Sub dtpHasta_ValueChanged(sender As Object, e As EventArgs) Handles dtpHasta.ValueChanged
        ' The two handlers keep Desde no later than Hasta by bounding each picker with the other's
        ' value.
        dtpDesde.MaxDate = dtpHasta.Value
    End Sub

    Private Sub dtpDesde_ValueChanged(sender As Object, e As EventArgs) Handles dtpDesde.ValueChanged
        dtpHasta.MinDate = dtpDesde.Value
    End Sub

    Private Function UnRegistroSeleccionadoCorrectamente() As Boolean
        ' True only for exactly one selected row that also has a current row.
        If dgvFacturas.SelectedRows.Count = 1 AndAlso dgvFacturas.CurrentRow IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub txtcod_Bar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtcod_Bar.KeyPress
        ' Enter (character 13) runs the same search as the button.
        If e.KeyChar = Chr(13) Then
            btnBuscarFacturas_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub VerDetalleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerDetalleToolStripMenuItem.Click
    End Sub


    Private Sub LimpiarGrillas()
        bgsFacturas.DataSource = Nothing
        bgsDetalleF.DataSource = Nothing
    End Sub

End Class
