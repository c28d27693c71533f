' FrmRegistracionProv: the header and expense-search handlers of the screen, as FrmRegistracionProv_2015.3.2.vb
' holds them for the same screen under its older name.
Imports modEntities

Partial Public Class FrmRegistracionProv

    ''' <summary>
    ''' Each keystroke restarts tmrBuscar, so its Tick comes only after typing pauses for the
    ''' timer's interval. The combo itself is refiltered on every change, not on the tick.
    ''' </summary>
    Private Sub txtTipoGasto_TextChanged(sender As Object, e As EventArgs) Handles txtTipoGasto.TextChanged
        Me.tmrBuscar.Stop()
        Me.tmrBuscar.Start()

        If Me.txtTipoGasto.Text.Trim <> "" Then
            ' This is a case-insensitive substring match on the description. It keeps only types
            ' whose pertenece matches "GASTOS GENERALES"; a Like pattern without wildcard
            ' characters matches that text as it stands.
            Dim lst = From tg In ClsEnumerados.Instancia.lst_Gasto_tipo Where tg.descripcion.ToLower.Contains(Me.txtTipoGasto.Text.ToLower) And tg.pertenece Like "GASTOS GENERALES"
            If lst.Count > 0 Then
                If Not lst Is Nothing Then
                    Me.cbxGasto.DataSource = lst.ToList
                End If
            Else
                ' When nothing matches, the combo gets an empty list instead of keeping the items
                ' of the previous search.
                Me.cbxGasto.DataSource = New List(Of gasto_tipo)
            End If
        Else
            ' Empty search text restores the whole general-expense list, sorted by description.
            ' The filtered list above keeps the source order instead.
            Me.cbxGasto.DataSource = (From gt In ClsEnumerados.Instancia.lst_Gasto_tipo Where gt.pertenece Like "GASTOS GENERALES" Order By gt.descripcion).ToList
        End If
    End Sub

    ''' <summary>
    ''' Once typing has paused, this hides the search panel and stops the timer until the next
    ''' keystroke restarts it.
    ''' </summary>
    Private Sub tmrBuscar_Tick(sender As Object, e As EventArgs) Handles tmrBuscar.Tick
        If Me.pnlNroOrden.Visible Then
            Me.pnlNroOrden.Visible = False
            Me.tmrBuscar.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Enter is let through without opening the search. Any other key typed while the panel is
    ''' hidden shows the panel and seeds txtTipoGasto with that character, with the caret after it.
    ''' Typing then continues there, and its TextChanged filters cbxGasto.
    ''' </summary>
    Private Sub cbxGasto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbxGasto.KeyPress
        If e.KeyChar = Chr(13) Then
            Exit Sub
        End If

        If Not Me.pnlNroOrden.Visible Then
            Me.pnlNroOrden.Visible = True
            Me.txtTipoGasto.Text = e.KeyChar
            Me.txtTipoGasto.Select(Me.txtTipoGasto.Text.Length, 0)
            Me.txtTipoGasto.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The container of the focused header control turns SandyBrown, bold and to the front.
    ''' ctrl_Leave undoes all three, so both handlers must list the same controls.
    ''' </summary>
    Private Sub ctrl_Enter(sender As Object, e As EventArgs) Handles cbxTipo.Enter, txtComprobante1.Enter, dtpFecha.Enter, chkVencimiento.Enter, dtpVencimiento.Enter, txtComprobante2.Enter
        Dim ctrl As Control = sender
        ctrl.Parent.BackColor = Color.SandyBrown
        ctrl.Parent.Font = New Drawing.Font(ctrl.Parent.Font.FontFamily, ctrl.Parent.Font.Size, FontStyle.Bold)
        ctrl.Parent.Refresh()
        ctrl.Parent.BringToFront()
        ctrl = Nothing
    End Sub

    Private Sub ctrl_Leave(sender As Object, e As EventArgs) Handles txtComprobante1.Leave, cbxTipo.Leave, dtpFecha.Leave, dtpVencimiento.Leave, txtComprobante2.Leave, chkVencimiento.Leave
        Dim ctrl As Control = sender
        ' The container takes back the background of its own parent, so it blends in again.
        ctrl.Parent.BackColor = CType(sender, Control).Parent.Parent.BackColor
        ctrl.Parent.Font = New Drawing.Font(ctrl.Parent.Font.FontFamily, ctrl.Parent.Font.Size, FontStyle.Regular)
        ctrl.Parent.Refresh()
        ctrl.Parent.SendToBack()
        ctrl = Nothing
    End Sub

    ''' <summary>
    ''' Enter moves focus forward with wrap-around. From dtpVencimiento, or from chkVencimiento when
    ''' it is unchecked, focus goes into tbcLineas and leaves the header. Otherwise it goes to the
    ''' next control inside gbxComprobante.
    ''' </summary>
    Private Sub gbxComprob_KeyDown(sender As Object, e As KeyEventArgs) Handles cbxTipo.KeyDown, txtComprobante1.KeyDown, dtpFecha.KeyDown, chkVencimiento.KeyDown, dtpVencimiento.KeyDown, txtComprobante2.KeyDown
        If e.KeyCode = Keys.Enter Then
            If sender Is Me.dtpVencimiento Or (sender Is Me.chkVencimiento And Not Me.chkVencimiento.Checked) Then
                Me.tbcLineas.SelectNextControl(Me.ActiveControl, True, True, True, True)
            Else
                Me.gbxComprobante.SelectNextControl(Me.ActiveControl, True, True, True, True)
            End If
        End If
    End Sub

End Class
