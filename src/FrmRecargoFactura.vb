' Collects surcharge lines for a purchase invoice: each line pairs a CREDITO-type tax with a
' positive amount and is appended to the invoice's tax list held by a ClsFacturaCompraCantidad
' instance. Load binds the grid to that list through a BindingSource and preselects the tax named
' by the "IMPUESTO RECARGO FACTURA" parameter, closing if it is not set. Adding or removing a line
' resets the bindings and then reruns the binding-complete handler. That handler rebuilds the
' combo without taxes already listed and shows the running total in the group box caption. Accept
' returns the list through Tag with an OK result only when it holds at least one line.
Imports modEntities
Imports modEstilos
Imports modFunciones.FuncUtiles

Public Class FrmRecargoFactura
    Private Cls As New ClsFacturaCompraCantidad
    Private bgsImpuestos As New BindingSource
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ClsVarSes As ClsVariablesSesion)
        ' Sets the shared session instance before the designer runs, so the styling applied on
        ' Load uses this session.
        ClsVariablesSesion.Instancia = ClsVarSes

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
    Private Sub FrmRecargoFactura_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        dgvImpuestos.AutoGenerateColumns = False
        bgsImpuestos.DataSource = Cls.Factura.lst_FacturaImpuesto
        dgvImpuestos.DataSource = bgsImpuestos ' after the list is set: Mono binds the columns only when the source has it

        With cbxImpuesto
            .ValueMember = "id"
            .DisplayMember = "v_nombreTipo"
        End With
        SourceImpuestos()

        Dim impuesto_id = modEntities.parametro.GetValor("IMPUESTO RECARGO FACTURA", "", "Impuesto cuya cuenta es de recargos de facturas de compra.")
        ' Accepts only a numeric value above zero; a blank or "0" shows the warning and closes the
        ' form.
        If IsNumeric(impuesto_id) AndAlso CDbl(impuesto_id) > 0 Then
            cbxImpuesto.SelectedValue = CInt(impuesto_id)
        Else
            MessageBox.Show("No está configurado el parámetro ""IMPUESTO RECARGO FACTURA"". Consulte con el administrador del sistema.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
        End If
        txtImporte.Select()
    End Sub
    Private Sub SourceImpuestos()
        ' Leaves out taxes already present in the invoice's list, so each tax can be added once; a
        ' tax just added disappears from the choices when this reruns.
        cbxImpuesto.DataSource = modEntities.ClsEnumerados.Instancia.lst_impuesto.Where(Function(im) im.tipo = "CREDITO" And Not Cls.Factura.lst_FacturaImpuesto.Exists(Function(x) x.impuesto_id = im.id)).ToList
    End Sub
    Private Sub btnAgregar_Click(sender As Object, e As EventArgs) Handles btnAgregar.Click
        ' ValidateChildren runs both Validating handlers, so a non-positive amount, or a valid
        ' amount with no tax selected, blocks the add.
        If Me.ValidateChildren() Then
            Cls.FacturaImpuesto = Nothing
            With Cls.FacturaImpuesto
                .impuesto_id = cbxImpuesto.SelectedValue
                .importe = txtImporte.Text
            End With
            Cls.Factura.lst_FacturaImpuesto.Add(Cls.FacturaImpuesto)
            ' The list raises no change events, so the grid is refreshed by hand; DataBindingComplete
            ' updates the combo and the total.
            bgsImpuestos.ResetBindings(False)
            dgvImpuestos_DataBindingComplete(dgvImpuestos, Nothing) ' Mono raises none when the source's list changes
        End If
    End Sub
    Private Sub dgvImpuestos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvImpuestos.DataBindingComplete
        SourceImpuestos()
        gbxImpuestos.Text = "Recargo: " & String.Format("{0:c}", Cls.Factura.v_TotalImpuestos)
    End Sub

    Private Sub FrmRecargoFactura_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                btnAgregar_Click(Nothing, Nothing)
            Case ChrW(Keys.Escape)
                btnCancelar_Click(Nothing, Nothing)
        End Select
    End Sub
    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporte.KeyPress
        ' Each keystroke is replaced by whatever contDecimal returns for it.
        e.KeyChar = contDecimal(sender, e.KeyChar, False, 2)
    End Sub
    Private Sub txtImporte_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtImporte.Validating
        ' Rejects blank, non-numeric, zero or negative text such as "-3"; cancelling keeps focus
        ' in the box.
        If Not IsNumeric(txtImporte.Text) OrElse CDbl(txtImporte.Text) <= 0 Then
            ErrorProvider1.SetError(sender, "Indique el importe")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub
    Private Sub cbxImpuesto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbxImpuesto.Validating
        ' Checks the tax only once the amount is valid, so the amount error shows first; an empty
        ' combo, as when every CREDITO tax is already listed, blocks the add.
        If IsNumeric(txtImporte.Text) AndAlso CDbl(txtImporte.Text) > 0 AndAlso cbxImpuesto.SelectedItem Is Nothing Then
            ErrorProvider1.SetError(sender, "Indique el concepto")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub dgvImpuestos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvImpuestos.SelectionChanged
        If dgvImpuestos.CurrentRow IsNot Nothing Then
            ' Tracks the highlighted row so the remove button takes out the item behind it.
            Cls.FacturaImpuesto = CType(dgvImpuestos.CurrentRow.DataBoundItem, factura_impuesto)
        Else
            Cls.FacturaImpuesto = Nothing
        End If
    End Sub

    Private Sub cmsImpuestos_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsImpuestos.Opening
        ' Suppresses the context menu on an empty grid, where there is no row to remove.
        If dgvImpuestos.CurrentRow Is Nothing Then e.Cancel = True
    End Sub

    Private Sub btnQuitar_Click(sender As Object, e As EventArgs) Handles btnQuitar.Click
        Cls.Factura.lst_FacturaImpuesto.Remove(Cls.FacturaImpuesto)
        bgsImpuestos.ResetBindings(False)
        dgvImpuestos_DataBindingComplete(dgvImpuestos, Nothing)
    End Sub

    Private Sub cbxImpuesto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxImpuesto.SelectedIndexChanged
        txtImporte.Focus()
        txtImporte.Select()
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' With an empty list the button does nothing and the dialog stays open.
        If Cls.Factura.lst_FacturaImpuesto.Count > 0 Then
            ' The caller reads the resulting list from Tag.
            Me.Tag = Cls.Factura.lst_FacturaImpuesto
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

End Class
