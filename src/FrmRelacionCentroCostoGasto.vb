' Lets the user link vehicle models to products, or, in a second mode, set parent models over
' child models. Models and products are loaded once into Cls. FiltrarModelos and FiltrarProductos
' narrow those lists into the BindingSources behind the grids. Each grid's SelectionChanged
' handler shows the items related to every selected row. Which mode is active is held only in the
' LinkVisited flag of the two mode links. The save and delete paths read that flag, call Cls, and
' then rerun the active link handler to rebuild the layout and refilter.
Imports modEntities
Imports modStock
Public Class FrmRelacionCentroCostoGasto
    Private clsEst As modEstilos.ClsEstilo
    ''' <summary>
    ''' bgsModelo1 feeds dgvCentroCosto1, bgsModelo2 feeds dgvGastos and bgsProducto feeds
    ''' dgvProducto. FiltrarModelos compares the source it receives to these fields by reference to
    ''' decide which detail grid to clear.
    ''' </summary>
    Private bgsModelo1 As New BindingSource
    Private bgsModelo2 As New BindingSource
    Private bgsProducto As New BindingSource
    ''' <summary>
    ''' Holds the full model and product lists that every filter narrows. It also holds the
    ''' selection lists that EliminarRelacion fills before calling EliminarAsociacion.
    ''' </summary>
    Private Cls As New ClsProductoModelo

    ''' <summary>
    ''' Stores the given session in the shared ClsVariablesSesion.Instancia, so it replaces any
    ''' session set there before for all code that reads it.
    ''' </summary>
    Public Sub New(ByVal VariableSesion As modEntities.ClsVariablesSesion)
        InitializeComponent()

        modEntities.ClsVariablesSesion.Instancia = VariableSesion
    End Sub

    ''' <summary>
    ''' The order matters here. The combos must be filled before the last call, because the mode
    ''' handler reads cbxMarca1.SelectedValue and cbxRubro.SelectedValue when it filters.
    ''' </summary>
    Private Sub FrmRelacionCentroCostoGasto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        clsEst = New modEstilos.ClsEstilo(Nothing)
        clsEst.AplicarEstilo(Me, False)

        ' The grids are bound before the data loads, so the first filter pass has somewhere to put
        ' its results. Mono maps a grid's columns only when it is bound, so each source holds its
        ' item type first.
        bgsModelo1.DataSource = GetType(modelo)
        bgsModelo2.DataSource = GetType(modelo)
        bgsProducto.DataSource = GetType(producto)
        dgvCentroCosto1.DataSource = bgsModelo1
        dgvGastos.DataSource = bgsModelo2
        dgvProducto.DataSource = bgsProducto
        ' Both lists must be loaded before any filter runs, since FiltrarModelos reads LstModelo
        ' and FiltrarProductos reads LstProducto.
        Cls.CargarModelos()
        Cls.CargarProductos()
        Me.CargarComboRubros()
        Me.CargarComboMarcas()
        ' The handler ignores its arguments, so Nothing is enough. Calling it starts the form in
        ' the model–product mode by marking that link as visited.
        lklModelosProductos_LinkClicked(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Binds the category combo to the list from get_TreeRubrosHojas(True), sorted by
    ''' DescripcionModif. Its id is the value FiltrarProductos compares with each product's
    ''' rubro_id.
    ''' </summary>
    Private Sub CargarComboRubros()
        With cbxRubro
            .ValueMember = "id"
            .DisplayMember = "DescripcionModif"
            .DataSource =
                ClsEnumerados.Instancia.get_TreeRubrosHojas(True).
                OrderBy(Function(x) x.DescripcionModif).
                ToList
        End With
        modFunciones.FuncUtiles.cbxAjustaAncho(cbxRubro)
    End Sub
    ''' <summary>
    ''' Each brand combo gets its own list so the two selections stay independent. Both lists start
    ''' with the same "-- TODAS --" object, whose id of 0 FiltrarModelos reads as "no brand filter".
    ''' The brands that follow are those whose pertenece equals VEHICULO ignoring case, sorted by
    ''' descripcion.
    ''' </summary>
    Private Sub CargarComboMarcas()
        Dim listaMarcasModelo1 As New List(Of marca)
        Dim listaMarcasModelo2 As New List(Of marca)
        Dim marcaTodo As New marca
        marcaTodo.descripcion = "-- TODAS --"
        marcaTodo.id = 0
        listaMarcasModelo1.Add(marcaTodo)
        listaMarcasModelo1.AddRange(
            ClsEnumerados.Instancia.get_TodasMarcas(False).
            FindAll(Function(x) x.pertenece.ToUpper.Equals("VEHICULO")).
            OrderBy(Function(x) x.descripcion)
        )

        listaMarcasModelo2.Add(marcaTodo)
        listaMarcasModelo2.AddRange(
            ClsEnumerados.Instancia.get_TodasMarcas(False).
            FindAll(Function(x) x.pertenece.ToUpper.Equals("VEHICULO")).
            OrderBy(Function(x) x.descripcion)
        )

        With cbxMarca1
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            .DataSource = listaMarcasModelo1
        End With

        With cbxMarca2
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            .DataSource = listaMarcasModelo2
        End With
    End Sub
    ''' <summary>
    ''' Narrows the cached models by name words and by brand, sorts them by nombre and binds the
    ''' result to the given source. For example, with an empty name, brand 0 and 250 models, only
    ''' the first 100 by nombre are shown. Any name or brand filter shows every match.
    ''' </summary>
    Private Sub FiltrarModelos(nombreModelo As String, BGS As BindingSource, marcaId As Integer)
        Dim lista = Cls.LstModelo

        ' Length is used as a condition, so any non-zero length counts as True and empty text
        ' skips the name filter.
        If nombreModelo.Length Then
            lista = lista.FindAll(Function(x) modFunciones.FuncUtiles.ContienePalabras(x.nombre, nombreModelo))
        End If

        ' A brand id of 0 or less, such as the "-- TODAS --" entry, leaves the brand unfiltered.
        If marcaId > 0 Then
            lista = lista.FindAll(Function(x) x.marca_id = marcaId)
        End If
        ' Mono keeps the position through a new list, so the first row is made current first.
        BGS.Position = 0
        ' The 100-row cap applies only when neither filter is active, so a search never hides a
        ' match.
        If nombreModelo.Length = 0 And marcaId = 0 And lista.Count > 100 Then
            BGS.DataSource = lista.Select(Function(m) m).OrderBy(Function(m) m.nombre).Take(100).ToList
        Else
            BGS.DataSource = lista.Select(Function(m) m).OrderBy(Function(m) m.nombre).ToList
        End If

        ' Passing False makes the bound grid reread its items without rebuilding its columns.
        BGS.ResetBindings(False)

        ' When no model row remains, the selection handler only resets its labels and leaves the
        ' detail grid as it was. So the matching product grid is cleared here to stop it showing
        ' products of a model that is no longer listed.
        If BGS.Count = 0 Then
            If BGS Is bgsModelo1 Then
                dgvModeloProducto1.DataSource = Nothing
                dgvModeloProducto1.Refresh()
            ElseIf BGS Is bgsModelo2 Then
                dgvModeloProducto2.DataSource = Nothing
                dgvModeloProducto2.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same pattern for products: word matches on description and on barcode, an exact
    ''' category match, then a sort by description. The 100-row cap applies only when no filter is
    ''' set.
    ''' </summary>
    Private Sub FiltrarProductos()
        Dim lista = Cls.LstProducto

        If txtProductoDescripcion.TextLength Then
            lista = lista.FindAll(Function(x) modFunciones.FuncUtiles.ContienePalabras(x.descripcion, txtProductoDescripcion.Text))
        End If

        If txtProductoCodigo.TextLength Then
            lista = lista.FindAll(Function(x) modFunciones.FuncUtiles.ContienePalabras(x.cod_bar, txtProductoCodigo.Text))
        End If

        If cbxRubro.SelectedValue > 0 Then
            lista = lista.FindAll(Function(x) x.rubro_id = cbxRubro.SelectedValue)
        End If

        bgsProducto.Position = 0
        ' The category counts as unset when nothing is selected or its value is 0. Only then, with
        ' both text boxes empty and more than 100 products, is the list cut to 100.
        If txtProductoDescripcion.TextLength = 0 And txtProductoCodigo.TextLength = 0 And (cbxRubro.SelectedItem Is Nothing Or cbxRubro.SelectedValue = 0) And lista.Count > 100 Then
            bgsProducto.DataSource = lista.Select(Function(p) p).OrderBy(Function(p) p.descripcion).Take(100).ToList
        Else
            bgsProducto.DataSource = lista.Select(Function(p) p).OrderBy(Function(p) p.descripcion).ToList
        End If

        bgsProducto.ResetBindings(False)

        ' Clears the product's model grid for the same reason FiltrarModelos clears the model
        ' detail grids.
        If bgsProducto.Count = 0 Then
            dgvProductoModelo.DataSource = Nothing
            dgvProductoModelo.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both brand combos. It tells them apart by comparing the sender's Name
    ''' through late binding, then refilters the model grid paired with that combo.
    ''' </summary>
    Private Sub cbxMarca1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxMarca2.SelectionChangeCommitted,
                                                                                             cbxMarca1.SelectionChangeCommitted
        If sender.name = cbxMarca1.Name Then
            FiltrarModelos(txtNombreModelo1.Text, bgsModelo1, cbxMarca1.SelectedValue)
        ElseIf sender.name = cbxMarca2.Name Then
            FiltrarModelos(txtNombreModelo2.Text, bgsModelo2, cbxMarca2.SelectedValue)
        End If
    End Sub

    Private Sub cbxRubro_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxRubro.SelectionChangeCommitted
        FiltrarProductos()
    End Sub

    ''' <summary>
    ''' Every keystroke refilters from the full cached list, using the matching combo's current
    ''' brand.
    ''' </summary>
    Private Sub tbxNombreModelo_TextChanged(sender As Object, e As EventArgs) Handles txtNombreModelo1.TextChanged,
                                                                                      txtNombreModelo2.TextChanged
        If sender.name = txtNombreModelo1.Name Then
            FiltrarModelos(txtNombreModelo1.Text, bgsModelo1, cbxMarca1.SelectedValue)
        ElseIf sender.name = txtNombreModelo2.Name Then
            FiltrarModelos(txtNombreModelo2.Text, bgsModelo2, cbxMarca2.SelectedValue)
        End If
    End Sub

    ''' <summary>
    ''' Both product boxes share this handler because FiltrarProductos reads both boxes and the
    ''' category itself.
    ''' </summary>
    Private Sub txtProductoCodigo_TextChanged(sender As Object, e As EventArgs) Handles txtProductoCodigo.TextChanged,
                                                                                       txtProductoDescripcion.TextChanged
        FiltrarProductos()
    End Sub

    ''' <summary>
    ''' Shows the products that every selected model is related to. The handler gathers each model's
    ''' v_lstProductos and groups them by product id. It keeps a group only when its size equals the
    ''' number of selected rows. For example, models A {1,2,3} and B {2,3,4} give ids 2 and 3, each
    ''' seen twice. This relies on a model listing each product id at most once.
    ''' </summary>
    Private Sub dgvModelo_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCentroCosto1.SelectionChanged
        If dgvCentroCosto1.RowCount > 0 AndAlso dgvCentroCosto1.CurrentRow IsNot Nothing Then
            Dim lista As New List(Of producto)
            For Each row As DataGridViewRow In dgvCentroCosto1.SelectedRows
                lista.AddRange(DirectCast(row.DataBoundItem, modelo).v_lstProductos)
            Next
            If lista.Count > 0 Then
                lista = (From p In lista
                         Group By id = p.id Into Group
                         Where Group.Count = dgvCentroCosto1.SelectedRows.Count
                         Select Group.First).ToList
            End If

            lblCantidadModelosSeleccionados.Text = "# Modelos Selec.: " & dgvCentroCosto1.SelectedRows.Count
            ' With one model selected, every group has size 1, so all its products pass and the
            ' label reads as related rather than common.
            If dgvCentroCosto1.SelectedRows.Count = 1 Then
                lblCantidadProductosEnComun.Text = "# Prod. Relac.: " & lista.Count
            Else
                lblCantidadProductosEnComun.Text = "# Prod. Común: " & lista.Count
            End If
            lista = lista.Select(Function(p) p).OrderBy(Function(p) p.descripcion).ToList
            ' The detail grid is bound directly, not through a BindingSource, which is why
            ' FiltrarModelos clears it by setting DataSource to Nothing.
            dgvModeloProducto1.DataSource =
                New SortList(Of producto)(lista)
        Else
            lblCantidadModelosSeleccionados.Text = "# 0"
            lblCantidadProductosEnComun.Text = "# 0"
        End If
    End Sub


    ''' <summary>
    ''' Does the same as the first model grid for dgvGastos, filling dgvModeloProducto2 and the
    ''' second pair of labels.
    ''' </summary>
    Private Sub dgvModelo2_SelectionChanged(sender As Object, e As EventArgs) Handles dgvGastos.SelectionChanged
        If dgvGastos.RowCount > 0 AndAlso dgvGastos.CurrentRow IsNot Nothing Then
            Dim lista As New List(Of producto)
            For Each row As DataGridViewRow In dgvGastos.SelectedRows
                lista.AddRange(DirectCast(row.DataBoundItem, modelo).v_lstProductos)
            Next
            If lista.Count > 0 Then
                lista = (From p In lista
                         Group By id = p.id Into Group
                         Where Group.Count = dgvGastos.SelectedRows.Count
                         Select Group.First).ToList
            End If

            lblCantidadModelosSeleccionados2.Text = "# Modelos Selec.: " & dgvGastos.SelectedRows.Count
            If dgvGastos.SelectedRows.Count = 1 Then
                lblCantidadProductosEnComun2.Text = "# Prod. Relac.: " & lista.Count
            Else
                lblCantidadProductosEnComun2.Text = "# Prod. Común: " & lista.Count
            End If
            lista = lista.Select(Function(p) p).OrderBy(Function(p) p.descripcion).ToList
            dgvModeloProducto2.DataSource =
                New SortList(Of producto)(lista)
        Else
            lblCantidadModelosSeleccionados2.Text = "# 0"
            lblCantidadProductosEnComun2.Text = "# 0"
        End If
    End Sub

    ''' <summary>
    ''' Shows the models common to all selected products by intersecting each product's v_lstModelos
    ''' in turn. Intersect uses modelo's default equality and drops duplicates. For example, {A,B,C}
    ''' intersected with {B,C,D} gives {B,C}.
    ''' </summary>
    Private Sub dgvProducto_SelectionChanged(sender As Object, e As EventArgs) Handles dgvProducto.SelectionChanged
        If dgvProducto.RowCount > 0 AndAlso dgvProducto.CurrentRow IsNot Nothing Then
            Dim lista As New List(Of modelo)
            Dim primera As Boolean = True
            For Each row As DataGridViewRow In dgvProducto.SelectedRows
                If primera Then
                    ' The first row's own list is taken without copying, but the
                    ' Select/OrderBy/ToList step below creates a new list before binding, so that
                    ' list is not bound directly.
                    lista = DirectCast(row.DataBoundItem, producto).v_lstModelos
                    primera = False
                Else
                    lista = lista.Intersect(
                            DirectCast(row.DataBoundItem, producto).v_lstModelos
                        ).
                        ToList
                End If
            Next
            lblCantidadProductosSeleccionados.Text = "# Prod. Sel.: " & dgvProducto.SelectedRows.Count
            If dgvProducto.SelectedRows.Count = 1 Then
                lblCantidadModelosEnComun.Text = "# Modelos Rel.: " & lista.Count
            Else
                lblCantidadModelosEnComun.Text = "# Modelos Común: " & lista.Count
            End If
            lista = lista.Select(Function(m) m).OrderBy(Function(m) m.nombre).ToList
            dgvProductoModelo.DataSource = New SortList(Of modelo)(lista)
        Else
            lblCantidadProductosSeleccionados.Text = "# 0"
            lblCantidadModelosEnComun.Text = "# 0"
        End If
    End Sub

    ''' <summary>
    ''' Marks the chosen link as the active mode: bold, sunken border and LinkVisited set to True.
    ''' Every other link in the list is reset. LinkVisited is the only mode flag that
    ''' EliminarRelacion and btnAsociar_Click read.
    ''' </summary>
    Private Sub FormatearLinkVisitado(lklVisitado As LinkLabel, lstLklNoVisitados As List(Of LinkLabel))
        lklVisitado.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lklVisitado.LinkVisited = True
        lklVisitado.BorderStyle = BorderStyle.Fixed3D

        For Each lkl As LinkLabel In lstLklNoVisitados
            lkl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            lkl.LinkVisited = False
            lkl.BorderStyle = BorderStyle.None
        Next
    End Sub
    ''' <summary>
    ''' Switches to model–product mode. It places pnlModelo on the left and pnlProducto on the
    ''' right, drops pnlModelo2 and refilters both sides. Each Add or Remove is guarded by Contains
    ''' so the handler can rerun after every save or delete without disturbing the layout.
    ''' </summary>
    Private Sub lklModelosProductos_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklModelosProductos.LinkClicked
        FormatearLinkVisitado(lklModelosProductos, New List(Of LinkLabel) From {lklModelosModelos})
        btnRelacionarHeradarArriba.Text = "Relacionar"
        btnRelacionarHeredar1.Text = "Relacionar"

        gbxModelo.Text = "Modelos"
        If Not splitPrincipal.Panel1.Controls.Contains(pnlModelo) Then
            splitPrincipal.Panel1.Controls.Add(pnlModelo)
        End If
        If splitPrincipal.Panel2.Controls.Contains(pnlModelo) Then
            splitPrincipal.Panel2.Controls.Remove(pnlModelo)
        End If
        If Not splitPrincipal.Panel2.Controls.Contains(pnlProducto) Then
            splitPrincipal.Panel2.Controls.Add(pnlProducto)
        End If
        If splitPrincipal.Panel1.Controls.Contains(pnlProducto) Then
            splitPrincipal.Panel1.Controls.Remove(pnlProducto)
        End If
        If splitPrincipal.Panel2.Controls.Contains(pnlModelo2) Then
            splitPrincipal.Panel2.Controls.Remove(pnlModelo2)
        End If
        FiltrarModelos(txtNombreModelo1.Text, bgsModelo1, cbxMarca1.SelectedValue)
        FiltrarProductos()
    End Sub
    ''' <summary>
    ''' Switches to inheritance mode. Parents are shown on the left and children on the right in
    ''' pnlModelo2, and pnlProducto is removed from both panels. Only the two model grids are
    ''' refiltered.
    ''' </summary>
    Private Sub lklModelosModelos_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklModelosModelos.LinkClicked
        FormatearLinkVisitado(lklModelosModelos, New List(Of LinkLabel) From {lklModelosProductos})
        btnRelacionarHeradarArriba.Text = "Heredar"
        btnRelacionarHeredar1.Text = "Heredar"

        gbxModelo.Text = "Modelos PADRE"
        gbxModelo2.Text = "Modelos HIJOS"
        If Not splitPrincipal.Panel1.Controls.Contains(pnlModelo) Then
            splitPrincipal.Panel1.Controls.Add(pnlModelo)
        End If
        If splitPrincipal.Panel2.Controls.Contains(pnlModelo) Then
            splitPrincipal.Panel2.Controls.Remove(pnlModelo)
        End If
        If Not splitPrincipal.Panel2.Controls.Contains(pnlModelo2) Then
            splitPrincipal.Panel2.Controls.Add(pnlModelo2)
        End If
        If splitPrincipal.Panel1.Controls.Contains(pnlModelo2) Then
            splitPrincipal.Panel1.Controls.Remove(pnlModelo2)
        End If
        If splitPrincipal.Panel1.Controls.Contains(pnlProducto) Then
            splitPrincipal.Panel1.Controls.Remove(pnlProducto)
        End If
        If splitPrincipal.Panel2.Controls.Contains(pnlProducto) Then
            splitPrincipal.Panel2.Controls.Remove(pnlProducto)
        End If
        FiltrarModelos(txtNombreModelo1.Text, bgsModelo1, cbxMarca1.SelectedValue)
        FiltrarModelos(txtNombreModelo2.Text, bgsModelo2, cbxMarca2.SelectedValue)
    End Sub
