''' <summary>
''' Stand-in for modServicios' job and material picker (the real screen is another module's):
''' shows the work order it was handed, its jobs and its materials, each with a check box (all
''' checked at first). Aceptar returns OK with the checked ones in lst_OrdenTrabajo and
''' lst_OrdenMaterial.
''' </summary>
Public Class dlgTrabajosMateriales
    Inherits Form

    Private ReadOnly _orden As orden
    Private ReadOnly _proveedor As proveedor
    ''' <summary>
    ''' Parallel to the check lists: item i of chkTrabajos describes _trabajos(i), and item i of
    ''' chkMateriales describes _materiales(i). Aceptar depends on this.
    ''' </summary>
    Private ReadOnly _trabajos As List(Of orden_trabajo)
    Private ReadOnly _materiales As List(Of orden_material)
    ''' <summary>
    ''' CheckOnClick toggles the box on the first click instead of first selecting the row.
    ''' </summary>
    Private ReadOnly chkTrabajos As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private ReadOnly chkMateriales As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}

    ''' <summary>
    ''' Empty until Aceptar, so a caller reading these after Cancel gets empty lists.
    ''' </summary>
    Public Property lst_OrdenTrabajo As New List(Of orden_trabajo)
    Public Property lst_OrdenMaterial As New List(Of orden_material)

    Public Sub New(ord As orden, proveedor As proveedor)
        _orden = ord
        _proveedor = proveedor
        Name = "dlgTrabajosMateriales"
        Text = "Trabajos y materiales de la orden " & If(ord Is Nothing, "", ord.nro_orden)
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(520, 420)

        ' With no order, both queries run with id 0.
        Dim ordenId As Integer = If(ord Is Nothing, 0, ord.id)
        _trabajos = EntidadBase.Listar(Of orden_trabajo)("SELECT * FROM orden_trabajo WHERE orden_id = @o ORDER BY id", ClsVariablesSesion.Instancia.getConn(), "@o", ordenId)
        _materiales = EntidadBase.Listar(Of orden_material)("SELECT * FROM orden_material WHERE orden_id = @o ORDER BY id", ClsVariablesSesion.Instancia.getConn(), "@o", ordenId)

        Dim lblCab As New Label With {.Dock = DockStyle.Top, .Height = 40,
            .Text = "Orden: " & If(ord Is Nothing, "", ord.nro_orden & "  " & ord.fecha.ToShortDateString()) & vbCrLf &
                    "Proveedor: " & If(proveedor Is Nothing, "", proveedor.razon_social)}
        For Each t In _trabajos
            ' The True argument checks each item. The cost shows two decimals; under en-US, 1500
            ' prints as 1,500.00.
            chkTrabajos.Items.Add("Trabajo " & t.trabajo_precio_id & " x " & t.cantidad & " = " & t.vCosto.ToString("N2"), True)
        Next
        For Each m In _materiales
            ' The material's id is shown when its Material is Nothing.
            chkMateriales.Items.Add(If(m.Material Is Nothing, "Material " & m.material_id, m.Material.descripcion) & " x " & m.cantidad, True)
        Next
        Dim grpT As New GroupBox With {.Text = "Trabajos", .Dock = DockStyle.Top, .Height = 160}
        grpT.Controls.Add(chkTrabajos)
        Dim grpM As New GroupBox With {.Text = "Materiales", .Dock = DockStyle.Fill}
        grpM.Controls.Add(chkMateriales)
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Dim btnCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
        Dim btnAceptar As New Button With {.Text = "Aceptar"}
        pnl.Controls.AddRange(New Control() {btnCancelar, btnAceptar})
        ' Docked controls are laid out from the last added to the first. So pnl takes the bottom,
        ' lblCab the top, grpT the area below the label, and grpM fills the rest.
        Controls.Add(grpM)
        Controls.Add(grpT)
        Controls.Add(lblCab)
        Controls.Add(pnl)
        ' No AcceptButton is set, so Enter does not accept the dialog.
        CancelButton = btnCancelar
        AddHandler btnAceptar.Click, AddressOf Aceptar
    End Sub

    Private Sub Aceptar(sender As Object, e As EventArgs)
        ' CheckedIndices come in list order and are mapped back to the objects, so the result
        ' keeps the queries' id order.
        lst_OrdenTrabajo = chkTrabajos.CheckedIndices.Cast(Of Integer)().Select(Function(i) _trabajos(i)).ToList()
        lst_OrdenMaterial = chkMateriales.CheckedIndices.Cast(Of Integer)().Select(Function(i) _materiales(i)).ToList()
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
