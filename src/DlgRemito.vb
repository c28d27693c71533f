' Lets the user pick one remito from a grid and hands it back to the caller. The constructor only
' stores the search inputs in Cls. Load runs the search and binds the results through bgsRemito.
' Changing the selection shows that remito's lines and totals in the second grid, and the search
' box and date range filter the list. Accept puts the current row's remito in Tag and closes with
' DialogResult OK.
Imports modEntities

Public Class DlgRemito

#Region "ATRIBUTOS"
    ''' <summary>
    ''' Cls carries the search inputs (Entidad, blkLstRemito) and the results (lst_Remito, Remito),
    ''' which the handlers below share.
    ''' </summary>
    Public Cls As ClsRemito = New ClsRemito()
    ''' <summary>
    ''' Keeps the full unfiltered list, and btnBuscar always filters from it, so filters never stack
    ''' on a previous filter's result.
    ''' </summary>
    Public bgsRemito As BindingSource = New BindingSource(GetType(remito), "") ' typed before the grid binds (Mono maps the columns then)
    Private i As Integer = New Integer()
    ''' <summary>
    ''' Stored by the constructor and passed to Cls.BuscarRemitos in Load, together with TipoRemito.
    ''' </summary>
    Dim pendiente As String
    Dim TipoRemito As String
#End Region

#Region "CONTRUCTOR"
    ''' <summary>
    ''' Entidad and blackListRemitos default to Nothing and go straight to Cls. No search runs until
    ''' the form loads.
    ''' </summary>
    Public Sub New(ByVal pendientes As String, ByVal Tipo As String, Optional ByVal Entidad As entidad = Nothing, Optional ByVal blackListRemitos As List(Of remito) = Nothing)
        Me.InitializeComponent()
        Call modEstilos.ClsEstilo.AplicarEstilo(Me, modEntities.ClsVariablesSesion.Instancia)
        ' Only the designer-defined columns appear, not one column per property.
        dgvLineas.AutoGenerateColumns = False
        dgvRemitos.AutoGenerateColumns = False
        TipoRemito = Tipo
        pendiente = pendientes ' es para saber si busca los remitos pendientes
        Cls.Entidad = Entidad
        Cls.blkLstRemito = blackListRemitos 'Evita que se muestren remitos ya utilizados
    End Sub
#End Region

#Region "FORMULARIO"
    Private Sub DlgRemito_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Cls.SetDgvStyle(dgvLineas)
        Call Cls.SetDgvStyle(dgvRemitos)
        lblTotalProd.Text = "Cant.Productos: "
        lblValorRemito.Text = "Valor Total: "
        dgvRemitos.DataSource = bgsRemito
        ' This must run before the next line, which binds Cls.lst_Remito as the search fills it.
        Call Cls.BuscarRemitos(pendiente, TipoRemito, Cls.Entidad)
        bgsRemito.DataSource = Cls.lst_Remito
        dgvRemitos.DataSource = bgsRemito
        ' Only Load and btnBuscar change Accept's enabled state, and Load only ever turns it on.
        If dgvRemitos.Rows.Count > 0 Then
            btnAceptar.Enabled = True
        End If
    End Sub
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' The caller reads Tag after DialogResult OK. Tag is Nothing when the grid has no current
        ' row. Cancel and Escape close without setting either.
        Me.Tag = RemitoSeleccionado()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The note of the grid's current row, in the list the grid shows (the full one or a filter's);
    ''' Nothing when the grid has no current row.
    ''' </summary>
    Private Function RemitoSeleccionado() As remito
        If dgvRemitos.CurrentRow IsNot Nothing Then
            ' This works for both sources the grid may show, bgsRemito or a filtered List, since
            ' each holds remito items.
            Return dgvRemitos.CurrentRow.DataBoundItem
        Else
            Return Nothing
        End If
    End Function
    Private Sub dgvRemitos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvRemitos.SelectionChanged
        '---Solo 1r elemento seleccionado
        If dgvRemitos.SelectedRows.Count <> 1 Then Exit Sub
        Cls.Remito = RemitoSeleccionado()
        dgvLineas.DataSource = Cls.Remito.lst_RemitoLinea
        Call CalcularTotales()
    End Sub
    Private Sub chkFecha_CheckedChanged(sender As Object, e As EventArgs) Handles chkFecha.CheckedChanged
        If chkFecha.Checked = True Then
            dtpFechaDesde.Enabled = True
            dtpFechaHasta.Enabled = True
        Else
            dtpFechaDesde.Enabled = False
            dtpFechaHasta.Enabled = False
        End If
    End Sub
    Private Sub txtNroPedido_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNroPedido.KeyPress
        ' Text changes already search on every keystroke, so Enter just repeats the same search.
        If e.KeyChar = ChrW(Keys.Enter) Then
            btnBuscar_Click(sender, e)
        End If
    End Sub
    Private Sub txtNroPedido_TextChanged(sender As Object, e As EventArgs) Handles txtNroPedido.TextChanged
        btnBuscar_Click(sender, e)
    End Sub
    Private Sub DlgRemito_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub dgvRemitos_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRemitos.CellDoubleClick
        btnAceptar_Click(sender, e)
    End Sub
#End Region

#Region "METODOS PRIVADOS"
    Private Sub CalcularTotales()

        ' Cls.Remito must already be set, which the selection handler does before calling this.
        lblTotalProd.Text = "Cant.Productos: " & Cls.Remito.lst_RemitoLinea.Count
        lblValorRemito.Text = "Valor Total: " & Cls.Remito.v_totalCosto.ToString
    End Sub
#End Region

#Region "METODOS PUBLICOS"
    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        ' Number matching is substring matching on the number's text, so "12" matches 112 and
        ' 1200. The date bounds are inclusive and compare the pickers' full values, time of day
        ' included.
        If txtNroPedido.Text <> "" And chkFecha.Checked Then
            dgvRemitos.DataSource = bgsRemito.Cast(Of remito).Where(Function(r) r.num_remito.ToString.Contains(txtNroPedido.Text) And r.fechahora >= dtpFechaDesde.Value And r.fechahora <= dtpFechaHasta.Value).ToList
        ElseIf txtNroPedido.Text <> "" And chkFecha.Checked = False Then
            dgvRemitos.DataSource = bgsRemito.Cast(Of remito).Where(Function(r) r.num_remito.ToString.Contains(txtNroPedido.Text)).ToList
        ElseIf txtNroPedido.Text = "" And chkFecha.Checked Then
            dgvRemitos.DataSource = bgsRemito.Cast(Of remito).Where(Function(r) r.fechahora >= dtpFechaDesde.Value And r.fechahora <= dtpFechaHasta.Value).ToList
        Else
            ' With no number and no date filter, the grid goes back to the full BindingSource.
            dgvRemitos.DataSource = bgsRemito
        End If
        ' Accept follows whether the filter left any rows.
        If dgvRemitos.Rows.Count > 0 Then
            btnAceptar.Enabled = True
        Else
            btnAceptar.Enabled = False
        End If
    End Sub
#End Region

End Class
