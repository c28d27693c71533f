' Stand-in base: the treasury module's dialog that lists a customer's instalments (libro_diario)
' to pick from; modCompras extends it (src/DlgAnticiposProv.vb) and fills the list itself. It shows
' the rows it is given in dgvCuotas; Aceptar returns the chosen row in Tag (a List(Of libro_diario)
' when several may be chosen), Cancelar lets the caller go on.
Public Class DlgCuotasCliente
    Inherits Form

    ''' <summary>The instalments the dialog lists.</summary>
    Public Class ClsCuotasCliente
        Inherits ClsMain

        Private _lst_LibroDiario As List(Of libro_diario)
        Public Property lst_LibroDiario As List(Of libro_diario)
            Get
                If _lst_LibroDiario Is Nothing Then _lst_LibroDiario = New List(Of libro_diario)
                Return _lst_LibroDiario
            End Get
            Set(value As List(Of libro_diario))
                _lst_LibroDiario = value
            End Set
        End Property
    End Class

    Public Cls As New ClsCuotasCliente
    Public Property AgruparPorCuenta As Boolean
    Protected seleccionMultiple As Boolean

    Protected WithEvents dgvCuotas As New DataGridView
    Protected WithEvents btnAceptar As New Button
    Protected WithEvents btnCancelar As New Button

    Public Sub New()
        Me.New(ClsVariablesSesion.Instancia, False, False, False)
    End Sub

    ''' <summary>soloPendientes is the real dialog's own search filter: the rows come from the derived dialog here, so it is not used.</summary>
    Public Sub New(sesion As ClsVariablesSesion, seleccionMultiple As Boolean, soloPendientes As Boolean, agruparPorCuenta As Boolean)
        Me.seleccionMultiple = seleccionMultiple
        Me.AgruparPorCuenta = agruparPorCuenta
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        btnAceptar.Text = "Aceptar"
        btnCancelar.Text = "Cancelar"
        pnl.Controls.Add(btnCancelar)
        pnl.Controls.Add(btnAceptar)
        dgvCuotas.Dock = DockStyle.Fill
        dgvCuotas.ReadOnly = True
        dgvCuotas.AllowUserToAddRows = False
        dgvCuotas.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvCuotas.MultiSelect = seleccionMultiple
        Controls.Add(dgvCuotas)
        Controls.Add(pnl)
        AcceptButton = btnAceptar
        CancelButton = btnCancelar
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(800, 460)
        Text = "Cuotas"
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        Dim elegidas = (From r As DataGridViewRow In dgvCuotas.SelectedRows Order By r.Index Select CType(r.DataBoundItem, libro_diario)).ToList
        If Not elegidas.Any Then Return
        Tag = If(seleccionMultiple, CObj(elegidas), elegidas.First)
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        DialogResult = DialogResult.Cancel
    End Sub

End Class
