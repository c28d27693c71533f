' FrmFacturasCompra: Load, the search by dates/branch/number, the selected invoice and its lines,
' the hot keys of the tab, and the account filter.
Imports modEntities

Partial Public Class FrmFacturasCompra

    ''' <summary>Account whose invoices are listed (FrmGestionBanco sets it); Nothing lists them all.</summary>
    Public Property CuentaAFiltrar As cuenta
        Get
            Return _CuentaAFiltrar
        End Get
        Set(value As cuenta)
            _CuentaAFiltrar = value
        End Set
    End Property

    Public Sub FrmFacturasCompra_Load(sender As Object, e As EventArgs) Handles Me.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        dgvFacturas.AutoGenerateColumns = False
        dgvFacturaLinea.AutoGenerateColumns = False
        dgvFacturaImpuesto.AutoGenerateColumns = False
        ' Mono maps a grid's columns only when it is bound, so each source holds its item type first.
        bgsFacturas.DataSource = GetType(factura)
        bgsDetalleF.DataSource = GetType(factura_linea)
        dgvFacturas.DataSource = bgsFacturas
        dgvFacturaLinea.DataSource = bgsDetalleF
        ' The first call (by Iniciar or by Load) leaves the dates set; a later call keeps them.
        If desde = Nothing Then
            If dtpDesde.Value.Date = dtpHasta.Value.Date Then
                dtpDesde.Value = Cls.FirstDay(ClsMain.FechaHoy.AddMonths(-2))
                dtpHasta.Value = Cls.LastDay(ClsMain.FechaHoy.AddMonths(1))
            End If
            sucursal.SetComboBox(cbxSucursales, False, True, False)
            cbxSucursales.SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
        End If
        btnBuscarFacturas_Click(Nothing, Nothing)
    End Sub

    Public Sub btnBuscarFacturas_Click(sender As Object, e As EventArgs) Handles btnBuscarFacturas.Click
        desde = dtpDesde.Value.Date
        hasta = dtpHasta.Value.Date
        Dim sucursalId As Integer = 0
        If IsNumeric(cbxSucursales.SelectedValue) Then sucursalId = CInt(cbxSucursales.SelectedValue)
        Dim cuentaId As Integer = If(CuentaAFiltrar Is Nothing, 0, CuentaAFiltrar.id)
        Cursor = Cursors.WaitCursor
        Try
            Cls.CargarlstFacturasCompra(desde, hasta, sucursalId, cuentaId, txtNumero.Text.Trim)
            ' Mono's grid fails when the current row lies past the end of the new list.
            bgsFacturas.Position = 0
            bgsFacturas.DataSource = Cls.lstFacturasCompra
        Finally
            Cursor = Cursors.Default
        End Try
        dgvFacturas_SelectionChanged(Nothing, Nothing)
    End Sub

    ''' <summary>The current row becomes Cls.Factura; its lines and taxes fill the lower grids.</summary>
    Private Sub dgvFacturas_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFacturas.SelectionChanged
        If dgvFacturas.CurrentRow Is Nothing OrElse Not TypeOf dgvFacturas.CurrentRow.DataBoundItem Is factura Then
            Cls.Factura = Nothing
            bgsDetalleF.DataSource = Nothing
            dgvFacturaImpuesto.DataSource = Nothing
            Return
        End If
        Cls.Factura = CType(dgvFacturas.CurrentRow.DataBoundItem, factura)
        ' As with the invoices: the current line must not lie past the end of the new list.
        bgsDetalleF.Position = 0
        bgsDetalleF.DataSource = Cls.Factura.lst_FacturaLinea.FindAll(Function(fl) fl.EstadoFila <> "D")
        dgvFacturaImpuesto.DataSource = Cls.Factura.lst_FacturaImpuesto.FindAll(Function(fi) fi.EstadoFila <> "D")
    End Sub

    Private Sub ColocarHotKeys(agregarTodo As Boolean)
        If agregarTodo Then
            ClsEst.ManejarKeyDown(tbpFacturasCompra.FindForm, True)
            ClsEst.HotKeysBasicas(tbpFacturasCompra, tbpFacturasCompra.FindForm)
        End If
        ClsEst.AddHotKey(tbpFacturasCompra.FindForm, btnBuscarFacturas, "BUSCAR", "Buscar Facturas")
    End Sub

    Private Sub QuitarHotKeys()
        ClsEst.ManejarKeyDown(tbpFacturasCompra.FindForm, False)
    End Sub

End Class
