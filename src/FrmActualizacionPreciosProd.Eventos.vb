Imports modEntities
Imports modEntidad

''' <summary>
''' FrmActualizacionPreciosProd: calculate, apply (now or scheduled), cancel, price-list
''' change, previous price, wholesale-price labels, supplier filter and the cost groups.
''' </summary>
Partial Public Class FrmActualizacionPreciosProd

    ''' <summary>
    ''' Adds the scheduled-updates tab beside the price-update tab.
    ''' </summary>
    Private Sub AgregarPestanias()
        If frmAdmActPrecioProg IsNot Nothing Then Exit Sub
        frmAdmActPrecioProg = New FrmAdmActPreciosProgramados()
        tbcActPrecios.TabPages.Add(frmAdmActPrecioProg.Pestania)
    End Sub

    ''' <summary>The scheduled updates are read again each time their tab is shown.</summary>
    Private Sub tbcActPrecios_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcActPrecios.SelectedIndexChanged
        If frmAdmActPrecioProg IsNot Nothing AndAlso tbcActPrecios.SelectedTab Is frmAdmActPrecioProg.Pestania Then frmAdmActPrecioProg.Buscar()
    End Sub

    ''' <summary>
    ''' The other-lists box shows up to MAX_RENGLONES_LISTAS_PRECIO rows; the panels around it
    ''' follow its height.
    ''' </summary>
    Private Sub redimensionarControles()
        If altoFlpTodoOriginal = 0 Then altoFlpTodoOriginal = flpTodo.Height
        If distancia = 0 Then distancia = pnlListasPrecios.Height - chklListasPrecio.Height
        Dim renglones = Math.Max(1, Math.Min(chklListasPrecio.Items.Count, MAX_RENGLONES_LISTAS_PRECIO))
        pnlListasPrecios.Height = distancia + renglones * chklListasPrecio.ItemHeight + 4
        flpModificarPrecios.Height = flpModificarPrecios.GetPreferredSize(New Size(flpModificarPrecios.Width, 0)).Height
        flpTodo.Height = Math.Max(altoFlpTodoOriginal, flpTodo.GetPreferredSize(New Size(flpTodo.Width, 0)).Height)
    End Sub

    ''' <summary>
    ''' The group actions are offered when some selected product belongs to a group.
    ''' </summary>
    Private Function MostrarBtnAgregarProdDelGrupo() As Boolean
        Return ProductosSeleccionados().Exists(Function(p) p.vTieneGrupoAsignado)
    End Function

    Private Function ProductosSeleccionados() As List(Of producto)
        Dim lst As New List(Of producto)
        For Each row As DataGridViewRow In dgvProductos.SelectedRows
            Dim p = Cls.lstProducto.Find(Function(x) x.id = CInt(row.Cells("producto_id").Value))
            If p IsNot Nothing AndAlso Not lst.Contains(p) Then lst.Add(p)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Drops a calculation not yet applied. From the button, the products are read again so the
    ''' grid shows their stored prices; btnBuscar_Click calls it with Nothing to reset the state only.
    ''' </summary>
    Private Sub tsbCancelar_Click(sender As Object, e As EventArgs) Handles tsbCancelar.Click
        flag_calcular = False
        ProgramarActualizacion = False
        tsbCalcular.Text = "Calcular"
        tsbActualizar.Enabled = False
        Cls.lstProdDelGrupoDifCostos = Nothing
        Cls.npLstGrupoProdConDifCostos = Nothing
        ErrorProvider2.Clear()
        If sender IsNot Nothing AndAlso Cls.lstProducto.Any Then btnBuscar_Click(Nothing, Nothing, New List(Of producto)(Cls.lstProducto))
    End Sub

    ''' <summary>
    ''' Applies the operation to the selected products in the list shown and in the other lists
    ''' checked, and shows the new prices. The selected products are read again first, so each
    ''' press starts from their stored prices.
    ''' </summary>
    Private Sub tsbCalcular_Click(sender As Object, e As EventArgs) Handles tsbCalcular.Click
        If dgvProductos.SelectedRows.Count = 0 Then
            MessageBox.Show("Seleccione los productos a calcular.", "Atención")
            Exit Sub
        End If
        ErrorProvider2.Clear()
        lstProdSinComponente = New List(Of producto)
        Cls.FindProductos(idListaPrecio:=CInt(cbxListaPrecio.SelectedValue), lstProductosActualizados:=ProductosSeleccionados())
        ComponentesDeOtrasListas(rbtnProducoCalculo.Checked)
        ReCalcular(CInt(cbxListaPrecio.SelectedValue))
        If ErrorProvider2.GetError(cbxOperacion) <> "" Then Exit Sub

        flag_calcular = True
        tsbCalcular.Text = "Recalcular"
        bgsProducto.DataSource = Cls.ProductoCalculosSource(dgvProductos, IIf(dtpFechaActualizacion.Visible, dtpFechaActualizacion.Value, Nothing), CInt(cbxListaPrecio.SelectedValue), IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False), False, Nothing)
        bgsProducto.ResetBindings(False)
        dgvProductos.SelectAll()
        tsbActualizar.Enabled = True
        If lstProdSinComponente.Any Then
            MessageBox.Show("Los siguientes productos no tienen el componente a modificar:" & vbNewLine & String.Join(vbNewLine, lstProdSinComponente.Select(Function(p) p.DescMarc)), "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Gives the products the components of each other list checked, in turn (recalculated on them
    ''' when asked), keeps them by list for Actualizar, and gives back those of the list shown.
    ''' </summary>
    Private Sub ComponentesDeOtrasListas(calcular As Boolean)
        componentesPorLista.Clear()
        For Each l As lista_precio In chklListasPrecio.CheckedItems
            Cls.AsignarComponentesDeLista(l.id)
            If calcular Then ReCalcular(l.id)
            componentesPorLista(l.id) = Cls.lstProducto.ToDictionary(Function(p) p.id, Function(p) p.lstProductoCalculo)
        Next
        If componentesPorLista.Any Then Cls.AsignarComponentesDeLista(CInt(cbxListaPrecio.SelectedValue))
    End Sub

    Private componentesPorLista As New Dictionary(Of Integer, Dictionary(Of Integer, List(Of producto_calculo)))

    ''' <summary>
    ''' Saves the calculated prices (or fixes/calculates the sale price) of the selected products,
    ''' now or, with ProgramarActualizacion, on FechaAActualizar.
    ''' </summary>
    Private Sub tsbActualizar_ButtonClick(sender As Object, e As EventArgs) Handles tsbActualizar.ButtonClick
        If dgvProductos.SelectedRows.Count = 0 Then Exit Sub
        Dim operacion = cbxOperacion.Text.ToUpper
        If MessageBox.Show(Cls.ArmarMensajeActualizacion(dgvProductos.Rows, cbxOperacion.Text, cbxTipoCalculo.Text, ProgramarActualizacion), "Actualizar Precios", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Dim listas As New List(Of Integer) From {CInt(cbxListaPrecio.SelectedValue)}
        For Each l As lista_precio In chklListasPrecio.CheckedItems
            listas.Add(l.id)
        Next
        If operacion = "FIJAR PRECIO VTA" OrElse operacion = "CALCULAR PRECIO VTA" Then ComponentesDeOtrasListas(False)
        Me.Enabled = False
        Try
            For Each idLista In listas
                If componentesPorLista.ContainsKey(idLista) Then Cls.lstProducto.ForEach(Sub(p) p.lstProductoCalculo = componentesPorLista(idLista)(p.id))
                If operacion = "FIJAR PRECIO VTA" OrElse operacion = "CALCULAR PRECIO VTA" Then
                    Cls.FijarPrecioVenta(dgvProductos.SelectedRows, idLista, operacion = "FIJAR PRECIO VTA", ProgramarActualizacion, FechaAActualizar)
                Else
                    Cls.PersistirPreciosActualizados(dgvProductos.Rows, idLista, ProgramarActualizacion, FechaAActualizar)
                End If
            Next
        Finally
            Me.Enabled = True
        End Try
        ActualizacionExitosa()
        ProgramarActualizacion = False
        If frmAdmActPrecioProg IsNot Nothing Then frmAdmActPrecioProg.Buscar()
    End Sub

    Private Sub tsbActProgramada_Click(sender As Object, e As EventArgs) Handles tsbActProgramada.Click
        Dim fecha As Date
        If Not PedirFecha("Programar Actualización", "Fecha en que se actualizarán los precios:", ClsMain.FechaHoy.AddDays(1), fecha) Then Exit Sub
        ProgramarActualizacion = True
        FechaAActualizar = fecha
        tsbActualizar_ButtonClick(sender, e)
        ProgramarActualizacion = False
    End Sub

    Private Function PedirFecha(titulo As String, texto As String, valor As Date, ByRef fecha As Date) As Boolean
        Using dlg As New Form With {.Text = titulo, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                   .ClientSize = New Size(280, 90), .MinimizeBox = False, .MaximizeBox = False}
            Dim lbl As New Label With {.Text = texto, .AutoSize = True, .Location = New Point(10, 10)}
            Dim dtp As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Location = New Point(10, 30), .Width = 120, .Value = valor}
            Dim ok As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Location = New Point(110, 60)}
            Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Location = New Point(195, 60)}
            dlg.Controls.AddRange(New Control() {lbl, dtp, ok, cancel})
            dlg.AcceptButton = ok
            dlg.CancelButton = cancel
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return False
            fecha = dtp.Value.Date
            Return True
        End Using
    End Function

    ''' <summary>
    ''' Another list: its components are taken from the cache when the search read them, otherwise
    ''' the products are read again. The other-lists box leaves out the list shown.
    ''' </summary>
    Private Sub cbxListaPrecio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxListaPrecio.SelectedIndexChanged
        If bgsProducto.DataSource Is Nothing OrElse cbxListaPrecio.SelectedItem Is Nothing Then Exit Sub
        Dim idLista = CInt(cbxListaPrecio.SelectedValue)
        chklListasPrecio.DataSource = ClsEnumerados.Instancia.lstListaPrecio.Where(Function(l) Not l.vBaja AndAlso l.id <> idLista AndAlso l.lista_precio_depende_id = 0).OrderBy(Function(l) l.orden).ToList
        redimensionarControles()
        If Cls.lstProducto.Any Then
            tsbCancelar_Click(Nothing, Nothing)
            If Cls.AsignarComponentesDeLista(idLista) Then
                bgsProducto.DataSource = Cls.ProductoCalculosSource(dgvProductos, IIf(dtpFechaActualizacion.Visible, dtpFechaActualizacion.Value, Nothing), idLista, IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False), False, Nothing)
                bgsProducto.ResetBindings(False)
                lblListaSeleccionada.Text = cbxListaPrecio.Text
            Else
                btnBuscar_Click(Nothing, Nothing, New List(Of producto)(Cls.lstProducto))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts back the last values the history holds for the product of the current row in the list
    ''' shown.
    ''' </summary>
    Private Sub btnVolverPrecioAnt_Click(sender As Object, e As EventArgs) Handles btnVolverPrecioAnt.Click
        If dgvProductos.CurrentRow Is Nothing Then Exit Sub
        Dim prod = Cls.lstProducto.Find(Function(x) x.id = CInt(dgvProductos.CurrentRow.Cells("producto_id").Value))
        If prod Is Nothing Then Exit Sub
        Dim idLista = CInt(cbxListaPrecio.SelectedValue)
        Dim lstPCH = EntidadBase.Listar(Of producto_calculo_historico)(
            "SELECT * FROM producto_calculo_historico WHERE producto_id = @p AND lista_precio_id IN (0, @l) AND fechahora = " &
            "(SELECT MAX(fechahora) FROM producto_calculo_historico WHERE producto_id = @p AND lista_precio_id IN (0, @l))",
            ClsVariablesSesion.Instancia.getConn, "@p", prod.id, "@l", idLista)
        If Not lstPCH.Any Then
            MessageBox.Show("El producto no tiene precios anteriores registrados.", "Atención")
            Exit Sub
        End If
        If MessageBox.Show("¿Volver " & prod.DescMarc & " a los precios del " & lstPCH.First.fechahora.ToString("g") & "?", "Volver al Precio Anterior", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Cls.IniciarTrn()
        Try
            Cls.PersistirPreciosProductoFromHistorico(prod, lstPCH, idLista)
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
            Exit Sub
        End Try
        btnBuscar_Click(Nothing, Nothing, New List(Of producto) From {prod})
    End Sub

    ''' <summary>
    ''' Wholesale-price labels of the selected products (the MAYORISTA component of the list shown).
    ''' </summary>
    Private Sub btnPrecioMayorista_Click(sender As Object, e As EventArgs) Handles btnPrecioMayorista.Click
        Dim lst = ProductosSeleccionados()
        If Not lst.Any Then Exit Sub
        If frmE Is Nothing OrElse frmE.IsDisposed Then frmE = New FrmEtiquetas()
        frmE.CargarEtiquetas("Precio Mayorista", lst.Select(Function(p) New FrmEtiquetas.Etiqueta With {
            .codigo = p.cod_bar,
            .descripcion = p.DescMarc,
            .precio = p.lstProductoCalculo.Where(Function(pc) pc.Tipo_producto_calculo.tipo.ToUpper = "MAYORISTA").Select(Function(pc) pc.importe).FirstOrDefault}).ToList)
        frmE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Filters the search by a supplier; accepting the picker without one removes the filter.
    ''' </summary>
    Private Sub btnBuscarProveedor_Click(sender As Object, e As EventArgs) Handles btnBuscarProveedor.Click
        Dim dlg As New DlgProveedor
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
        If dlg.Tag IsNot Nothing Then
            Cls.ProveedorBuscar = CType(dlg.Tag, proveedor)
            lblApeyNomProveedor.Text = Cls.ProveedorBuscar.razon_social
        Else
            Cls.ProveedorBuscar = Nothing
            lblApeyNomProveedor.Text = "(Seleccione un Proveedor...)"
        End If
    End Sub

    ''' <summary>
    ''' Loads, beside the products shown, every product of the groups of the selected ones.
    ''' </summary>
    Private Sub btnAgregarProdGrupo_Click(sender As Object, e As EventArgs) Handles btnAgregarProdGrupo.Click
        Dim grupos = ProductosSeleccionados().SelectMany(Function(p) p.lstGrupoActivo.Select(Function(l) l.producto_grupo_id)).Distinct.ToList
        If Not grupos.Any Then Exit Sub
        Dim ids = producto_grupo_linea.FillListByParameters(ClsVariablesSesion.Instancia.getConn, grupos, Nothing).Select(Function(l) l.producto_id).ToList
        ids.AddRange(Cls.lstProducto.Select(Function(p) p.id))
        Dim lst = ids.Distinct.Select(Function(id) New producto With {.id = id}).ToList
        btnBuscar_Click(Nothing, Nothing, lst)
    End Sub

    ''' <summary>
    ''' Takes the selected products out of their groups.
    ''' </summary>
    Private Sub btnQuitarGrupro_Click(sender As Object, e As EventArgs) Handles btnQuitarGrupro.Click
        Dim lst = ProductosSeleccionados().FindAll(Function(p) p.vTieneGrupoAsignado)
        If Not lst.Any Then Exit Sub
        If MessageBox.Show("¿Quitar del grupo " & String.Join(", ", lst.Select(Function(p) p.vNombreGrupoComponenteCosto).Distinct) & " los " & lst.Count & " productos seleccionados?", "Quitar del Grupo", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Cls.IniciarTrn()
        Try
            For Each p In lst
                For Each l In p.lstGrupoActivo
                    l.Delete(Cls.getConn, Cls.getTrn)
                Next
            Next
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
            Exit Sub
        End Try
        btnBuscar_Click(Nothing, Nothing, New List(Of producto)(Cls.lstProducto))
    End Sub

    ''' <summary>
    ''' Puts the selected products in the group chosen; those already in it are left as they are.
    ''' </summary>
    Private Sub btnAsignarGrupo_Click(sender As Object, e As EventArgs) Handles btnAsignarGrupo.Click
        Dim lst = ProductosSeleccionados()
        If Not lst.Any Then Exit Sub
        Dim grupos = EntidadBase.Listar(Of producto_grupo)("SELECT * FROM producto_grupo ORDER BY nombre", ClsVariablesSesion.Instancia.getConn)
        If Not grupos.Any Then
            MessageBox.Show("No hay grupos de productos definidos.", "Atención")
            Exit Sub
        End If
        Dim grupo As producto_grupo
        Using frm As New FrmIngresar("Seleccione el grupo", "Grupo", grupos, "id", "nombre", "")
            If frm.ShowDialog(Me) <> DialogResult.OK OrElse frm.Tag Is Nothing Then Exit Sub
            grupo = frm.Tag
        End Using
        Cls.IniciarTrn()
        Try
            For Each p In lst.FindAll(Function(x) Not x.lstGrupoActivo.Exists(Function(l) l.producto_grupo_id = grupo.id))
                Dim linea As New producto_grupo_linea With {.producto_grupo_id = grupo.id, .producto_id = p.id, .activo = True}
                linea.Insert(Cls.getConn, Cls.getTrn)
            Next
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
            Exit Sub
        End Try
        btnBuscar_Click(Nothing, Nothing, New List(Of producto)(Cls.lstProducto))
    End Sub

End Class
