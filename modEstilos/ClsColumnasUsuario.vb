''' <summary>
''' Each user's layout of a grid (order, width and visibility of its columns), kept per screen in
''' formulario_configuracion (key columnas_&lt;grid&gt;_&lt;usuario_id&gt;). Activar restores the saved
''' layout, saves the changes the user makes, and adds a menu on the column headers to show or
''' hide columns.
''' </summary>
Public Class ClsColumnasUsuario

    ''' <summary>
    ''' The key is per grid name and per session user, so grid dgvItems of user 15 gives
    ''' columnas_dgvItems_15. Grids sharing a name within one form would share a layout.
    ''' </summary>
    Private Shared Function Clave(dgv As DataGridView) As String
        Return "columnas_" & dgv.Name & "_" & ClsVariablesSesion.Instancia.Usuario.id
    End Function

    Private Shared Function Configuracion(nombreForm As String) As formulario_configuracion
        Dim cfg As New formulario_configuracion
        ' When the form has no configuration row, a new unsaved one is returned, and Guardar's
        ' InsertUpdate stores it later.
        If Not cfg.CargarDonde("nombre_form = @f", Nothing, Nothing, "@f", nombreForm) Then
            cfg = New formulario_configuracion With {.nombre_form = nombreForm, .adicionales = ""}
        End If
        Return cfg
    End Function

    Public Shared Sub Activar(dgv As DataGridView, nombreForm As String)
        If dgv Is Nothing Then Return
        Restaurar(dgv, nombreForm)
        ' The handlers are attached after Restaurar, so the widths and positions it sets trigger
        ' no save. Each call to Activar adds another set of handlers, so call it once per grid.
        AddHandler dgv.ColumnWidthChanged, Sub() Guardar(dgv, nombreForm)
        AddHandler dgv.ColumnDisplayIndexChanged, Sub() If Not dgv.Disposing Then Guardar(dgv, nombreForm)
        dgv.AllowUserToOrderColumns = True
        AddHandler dgv.ColumnHeaderMouseClick, Sub(s, e)
                                                  If e.Button = MouseButtons.Right Then MenuColumnas(dgv, nombreForm).Show(Cursor.Position)
                                              End Sub
    End Sub

    ''' <summary>Applies the layout saved for the user, column by column (unknown columns are skipped).</summary>
    Private Shared Sub Restaurar(dgv As DataGridView, nombreForm As String)
        Dim texto As String = Configuracion(nombreForm).getAdicional(Clave(dgv))
        If texto = "" Then Return
        ' Each entry reads name,index,width,visible, as in "Col1,0,120,1;Col2,1,80,0". Entries
        ' without four parts, or naming columns the grid lacks, are dropped, and the rest are
        ' applied in ascending saved index.
        Dim datos = texto.Split(";"c).Select(Function(x) x.Split(","c)).Where(Function(x) x.Length = 4 AndAlso dgv.Columns.Contains(x(0))).ToList()
        For Each d In datos.OrderBy(Function(x) CInt(x(1)))
            Dim col = dgv.Columns(d(0))
            ' Saved indexes beyond the current column count are skipped. A width of 0, or a Fill
            ' column, keeps its current width.
            If CInt(d(1)) < dgv.Columns.Count Then col.DisplayIndex = CInt(d(1))
            If CInt(d(2)) > 0 AndAlso col.AutoSizeMode <> DataGridViewAutoSizeColumnMode.Fill Then col.Width = CInt(d(2))
            col.Visible = (d(3) = "1")
        Next
    End Sub

    Private Shared Sub Guardar(dgv As DataGridView, nombreForm As String)
        ' A grid with no columns, or not yet on a form, saves nothing, and a layout equal to the
        ' stored one skips the database write.
        If dgv.Columns.Count = 0 OrElse dgv.FindForm() Is Nothing Then Return
        Dim texto As String = String.Join(";", dgv.Columns.Cast(Of DataGridViewColumn)().Select(
            Function(c) c.Name & "," & c.DisplayIndex & "," & c.Width & "," & If(c.Visible, "1", "0")))
        Dim cfg = Configuracion(nombreForm)
        If cfg.getAdicional(Clave(dgv)) = texto Then Return
        cfg.setAdicional(Clave(dgv), texto)
        cfg.InsertUpdate(Nothing, Nothing)
    End Sub

    Private Shared Function MenuColumnas(dgv As DataGridView, nombreForm As String) As ContextMenuStrip
        Dim menu As New ContextMenuStrip
        ' The menu is rebuilt on every right click and lists the columns in display order.
        ' Toggling an item shows or hides its column and saves at once.
        For Each col As DataGridViewColumn In dgv.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex)
            Dim c = col
            Dim item As New ToolStripMenuItem(If(c.HeaderText = "", c.Name, c.HeaderText)) With {.Checked = c.Visible, .CheckOnClick = True}
            AddHandler item.CheckedChanged, Sub()
                                                c.Visible = item.Checked
                                                Guardar(dgv, nombreForm)
                                            End Sub
            menu.Items.Add(item)
        Next
        Return menu
    End Function

End Class
