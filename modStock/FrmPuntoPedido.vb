''' <summary>
''' The reorder-point screen of the stock module: lists the products below their reorder point (of
''' a supplier, or of all), lets the user tick them and change the quantity, and hands them on with
''' the generate-order button, which the purchases module overrides (src/FrmPuntoPedido.vb).
''' </summary>
Public Class FrmPuntoPedido
    Inherits Form

    Public Cls As New ClsPuntoPedido
    ''' <summary>True when a derived screen (the purchases one) uses this form.</summary>
    Public esHeredado As Boolean
    ''' <summary>True when the form opened without a supplier: the supplier chosen for an order is dropped afterwards.</summary>
    Public ResetProv As Boolean

    Protected WithEvents dgvPuntoPedido As New DataGridView
    Protected WithEvents txtBuscar As New TextBox
    Protected WithEvents btnBuscar As New Button
    Protected WithEvents btnGenerarOC As New Button
    Protected lblProveedor As New Label
    Private ReadOnly bgsPuntoPedido As New BindingSource

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(Prov As proveedor)
        Cls.Proveedor = Prov
        ResetProv = Prov Is Nothing OrElse Prov.id = 0

        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
        lblProveedor.AutoSize = True
        lblProveedor.Margin = New Padding(3, 8, 12, 3)
        txtBuscar.Width = 220
        btnBuscar.Text = "Buscar"
        btnGenerarOC.Text = "Generar Orden de Compra"
        btnGenerarOC.AutoSize = True
        pnl.Controls.AddRange({lblProveedor, txtBuscar, btnBuscar, btnGenerarOC})
        dgvPuntoPedido.Dock = DockStyle.Fill
        dgvPuntoPedido.AllowUserToAddRows = False
        dgvPuntoPedido.AllowUserToDeleteRows = False
        dgvPuntoPedido.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Controls.Add(dgvPuntoPedido)
        Controls.Add(pnl)
        Text = "Punto de Pedido"
        Size = New Size(900, 520)
        AddHandler btnGenerarOC.Click, AddressOf btnGenerarOC_Click
    End Sub

    Private Sub FrmPuntoPedido_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    ''' <summary>Lists the products below their reorder point.</summary>
    Protected Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        lblProveedor.Text = If(Cls.Proveedor.id > 0, "Proveedor: " & Cls.Proveedor.razon_social, "Todos los proveedores")
        Cls.BuscarProductosBajoPuntoPedido(txtBuscar.Text)
        bgsPuntoPedido.DataSource = Cls.lstPuntoPedido
        dgvPuntoPedido.DataSource = Nothing
        dgvPuntoPedido.DataSource = bgsPuntoPedido
        For Each c As DataGridViewColumn In dgvPuntoPedido.Columns
            c.ReadOnly = Not (c.DataPropertyName = "seleccionado" OrElse c.DataPropertyName = "cant_indicada")
        Next
    End Sub

    Private Sub txtBuscar_KeyDown(sender As Object, e As KeyEventArgs) Handles txtBuscar.KeyDown
        If e.KeyCode = Keys.Enter Then btnBuscar_Click(Nothing, Nothing)
    End Sub

    ''' <summary>A quantity typed by the user replaces the suggested one.</summary>
    Private Sub dgvPuntoPedido_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPuntoPedido.CellEndEdit
        If dgvPuntoPedido.Columns(e.ColumnIndex).DataPropertyName = "cant_indicada" Then
            Dim pp = CType(dgvPuntoPedido.Rows(e.RowIndex).DataBoundItem, ClsPuntoPedido.punto_de_pedido)
            pp.se_indico_cantidad = True
            pp.seleccionado = pp.cant_indicada > 0
            dgvPuntoPedido.Refresh()
        End If
    End Sub

    Private Sub dgvPuntoPedido_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvPuntoPedido.CurrentCellDirtyStateChanged
        If TypeOf dgvPuntoPedido.CurrentCell Is DataGridViewCheckBoxCell Then dgvPuntoPedido.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>What to do with the ticked products; the purchases screen generates the purchase order.</summary>
    Protected Overridable Sub btnGenerarOC_Click(sender As Object, e As EventArgs)
        If Not Cls.lstPuntoPedido.Exists(Function(x) x.seleccionado) Then
            MessageBox.Show("Marque los productos a pedir.", "Punto de Pedido")
        End If
    End Sub

End Class
