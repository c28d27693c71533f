' FrmIngresar: the two constructors that the callers use besides New(ClsVarios). Both fill the
' ClsVarios parameters that Load reads; with them the dialog hands back in Tag the value itself
' (the chosen item, the typed text or number, or the date) instead of the ClsVarios object.
Imports modEntities

Partial Public Class FrmIngresar

    Private devolverValor As Boolean
    Private valorDefecto As String = ""
    Private limite As Decimal
    Private soloPositivo As Boolean

    ''' <summary>A list to choose from (combo). An empty valueMember selects the default by its text.</summary>
    Public Sub New(mensaje As String, titulo As String, lista As IList, valueMember As String, displayMember As String, defecto As String)
        InitializeComponent()
        devolverValor = True
        valorDefecto = defecto
        With Cls
            .parQueMostrar = 2
            .parMensaje = mensaje
            .parNombreCbx = titulo
            .parLst = lista
            .parCbxValueMember = valueMember
            .parCbxDisplayMember = displayMember
            .parCbxDefaultValue = If(valueMember <> "" AndAlso IsNumeric(defecto), CInt(Val(defecto)), -1)
        End With
    End Sub

    ''' <summary>
    ''' One value typed in: tipoDato "F" is a date; "D"/"I" a number, which must not exceed
    ''' limiteValor when it is above 0; anything else text, at most limiteValor characters when it
    ''' is above 0. When obligatorio is False the text may stay empty.
    ''' </summary>
    Public Sub New(mensaje As String, titulo As String, defecto As String, tipoDato As Char, limiteValor As Decimal, obligatorio As Boolean, positivo As Boolean)
        InitializeComponent()
        devolverValor = True
        valorDefecto = defecto
        limite = limiteValor
        soloPositivo = positivo
        With Cls
            .parMensaje = mensaje
            .parTipoDato = tipoDato
            If tipoDato = "F"c Then
                .parQueMostrar = 4
                .parNombreDtp = titulo
            Else
                .parQueMostrar = 1
                .parNombreTxt = titulo
                .parDatoDefectoTxt = If(defecto, "")
            End If
        End With
        If tipoDato <> "D"c AndAlso tipoDato <> "I"c AndAlso tipoDato <> "F"c AndAlso limiteValor > 0 Then txtDato.MaxLength = CInt(limiteValor)
        txtDato.CausesValidation = obligatorio
    End Sub

    Private Sub FrmIngresar_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not devolverValor Then Return
        If Cls.parQueMostrar = 2 AndAlso Cls.parCbxValueMember = "" AndAlso valorDefecto <> "" Then
            For i = 0 To cbxDato.Items.Count - 1
                If CStr(cbxDato.GetItemText(cbxDato.Items(i))) = valorDefecto OrElse (IsNumeric(valorDefecto) AndAlso IsNumeric(cbxDato.GetItemText(cbxDato.Items(i))) AndAlso CDec(cbxDato.GetItemText(cbxDato.Items(i))) = CDec(valorDefecto)) Then
                    cbxDato.SelectedIndex = i
                    Exit For
                End If
            Next
        ElseIf Cls.parQueMostrar = 4 AndAlso IsDate(valorDefecto) AndAlso CDate(valorDefecto) >= dtpDato.MinDate Then
            dtpDato.Value = CDate(valorDefecto)
        End If
    End Sub

    ''' <summary>On OK the value replaces the ClsVarios in Tag; a number out of its limits keeps the dialog open.</summary>
    Private Sub FrmIngresar_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not devolverValor OrElse DialogResult <> DialogResult.OK Then Return
        Select Case Cls.parQueMostrar
            Case 2
                Tag = cbxDato.SelectedItem
            Case 4
                Tag = dtpDato.Value
            Case Else
                If (Cls.parTipoDato = "D"c OrElse Cls.parTipoDato = "I"c) AndAlso IsNumeric(txtDato.Text) Then
                    Dim valor = CDec(txtDato.Text)
                    If (soloPositivo AndAlso valor < 0) OrElse (limite > 0 AndAlso valor > limite) Then
                        ErrorProvider1.SetError(txtDato, If(valor < 0, "El importe debe ser positivo", "El importe no puede superar " & limite.ToString("N2")))
                        DialogResult = DialogResult.None
                        e.Cancel = True
                        Return
                    End If
                End If
                Tag = txtDato.Text
        End Select
    End Sub

End Class
