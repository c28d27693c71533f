''' <summary>
''' Stand-in for modEntidad's supplier picker (the real screen is another module's): lists the
''' suppliers whose name, CUIT or file number contains the text typed, and with Aceptar (or a
''' double click) returns the chosen one in Tag with DialogResult OK.
''' </summary>
Public Class DlgProveedor
    Inherits Form

    ''' <summary>
    ''' The picker takes no session parameter; Buscar always uses the shared session's connection.
    ''' </summary>
    Private ReadOnly txtBuscar As New TextBox
    Private ReadOnly btnBuscar As New Button With {.Text = "Buscar"}
    Private ReadOnly dgvProveedores As New DataGridView
    Private ReadOnly btnAceptar As New Button With {.Text = "Aceptar"}
    Private ReadOnly btnCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Seleccionar proveedor"
        Name = "DlgProveedor"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(560, 380)
        Dim arriba As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        txtBuscar.Width = 300
        arriba.Controls.AddRange(New Control() {New Label With {.Text = "Buscar:", .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)}, txtBuscar, btnBuscar})
        Dim abajo As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        abajo.Controls.AddRange(New Control() {btnCancelar, btnAceptar})
        With dgvProveedores
            .Dock = DockStyle.Fill
            .ReadOnly = True
            .AllowUserToAddRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .AutoGenerateColumns = False
            ' AutoGenerateColumns is off, so only these three properties of proveedor are shown,
            ' each bound by its DataPropertyName.
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "id", .HeaderText = "Id", .Width = 60})
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "razon_social", .HeaderText = "Razón social", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "legajo", .HeaderText = "Legajo", .Width = 80})
        End With
        Controls.Add(dgvProveedores)
        Controls.Add(arriba)
        Controls.Add(abajo)
        ' Enter in the search box runs Buscar; it does not accept the current row.
        AcceptButton = btnBuscar
        CancelButton = btnCancelar
        AddHandler btnBuscar.Click, Sub() Buscar()
        AddHandler btnAceptar.Click, Sub() Aceptar()
        ' Only cell double clicks on data rows accept; header clicks have RowIndex -1.
        AddHandler dgvProveedores.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then Aceptar()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' The initial search runs with the box empty, before the user has typed anything.
        Buscar()
    End Sub

    Private Sub Buscar()
        ' A throwaway proveedor is created only to call its list method. The trimmed text is
        ' passed as the filter, and the list returned replaces the grid's rows on every search.
        dgvProveedores.DataSource = New proveedor().FillListByVarios(ClsVariablesSesion.Instancia.getConn(), txtBuscar.Text.Trim())
    End Sub

    Private Sub Aceptar()
        ' With no rows in the grid there is no current row, so nothing is returned and the dialog
        ' stays open.
        If dgvProveedores.CurrentRow Is Nothing Then Return
        ' Tag carries the proveedor bound to the selected row back to the caller along with
        ' DialogResult OK.
        Tag = CType(dgvProveedores.CurrentRow.DataBoundItem, proveedor)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
