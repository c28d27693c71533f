' Searches purchase invoice lines for chosen products within a date range and shows them in a
' grid. Construction sets a default range and runs the Load handler directly to style the form and
' fill the date pickers. A search takes products from the typed code or, if none match, from a
' product picker dialog, then queries "COMPRA" lines between the two picker dates. The product
' list of the last search that returned lines is kept, so RefrescarOrdenesEntrega can rerun the
' same query without asking again. The two pickers bound each other so the start date never passes
' the end date.
Imports modEntities
Imports MySql.Data.MySqlClient
Imports modEstilos
Imports modStock

Public Class FrmProductosComprados
    Private bgsFacturas As New BindingSource
    Private bgsDetalleF As New BindingSource
    Dim Cls As New ClsMain
    Dim ClsEst As New ClsEstilo(Nothing)

    '************************************************************
    ' Evento que en este caso informa al contenedor q hubo cambios
    ' en una Factura o bien se dio de alta una Nueva
    Event RefreshNeeded(ByVal motivo As ClsEnumerados.MotivoRefresh)

    ''' <summary>
    ''' Range loaded into the pickers by the Load handler; set by Iniciar and setFechas.
    ''' </summary>
    Private desde As Date
    Private hasta As Date
    ''' <summary>
    ''' Products of the last search that returned lines; stays empty until a search succeeds.
    ''' </summary>
    Private prodsBuscados As New List(Of producto)

#Region "Inicio"

    Public Sub New()

        InitializeComponent()
        ' Runs after InitializeComponent because Iniciar writes to the controls through the Load
        ' handler.
        Iniciar()
    End Sub

    Public Sub Iniciar()

        ' Example: if today is in May, the range runs from the first of March to the last day of
        ' June.
        desde = Cls.FirstDay(ClsMain.FechaHoy.AddMonths(-2))
        hasta = Cls.LastDay(ClsMain.FechaHoy.AddMonths(1))
        Call FrmProductosComprados_Load(Me, Nothing)

    End Sub

    Public ReadOnly Property Pestaña() As TabPage
        Get
            Return Me.tbpFacturas
        End Get
    End Property

    Public Sub RefrescarOrdenesEntrega()

        ' With remembered products the query reruns silently with the current picker dates;
        ' otherwise the full search runs, which may open the picker dialog.
        If prodsBuscados.Any Then
            dgvFacturas.DataSource = factura_linea.FillListByCompraProductos(dtpDesde.Value, dtpHasta.Value, prodsBuscados, "COMPRA")
        Else
            Call btnBuscarFacturas_Click(Nothing, Nothing)
        End If

    End Sub

    Public Sub setFechas(ByVal desde As Date, ByVal hasta As Date)

        ' A Date parameter equal to Nothing is Date.MinValue, so passing no start date selects six
        ' months back to one month ahead.
        If desde = Nothing Then
            ' Grabo con valores x defecto
            Me.desde = Cls.FirstDay(ClsMain.FechaHoy.AddMonths(-6))
            Me.hasta = Cls.LastDay(ClsMain.FechaHoy.AddMonths(1))
            ' Setting a picker raises its ValueChanged, which moves the other picker's MinDate or
            ' MaxDate.
            dtpDesde.Value = Me.desde
            dtpHasta.Value = Me.hasta
        Else
            dtpDesde.Value = desde
            dtpHasta.Value = hasta
            Me.desde = desde
            Me.hasta = hasta
        End If

    End Sub

    Private Sub ControlarPermisos()


    End Sub

#End Region

#Region ""

    Private Sub ConfigurarColumnas()


    End Sub


#End Region

