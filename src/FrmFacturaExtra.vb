' Edits one extra amount of an invoice, made of a currency and an importe. The constructor stores
' the invoice and the extra in a ClsFacturas holder. Load then fills the currency list, and
' btnAceptar writes the choice back into that same extra. The edited extra is returned through Tag
' with DialogResult OK, and Enter and Escape map to accept and cancel.
Imports modEntities

Public Class FrmFacturaExtra

    Private Cls As New ClsFacturas

    Sub New(ByVal factura As factura, Optional facturaExtra As factura_extra = Nothing)

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Factura = factura
        Cls.FacturaExtra = facturaExtra
    End Sub

    Private Sub FrmFacturaExtra_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        With cbxMoneda
            .ValueMember = "id"
            .DisplayMember = "nombre"
            .DataSource = ClsEnumerados. _
                          Instancia.lstMaterial.
                          Where(Function(m)
                                    ' A currency is offered if no extra row other than those
                                    ' marked "D" already uses it, or if it is this extra's own
                                    ' currency. For example, if the extras use currencies 1 and 2
                                    ' and the one with 2 is being edited, 2 is listed and 1 is
                                    ' not.
                                    Return Not Cls.Factura.lst_FacturaExtra.Exists(Function(x) x.EstadoFila <> "D" And
                                                                                               x.moneda_id = m.moneda_id) OrElse
                                                                                               Cls.FacturaExtra.moneda_id = m.moneda_id
                                End Function).
                          Select(Function(m) m.Moneda).ToList
            With Cls.FacturaExtra
                ' A moneda_id above zero marks an extra that already has values, so only then are
                ' the fields prefilled.
                If .moneda_id > 0 Then
                    txtImporte.Text = .importe

                    Try
                        cbxMoneda.SelectedValue = .moneda_id
                    Catch ex As Exception
                        ' If the stored currency cannot be selected, the first listed currency is
                        ' used.
                        cbxMoneda.SelectedIndex = 0
                    End Try

                End If
            End With
        End With
        cbxMoneda.Select()
    End Sub

    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporte.KeyPress
        e.KeyChar = modFunciones.FuncUtiles.contDecimal(txtImporte, e.KeyChar, False, 2)
    End Sub

    Private Sub txtImporte_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtImporte.Validating
        ' Non-numeric text is first reset to "0", so CDec below cannot fail on it.
        If Not IsNumeric(txtImporte.Text) Then
            txtImporte.Text = "0"
        End If
        If CDec(txtImporte.Text) = 0 Then
            ' A zero amount is rejected only when the stored importe is also zero, so an extra
            ' that already has an amount may be set to 0.
            If Cls.FacturaExtra.importe = 0 Then
                ErrorProvider1.SetError(txtImporte, "Indique el importe")
                e.Cancel = True
            End If
        Else
            ErrorProvider1.SetError(txtImporte, Nothing)
        End If
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' ValidateChildren runs txtImporte_Validating, so a rejected amount stops the accept here.
        If ValidateChildren Then
            With Cls.FacturaExtra
                .moneda_id = cbxMoneda.SelectedValue
                .Moneda = cbxMoneda.SelectedItem
                .importe = IIf(IsNumeric(txtImporte.Text), txtImporte.Text, 0)
            End With
            ' Tag carries the edited extra back to the caller, which reads it after an OK result.
            Me.Tag = Cls.FacturaExtra
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    Private Sub FrmFacturaExtra_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            ' Both handlers ignore sender and e, so passing Nothing is harmless.
            btnAceptar_Click(Nothing, Nothing)
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            btnCancelar_Click(Nothing, Nothing)
        End If
    End Sub

End Class
