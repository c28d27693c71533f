''' <summary>
''' Stand-in for modCuentas' account picker (the real screen is another module's): lists the
''' accounts of the chart whose number, code or description contains the text typed, and with
''' Aceptar (or a double click) returns the chosen one in Tag with DialogResult OK.
''' </summary>
Public Class DlgCuenta
    Inherits Form

    ''' <summary>
    ''' The session whose connection Buscar queries. When the constructor is given Nothing it falls
    ''' back to the shared session instance, so the dialog can be opened without passing one.
    ''' </summary>
    Private ReadOnly _sesion As ClsVariablesSesion
    Private ReadOnly txtBuscar As New TextBox
    Private ReadOnly btnBuscar As New Button With {.Text = "Buscar"}
    Private ReadOnly dgvCuentas As New DataGridView
    Private ReadOnly btnAceptar As New Button With {.Text = "Aceptar"}
    Private ReadOnly btnCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}

    Public Sub New(sesion As ClsVariablesSesion)
        _sesion = If(sesion, ClsVariablesSesion.Instancia)
        Text = "Seleccionar cuenta"
        Name = "DlgCuenta"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(560, 380)
        Dim arriba As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        txtBuscar.Width = 300
        ' The label's top padding lowers its text to line up with the text box beside it in the
        ' flow panel.
        arriba.Controls.AddRange(New Control() {New Label With {.Text = "Buscar:", .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)}, txtBuscar, btnBuscar})
        Dim abajo As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        abajo.Controls.AddRange(New Control() {btnCancelar, btnAceptar})
        With dgvCuentas
            .Dock = DockStyle.Fill
            .ReadOnly = True
            .AllowUserToAddRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .AutoGenerateColumns = False
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "id", .HeaderText = "Nro", .Width = 70})
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "cod", .HeaderText = "Código", .Width = 90})
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "descripcion", .HeaderText = "Descripción", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "imputable", .HeaderText = "Imp.", .Width = 40})
        End With
        ' WinForms docks controls from the last one added back to the first. The two panels
        ' therefore take their top and bottom strips first, and the Fill grid added here gets only
        ' the space left between them.
        Controls.Add(dgvCuentas)
        Controls.Add(arriba)
        Controls.Add(abajo)
        ' Enter runs a search rather than accepting. A choice is only returned through Aceptar or
        ' a double click on a row.
        AcceptButton = btnBuscar
        ' Escape closes the dialog with Cancel, and Tag is left unset.
        CancelButton = btnCancelar
        AddHandler btnBuscar.Click, Sub() Buscar()
        AddHandler btnAceptar.Click, Sub() Aceptar()
        ' A double click on the column header reports RowIndex -1, so it is ignored.
        AddHandler dgvCuentas.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then Aceptar()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' The box starts empty, so the first load lists the whole chart.
        Buscar()
    End Sub

    Private Sub Buscar()
        ' Trimming makes a box that holds only spaces count as empty, which lists every account.
        Dim t As String = txtBuscar.Text.Trim()
        ' With @t empty, the first condition returns every row. Otherwise a row matches on its
        ' exact number or on a code or description containing the text. Typing 11 finds account 11
        ' by number but not 110, unless 110's code or description contains 11.
        dgvCuentas.DataSource = EntidadBase.Listar(Of cuenta)(
            "SELECT * FROM cuenta WHERE @t = '' OR CAST(id AS CHAR) = @t OR cod LIKE CONCAT('%', @t, '%') OR descripcion LIKE CONCAT('%', @t, '%') ORDER BY id",
            _sesion.getConn(), "@t", t)
    End Sub

    Private Sub Aceptar()
        ' An empty result has no current row, so Aceptar does nothing and the dialog stays open.
        If dgvCuentas.CurrentRow Is Nothing Then Return
        ' The caller reads the chosen cuenta from Tag after ShowDialog returns OK.
        Tag = CType(dgvCuentas.CurrentRow.DataBoundItem, cuenta)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