#Region "Menú"

    ''' <summary>
    ''' Each context menu enables its action only when the grid it works on has rows.
    ''' </summary>
    Private Sub cmsModeloProducto1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsModeloProducto1.Opening
        btnQuitarProducto1.Enabled = dgvModeloProducto1.RowCount <> 0
    End Sub
    Private Sub cmsModeloProducto2_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsModeloProducto2.Opening
        btnQuitarProducto2.Enabled = dgvModeloProducto2.RowCount <> 0
    End Sub

    Private Sub cmsProductoModelo_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsProductoModelo.Opening
        btnQuitarModelo.Enabled = dgvProductoModelo.RowCount <> 0
    End Sub
    Private Sub cmsRelacionarHeredar_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsRelacionarHeredar1.Opening
        btnRelacionarHeredar1.Enabled = dgvCentroCosto1.RowCount <> 0
    End Sub
    Private Sub cmsRelacionar_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsRelacionar.Opening
        btnRelacionar.Enabled = dgvProducto.RowCount <> 0
    End Sub

    ''' <summary>
    ''' Removes the products selected in dgvModeloProducto1 from the models selected in
    ''' dgvCentroCosto1.
    ''' </summary>
    Private Sub btnQuitarProducto_Click(sender As Object, e As EventArgs) Handles btnQuitarProducto1.Click
        Me.EliminarRelacion(
                dgvCentroCosto1.SelectedRows,
                dgvModeloProducto1.SelectedRows
            )
    End Sub
    ''' <summary>
    ''' Does the same for the second model grid and its product grid.
    ''' </summary>
    Private Sub btnQuitarProducto2_Click(sender As Object, e As EventArgs) Handles btnQuitarProducto2.Click
        Me.EliminarRelacion(
                dgvGastos.SelectedRows,
                dgvModeloProducto2.SelectedRows
            )
    End Sub

    ''' <summary>
    ''' Works from the product side. The models selected in dgvProductoModelo fill the model
    ''' argument and the products selected in dgvProducto fill the product argument.
    ''' </summary>
    Private Sub btnQuitarModelo_Click(sender As Object, e As EventArgs) Handles btnQuitarModelo.Click
        Me.EliminarRelacion(
            dgvProductoModelo.SelectedRows,
            dgvProducto.SelectedRows
        )
    End Sub

    ''' <summary>
    ''' Both menu items reuse the top button's handler, which chooses between relating and
    ''' inheriting by the active mode.
    ''' </summary>
    Private Sub btnRelacionarHeredar1_Click(sender As Object, e As EventArgs) Handles btnRelacionarHeredar1.Click,
                                                                                      btnRelacionar.Click
        btnAsociar_Click(Nothing, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds both of Cls's selection lists from the rows' bound items on every call. It then
    ''' asks Cls to remove the association and reruns the active mode's handler to refresh the
    ''' grids. Exceptions are not caught here.
    ''' </summary>
    Private Sub EliminarRelacion(modelosSeleccionados As DataGridViewSelectedRowCollection, productosSeleccionados As DataGridViewSelectedRowCollection)
        'productos
        Cls.LstProductosSeleccionados = New List(Of producto)
        For Each row As DataGridViewRow In productosSeleccionados
            Cls.LstProductosSeleccionados.Add(
                DirectCast(row.DataBoundItem, producto)
            )
        Next

        'modelos
        Cls.LstModelosSeleccionados = New List(Of modelo)
        For Each row As DataGridViewRow In modelosSeleccionados
            Cls.LstModelosSeleccionados.Add(
                DirectCast(row.DataBoundItem, modelo)
            )
        Next

        Cls.EliminarAsociacion()
        ' The visited link identifies the active mode. Its handler rebuilds the layout and
        ' refilters from Cls's lists.
        If lklModelosProductos.LinkVisited Then
            lklModelosProductos_LinkClicked(Nothing, Nothing)
        ElseIf lklModelosModelos.LinkVisited Then
            lklModelosModelos_LinkClicked(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' In relate mode, it sends the models selected in dgvCentroCosto1 and the selected products.
    ''' In inheritance mode, it sends the parents from dgvCentroCosto1 and the children from
    ''' dgvGastos. If the call throws, the refresh that follows it inside the Try is skipped and the
    ''' exception message is shown.
    ''' </summary>
    Private Sub btnAsociar_Click(sender As Object, e As EventArgs) Handles btnRelacionarHeradarArriba.Click
        Try
            If lklModelosProductos.LinkVisited Then
                Cls.PersistirRelacion(
                    dgvCentroCosto1.SelectedRows,
                    dgvProducto.SelectedRows
                )
                lklModelosProductos_LinkClicked(Nothing, Nothing)
            ElseIf lklModelosModelos.LinkVisited Then
                Cls.PersistirHerencia(
                    dgvCentroCosto1.SelectedRows,
                    dgvGastos.SelectedRows
                )
                lklModelosModelos_LinkClicked(Nothing, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show("No se a podido realizar la operación" & vbCrLf & "Comuníquese con el proveedor del servicio" & vbCrLf & "Código: " & ex.Message, "Falló la operación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
