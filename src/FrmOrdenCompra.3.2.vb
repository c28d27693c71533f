' Validates the purchase-order form's input controls and fills the expense-type list from the
' chosen cost center. Each validating handler flags an empty or zero control through the shared
' ErrorProvider1 and sets e.Cancel, which keeps focus on that control. Once the value is
' acceptable, the handler clears the error. Changing the cost center calls cargaTiposGasto, which
' rebuilds cbxGasto's data and resets it to the placeholder with value 0.
Imports modEntities
Imports modFunciones
Imports modRecursos
Imports modEstilos
Imports System.ComponentModel
Partial Public Class FrmOrdenCompra
    Inherits System.Windows.Forms.Form

    Private Sub txtCostoProducto_Validating(sender As Object, e As CancelEventArgs) Handles txtCostoProducto.Validating
        ' Only an empty string fails here, so whitespace or non-numeric text passes this check.
        If txtCostoProducto.Text.Length = 0 Then
            Me.ErrorProvider1.SetError(txtCostoProducto, "Ingrese el costo del producto.")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(txtCostoProducto, Nothing)
        End If
    End Sub

    Private Sub numCant_Validating(sender As Object, e As CancelEventArgs) Handles numCant.Validating
        If numCant.Value = 0 Then
            Me.ErrorProvider1.SetError(numCant, "La cantidad debe ser mayor que cero.")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(numCant, Nothing)
        End If
    End Sub

    Private Sub txtDescProd_Validating(sender As Object, e As CancelEventArgs) Handles txtDescProd.Validating
        If txtDescProd.Text.Length = 0 Then
            Me.ErrorProvider1.SetError(txtDescProd, "Ingrese la descripción del producto.")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(txtDescProd, Nothing)
        End If
    End Sub

    Private Sub cbx_Validating(sender As Object, e As CancelEventArgs)
        Dim cbx = DirectCast(sender, ComboBox)
        ' Hidden or disabled combos always pass. Otherwise a value of 0 (the placeholder) or no
        ' selection is an error, and Or evaluates both tests.
        If cbx.Visible AndAlso cbx.Enabled AndAlso (cbx.SelectedValue = 0 Or cbx.SelectedItem Is Nothing) Then
            Me.ErrorProvider1.SetError(sender, "Indique el dato")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(sender, Nothing)
        End If
        cbx = Nothing
    End Sub

    Private Sub cbxTelerik_Validating(sender As Object, e As CancelEventArgs)
        Dim cbx = DirectCast(sender, Telerik.WinControls.UI.RadDropDownList)
        ' Same rule as cbx_Validating, applied to Telerik drop-down lists.
        If cbx.Visible AndAlso cbx.Enabled AndAlso (cbx.SelectedValue = 0 Or cbx.SelectedItem Is Nothing) Then
            Me.ErrorProvider1.SetError(sender, "Indique el dato")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(sender, Nothing)
        End If
        cbx = Nothing
    End Sub

    Private Sub txtImporte_Validating(sender As Object, e As CancelEventArgs)
        Dim txt = DirectCast(sender, TextBox)
        ' OrElse stops at the first failing test, so CDec only runs on text that IsNumeric
        ' accepted; "", "abc" and "0" all fail.
        If String.IsNullOrWhiteSpace(txt.Text) OrElse Not IsNumeric(txt.Text) OrElse CDec(txt.Text) = 0 Then
            Me.ErrorProvider1.SetError(sender, "Indique el importe")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(sender, Nothing)
        End If
        txt = Nothing
    End Sub

    Private Sub txtDescripcion_Validating(sender As Object, e As CancelEventArgs)
        Dim txt = DirectCast(sender, TextBox)
        ' The field is required only while it is both visible and enabled.
        If txt.Visible And txt.Enabled And String.IsNullOrWhiteSpace(txt.Text) Then
            Me.ErrorProvider1.SetError(sender, "Indique la descripción")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(sender, Nothing)
        End If
        txt = Nothing
    End Sub
    Private Sub nudCantidad_Validating(sender As Object, e As CancelEventArgs)
        Dim nud = DirectCast(sender, NumericUpDown)
        ' Only exactly zero fails, so negative or fractional values pass if the control's range
        ' allows them.
        If nud.Value = 0 Then
            Me.ErrorProvider1.SetError(sender, "Indique la cantidad")
            e.Cancel = True
        Else
            Me.ErrorProvider1.SetError(sender, Nothing)
        End If
        nud = Nothing
    End Sub

    Private Sub cbxCentroCostos_SelectedIndexChanged(sender As Object, e As Telerik.WinControls.UI.Data.PositionChangedEventArgs) Handles cbxCentroCostos.SelectedIndexChanged
        cargaTiposGasto(cbxCentroCostos.SelectedValue)
    End Sub

    Private Sub cargaTiposGasto(ByVal centroCostoID As Integer)
        With cbxGasto
            .FormattingEnabled = True
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            .DropDownSizingMode = Telerik.WinControls.UI.SizingMode.UpDownAndRightBottom

            ' The placeholder with id 0 goes first, so the list always holds an entry that the
            ' zero checks treat as no selection.
            Dim tiposGasto As New List(Of gasto_tipo)
            Dim gt0 As New gasto_tipo
            gt0.id = 0
            gt0.descripcion = "(Tipo de Gasto)"
            tiposGasto.Add(gt0)
            ' For example, center 3 with general types A (center 3), B (center 0) and C (center 5)
            ' gives the placeholder, then A and B sorted by description. A center ID of 0 or less
            ' leaves only the placeholder.
            If centroCostoID > 0 Then
                tiposGasto.AddRange(ClsEnumerados.Instancia.lst_Gasto_tipo.Where(Function(gt) gt.pertenece Like "GASTOS GENERALES" And (gt.centro_costo_id = centroCostoID Or gt.centro_costo_id = 0)).OrderBy(Function(gt) gt.descripcion).ToList())
                ' A count of 1 means only the placeholder matched, so every general-expense type
                ' is added regardless of center.
                If tiposGasto.Count <= 1 Then
                    tiposGasto.AddRange(ClsEnumerados.Instancia.lst_Gasto_tipo.Where(Function(gt) gt.pertenece Like "GASTOS GENERALES").OrderBy(Function(gt) gt.descripcion).ToList())
                End If
            End If

            .DataSource = tiposGasto
            .AutoCompleteMode = AutoCompleteMode.Suggest
            ' This replaces the default suggest helper, and the Contains mode set next applies to
            ' the new helper, so the order matters.
            .DropDownListElement.AutoCompleteSuggest = New CustomAutoCompleteSuggestHelper(cbxGasto.DropDownListElement)
            .DropDownListElement.AutoCompleteSuggest.SuggestMode = Telerik.WinControls.UI.SuggestMode.Contains
            .SelectedValue = 0
        End With
    End Sub

End Class
