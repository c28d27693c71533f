' Dialog for editing one extra line of an invoice, made of a currency and an amount. The
' constructor stores the invoice and the extra in a ClsFacturas holder. Load fills the currency
' list and any existing values. Accept validates the fields, writes them back to the extra, and
' returns it through Tag with DialogResult OK.
Imports System.ComponentModel
Imports modEntities
Imports modFunciones

Public Class FrmFacturaExtra
	Private Cls As New ClsFacturas

	Public Sub New(factura As factura, Optional facturaExtra As factura_extra = Nothing)
		InitializeComponent()
		Cls.Factura = factura
		Cls.FacturaExtra = facturaExtra
	End Sub

	Private Sub FrmFacturaExtra_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		With cbxMoneda
			.ValueMember = "id"
			.DisplayMember = "nombre"
			' A currency is offered only if no extra row whose EstadoFila is not "D" already uses
			' it, or if it is the currency of the extra being edited.
			.DataSource = (From m As material In ClsEnumerados.Instancia.lstMaterial
						   Where Not Cls.Factura.lst_FacturaExtra.Exists(Function(x) x.EstadoFila <> "D" And x.moneda_id = m.moneda_id) OrElse Cls.FacturaExtra.moneda_id = m.moneda_id
						   Select m.Moneda).ToList
		End With
		With Cls.FacturaExtra
			If .moneda_id > 0 Then
				txtImporte.Text = .importe
				Try
					' If setting the stored currency throws, the first entry is selected instead.
					cbxMoneda.SelectedValue = .moneda_id
				Catch ex As Exception
					cbxMoneda.SelectedIndex = 0
				End Try
			End If
		End With
		cbxMoneda.Select()

	End Sub

	Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporte.KeyPress
		e.KeyChar = contDecimal(txtImporte, e.KeyChar, False, 2)
	End Sub
	Private Sub txtImporte_Validating(sender As Object, e As CancelEventArgs) Handles txtImporte.Validating
		If Not IsNumeric(txtImporte.Text) Then
			txtImporte.Text = "0"
		End If
		' A zero amount is rejected only when the stored amount is also zero; cancelling keeps
		' focus in the box.
		If CDec(txtImporte.Text) = 0 Then
			If Cls.FacturaExtra.importe = 0 Then
				ErrorProvider1.SetError(txtImporte, "Indique el importe")
				e.Cancel = True
			End If
		Else
			ErrorProvider1.SetError(txtImporte, Nothing)
		End If
	End Sub

	Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
		If ValidateChildren() Then
			With Cls.FacturaExtra
				.moneda_id = cbxMoneda.SelectedValue
				.Moneda = cbxMoneda.SelectedItem
				' Text that is not numeric is stored as 0.
				.importe = IIf(IsNumeric(txtImporte.Text), txtImporte.Text, 0)
			End With
			Tag = Cls.FacturaExtra
			DialogResult = DialogResult.OK
			Close()
		End If
	End Sub

	Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
		Close()
	End Sub

	Private Sub FrmFacturaExtra_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
		If e.KeyChar = ChrW(Keys.Enter) Then
			' Enter accepts and Escape cancels; Nothing is passed because neither handler reads
			' its arguments.
			btnAceptar_Click(Nothing, Nothing)
		ElseIf e.KeyChar = ChrW(Keys.Escape) Then
			btnCancelar_Click(Nothing, Nothing)
		End If
	End Sub
End Class
