' Validates the purchase order form and fills the expense type list for the chosen cost center.
' Each validator checks one control, shows or clears a message on ErrorProvider1, and sets
' e.Cancel on failure so focus stays on that control. The grid validator also runs the total-value
' validator with the same event arguments. Choosing a cost center rebuilds cbxGasto, which always
' starts with a placeholder whose id is 0, and the dropdown validator rejects that id.
Imports System.ComponentModel
Imports modEntities
Imports modFunciones
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Data

Partial Public Class FrmOrdenCompra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles both user combos. A disabled combo passes even when nothing is selected.
    ''' </summary>
    Private Sub cbxUsuario_Validating(sender As Object, e As CancelEventArgs) Handles cbxSolicita.Validating, cbxCompra.Validating
        Dim cb As ComboBox = sender
        If cb.Enabled AndAlso cb.SelectedItem Is Nothing Then
            ErrorProvider1.SetError(sender, "Seleccione el usuario")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The text check runs only while cbxTipo is visible. When it is hidden the provider is left
    ''' untouched.
    ''' </summary>
    Private Sub cbxTipo_Validating(sender As Object, e As CancelEventArgs) Handles cbxTipo.Validating
        If cbxTipo.Visible Then
            If cbxTipo.Text.Length = 0 Then
                ErrorProvider1.SetError(cbxTipo, "Seleccione el tipo")
                e.Cancel = True
            Else
                ErrorProvider1.SetError(cbxTipo, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks that the grid has at least one line, then passes the same e to
    ''' lblValorTotal_Validating, so either check can cancel validation.
    ''' </summary>
    Private Sub dgvOrdenCompraLinea_Validating(sender As Object, e As CancelEventArgs) Handles dgvOrdenCompraLinea.Validating
        If dgvOrdenCompraLinea.RowCount = 0 Then
            ErrorProvider1.SetError(sender, "Cargue al menos una línea")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
        lblValorTotal_Validating(lblValorTotal, e)
    End Sub

    ''' <summary>
    ''' Only empty text fails here. Whether the text is numeric is not checked.
    ''' </summary>
    Private Sub txtCostoProducto_Validating(sender As Object, e As CancelEventArgs)
        If txtCostoProducto.Text.Length = 0 Then
            ErrorProvider1.SetError(txtCostoProducto, "Ingrese el costo del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtCostoProducto, Nothing)
        End If
    End Sub

    Private Sub numCant_Validating(sender As Object, e As CancelEventArgs)
        If numCant.Value = 0 Then
            ErrorProvider1.SetError(numCant, "La cantidad debe ser mayor que cero.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(numCant, Nothing)
        End If
    End Sub

    Private Sub txtDescProd_Validating(sender As Object, e As CancelEventArgs)
        If txtDescProd.Text.Length = 0 Then
            ErrorProvider1.SetError(txtDescProd, "Ingrese la descripción del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtDescProd, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fails when the selected value is 0 or nothing is selected, so a placeholder with id 0 counts
    ''' as no choice. Hidden or disabled combos pass.
    ''' </summary>
    Private Sub cbx_Validating(sender As Object, e As CancelEventArgs)
        Dim cbx As ComboBox = CType(sender, ComboBox)
        If cbx.Visible AndAlso cbx.Enabled AndAlso (cbx.SelectedValue = 0 Or cbx.SelectedItem Is Nothing) Then
            ErrorProvider1.SetError(sender, "Indique el dato")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rule to RadDropDownList controls such as cbxGasto. Its "(Tipo de Gasto)"
    ''' entry has id 0 and fails.
    ''' </summary>
    Private Sub cbxTelerik_Validating(sender As Object, e As CancelEventArgs)
        Dim cbx As RadDropDownList = CType(sender, RadDropDownList)
        If cbx.Visible AndAlso cbx.Enabled AndAlso (cbx.SelectedValue = 0 Or cbx.SelectedItem Is Nothing) Then
            ErrorProvider1.SetError(sender, "Indique el dato")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub txtImporte_Validating(sender As Object, e As CancelEventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        ' OrElse stops at the first failing test, so CDec runs only on numeric text. For example,
        ' "abc" fails before conversion, and "0.00" converts to 0 and fails.
        If String.IsNullOrWhiteSpace(txt.Text) OrElse Not IsNumeric(txt.Text) OrElse CDec(txt.Text) = 0 Then
            ErrorProvider1.SetError(sender, "Indique el importe")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub txtDescripcion_Validating(sender As Object, e As CancelEventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        ' Only a visible and enabled box is required. Whitespace-only text counts as empty.
        If txt.Visible And txt.Enabled And String.IsNullOrWhiteSpace(txt.Text) Then
            ErrorProvider1.SetError(sender, "Indique la descripción")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Generic version of the zero-quantity check, applied to whichever NumericUpDown raised the
    ''' event.
    ''' </summary>
    Private Sub nudCantidad_Validating(sender As Object, e As CancelEventArgs)
        Dim nud As NumericUpDown = CType(sender, NumericUpDown)
        If nud.Value = 0 Then
            ErrorProvider1.SetError(sender, "Indique la cantidad")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub cbxCentroCostos_SelectedIndexChanged(sender As Object, e As PositionChangedEventArgs) Handles cbxCentroCostos.SelectedIndexChanged
        ' Rebuilds the expense types on every cost center change.
        cargaTiposGasto(CType(cbxCentroCostos.SelectedValue, Integer))
    End Sub

    Private Sub cargaTiposGasto(ByVal centroCostoID As Integer)
        Dim cbx As RadDropDownList = cbxGasto
        With cbx
            .FormattingEnabled = True
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            .DropDownSizingMode = SizingMode.UpDownAndRightBottom

            Dim lst As New List(Of gasto_tipo)

            ' The id 0 placeholder is always first, so a fresh list selects a value that
            ' validation rejects.
            Dim gtInicial As New gasto_tipo
            gtInicial.id = 0
            gtInicial.descripcion = "(Tipo de Gasto)"
            lst.Add(gtInicial)

            ' An id of 0 or less leaves only the placeholder.
            If centroCostoID > 0 Then
                ' The pattern has no wildcards, so it matches the whole text. Types with
                ' centro_costo_id 0 are included for every cost center.
                lst.AddRange((From gt As gasto_tipo In ClsEnumerados.Instancia.lst_Gasto_tipo
                              Where gt.pertenece Like "GASTOS GENERALES" And (gt.centro_costo_id = centroCostoID Or gt.centro_costo_id = 0)
                              Order By gt.descripcion).ToList)
                ' A count of 1 means only the placeholder was added. For example, if cost center 5
                ' has no matching types, the list falls back to all general expense types.
                If lst.Count <= 1 Then
                    lst.AddRange((From gt As gasto_tipo In ClsEnumerados.Instancia.lst_Gasto_tipo
                                  Where gt.pertenece Like "GASTOS GENERALES"
                                  Order By gt.descripcion).ToList)
                End If
            End If

            .DataSource = lst
            .AutoCompleteMode = AutoCompleteMode.Suggest
            ' Replaces the default suggester so typed text matches anywhere in a description, not
            ' just at the start.
            .DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(cbxGasto.DropDownListElement)
            .DropDownListElement.AutoCompleteSuggest.SuggestMode = SuggestMode.Contains
            ' Starts with the placeholder selected after each rebuild.
            .SelectedValue = 0
        End With
    End Sub

End Class