#Region "Buscar - Cargar Facturas y Lienas"

    Private Sub FrmProductosComprados_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ClsEst.AplicarEstilo(Me, False)

        Me.splPrincipal.Panel2Collapsed = True
        dtpDesde.Value = desde
        dtpHasta.Value = hasta
        Me.dgvFacturas.AutoGenerateColumns = False

        ' The cost column in the loading currency is shown only when more than one currency is
        ' configured.
        If ClsEnumerados.Instancia.lst_Moneda.Count > 1 Then
            Me.colProdCostoMonedaCarga.Visible = True
        Else
            Me.colProdCostoMonedaCarga.Visible = False
        End If

    End Sub

    Private Sub btnBuscarFacturas_Click(sender As Object, e As EventArgs) Handles btnBuscarFacturas.Click


        Cursor = Cursors.WaitCursor

        Dim lstDetalle As New List(Of factura_linea)
        Dim lstProductos As New List(Of producto)

        ' A typed code is looked up with only the text filter set; every other filter argument is
        ' empty or zero.
        If txtcod_Bar.Text.Length > 0 Then
            lstProductos = producto.FillListByFilter(Cls.getConn, txtcod_Bar.Text, "", "", 0, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
        End If
        ' When nothing was typed or nothing matched, the picker dialog decides; cancelling it
        ' leaves the list empty and the search ends without a message.
        If lstProductos.Any = False Then
            Using f As New dlgProductoLista
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then 'Abre el dialog del ABM de Productos
                    lstProductos = f.Tag 'Obtingo Lista de Productos Seleccionados
                End If
            End Using
        End If

        If lstProductos.Any() = True Then
            lstDetalle = factura_linea.FillListByCompraProductos(dtpDesde.Value, dtpHasta.Value, lstProductos, "COMPRA")

            ' With no results, the grid and the remembered products keep their previous values.
            If lstDetalle.Count > 0 Then
                dgvFacturas.DataSource = lstDetalle
                ' Remembered for RefrescarOrdenesEntrega; the code box is cleared so the next
                ' Enter starts a fresh lookup.
                prodsBuscados = lstProductos
                txtcod_Bar.Text = ""
            Else
                MessageBox.Show("No se encontraron resultados para el producto con los criterios de búsqueda seleccionado." & vbCrLf & "Intente ampliando el rango de fechas.", "Buscar Productos Comprados", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        Cursor = Cursors.Default

    End Sub

    Private Sub CargarDetalleDeFactura()

    End Sub

    Private Sub dgvFacturas_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFacturas.SelectionChanged
    End Sub

#End Region

#Region "Detalle"


    Private Sub dgvFacturas_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturas.DataBindingComplete

    End Sub

    Private Sub dgvFacturaLinea_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFacturaLinea.DataBindingComplete

    End Sub

#End Region

#Region "Menu"

    Private Sub dtpHasta_ValueChanged(sender As Object, e As EventArgs) Handles dtpHasta.ValueChanged
        ' Together with dtpDesde_ValueChanged, this keeps the start date at or before the end
        ' date.
        dtpDesde.MaxDate = dtpHasta.Value
    End Sub

    Private Sub dtpDesde_ValueChanged(sender As Object, e As EventArgs) Handles dtpDesde.ValueChanged
        dtpHasta.MinDate = dtpDesde.Value
    End Sub

    Private Function UnRegistroSeleccionadoCorrectamente() As Boolean

        ' Valida que sólo un registro este seleccionado en la grilla
        If dgvFacturas.SelectedRows.Count = 1 AndAlso dgvFacturas.CurrentRow IsNot Nothing Then
            Return True
        End If

        Return False

    End Function

    Private Sub txtcod_Bar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtcod_Bar.KeyPress

        ' Enter in the code box runs the same search as the button.
        If e.KeyChar = Chr(Keys.Enter) Then
            btnBuscarFacturas_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub VerDetalleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerDetalleToolStripMenuItem.Click
    End Sub

    Private Sub LimpiarGrillas()

        ' Only the two binding sources are emptied; search results are assigned to
        ' dgvFacturas.DataSource directly.
        bgsFacturas.DataSource = Nothing
        bgsDetalleF.DataSource = Nothing

    End Sub

#End Region

End Class
