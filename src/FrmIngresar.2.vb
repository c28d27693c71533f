' Builds a reusable input dialog whose visible fields are chosen by the ClsVarios instance passed
' to the constructor. The same instance carries the input settings (the par* members) and receives
' the results (the sal* members). On load, parQueMostrar picks the mode: 1 text box, 2 combo, 3
' text and combo, 4 date, 5 combo and date, 6 all three. Validating handlers check only the
' visible controls, so ValidateChildren in the accept button enforces just the active mode. On
' success the object is stored in Tag and the dialog closes with DialogResult.OK.
Imports System.ComponentModel
Imports modFunciones.FuncUtiles
Imports modEstilos.ClsEstilo
Imports modEntities.ClsVariablesSesion
Public Class FrmIngresar
    ''' <summary>
    ''' Replaced by the caller's instance in the constructor, so the caller sees the sal* values
    ''' written here on the same object it passed in.
    ''' </summary>
    Private Cls As New ClsVarios
    Public Sub New(clase As ClsVarios)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls = clase
    End Sub

    Private Sub FrmIngresar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AplicarEstilo(Me, Instancia)
        lblMensaje.Location = New Point(12, 9)

        ' Any value outside 1 to 6 matches no branch, so the controls keep their designer
        ' visibility and text.
        Select Case Cls.parQueMostrar
            Case 1
                Me.Text = "Ingresar " & Cls.parNombreTxt.Trim
                lblMensaje.Text = Cls.parMensaje.Trim
                lblNombreTxt.Text = Cls.parNombreTxt.Trim & ":"
                lblNombreTxt.Visible = True
                txtDato.Visible = True
                txtDato.Text = Cls.parDatoDefectoTxt.Trim
                lblNombreCbx.Visible = False
                cbxDato.Visible = False
                lblNombreDtp.Visible = False
                dtpDato.Visible = False
                lblHs.Visible = False
                ' For type "S" the text box is widened by 150 pixels. The numeric types "I" and
                ' "D" keep the designer width.
                If Cls.parTipoDato = "S" Then
                    With txtDato
                        .Width += 150
                        .Left -= 75
                    End With
                End If
                lblNombreTxt.Location = New Point(25, 72)
                txtDato.Location = New Point(84, 68)

            Case 2
                Me.Text = "Ingresar " & Cls.parNombreCbx.Trim
                lblMensaje.Text = Cls.parMensaje.Trim
                cbxDato.Visible = True
                lblNombreCbx.Visible = True
                lblNombreCbx.Text = Cls.parNombreCbx.Trim & ":"
                txtDato.Visible = False
                lblNombreTxt.Visible = False
                lblNombreDtp.Visible = False
                dtpDato.Visible = False
                lblHs.Visible = False
                With cbxDato
                    .ValueMember = Cls.parCbxValueMember
                    .DisplayMember = Cls.parCbxDisplayMember
                    ' The display and value members are assigned before DataSource is bound. A
                    ' null list leaves the combo unbound.
                    If Cls.parLst IsNot Nothing Then .DataSource = Cls.parLst
                    ' A default of -1 or lower means no preset selection, while 0 or higher is
                    ' applied as the SelectedValue.
                    If Cls.parCbxDefaultValue > -1 Then .SelectedValue = Cls.parCbxDefaultValue
                End With
                lblNombreCbx.Location = New Point(25, 72)
                cbxDato.Location = New Point(84, 68)
            Case 3
                Me.Text = "Ingresar " & Cls.parNombreTxt & " " & Cls.parNombreCbx.Trim
                lblMensaje.Text = Cls.parMensaje.Trim
                cbxDato.Visible = True
                lblNombreCbx.Visible = True
                txtDato.Visible = True
                txtDato.Text = Cls.parDatoDefectoTxt.Trim
                lblNombreTxt.Visible = True
                lblNombreCbx.Text = Cls.parNombreCbx.Trim & ":"
                lblNombreTxt.Text = Cls.parNombreTxt.Trim & ":"
                With cbxDato
                    ' This mode sets the display and value members only when a value member name
                    ' is given. Otherwise the combo shows the list items as they are.
                    If Cls.parCbxValueMember.Length > 0 Then
                        .ValueMember = Cls.parCbxValueMember
                        .DisplayMember = Cls.parCbxDisplayMember
                    End If
                    If Cls.parLst IsNot Nothing Then .DataSource = Cls.parLst
                    ' Unlike modes 2, 5 and 6, a default of 0 is not applied here. Only values
                    ' above zero preselect an item.
                    If Cls.parCbxDefaultValue > 0 Then .SelectedValue = Cls.parCbxDefaultValue
                End With
                lblNombreTxt.Location = New Point(25, 72)
                txtDato.Location = New Point(84, 68)
                lblNombreCbx.Location = New Point(25, 96)
                cbxDato.Location = New Point(84, 92)
                lblNombreDtp.Visible = False
                dtpDato.Visible = False
                lblHs.Visible = False

            Case 4
                Me.Text = "Ingresar " & Cls.parNombreDtp.Trim
                lblMensaje.Text = Cls.parMensaje.Trim
                lblNombreDtp.Text = Cls.parNombreDtp.Trim & ":"
                lblNombreDtp.Visible = True
                dtpDato.Visible = True
                lblHs.Visible = True
                txtDato.Visible = False
                lblNombreTxt.Visible = False
                lblNombreCbx.Visible = False
                cbxDato.Visible = False
                lblNombreDtp.Location = New Point(25, 87)
                dtpDato.Location = New Point(164, 85)
                lblHs.Location = New Point(296, 87)
                ' Sets the earliest date the picker accepts from Instancia.FechaHora.
                dtpDato.MinDate = Instancia.FechaHora
            Case 5
                Me.Text = "Ingresar " & Cls.parNombreCbx.Trim & " " & Cls.parNombreDtp.Trim
                lblMensaje.Text = Cls.parMensaje.Trim
                lblNombreDtp.Visible = True
                dtpDato.Visible = True
                lblNombreDtp.Text = Cls.parNombreDtp.Trim & ":"
                lblHs.Visible = True
                lblNombreCbx.Visible = True
                lblNombreCbx.Text = Cls.parNombreCbx.Trim & ":"
                cbxDato.Visible = True
                With cbxDato
                    .ValueMember = Cls.parCbxValueMember
                    .DisplayMember = Cls.parCbxDisplayMember
                    If Cls.parLst IsNot Nothing Then .DataSource = Cls.parLst
                    If Cls.parCbxDefaultValue > -1 Then .SelectedValue = Cls.parCbxDefaultValue
                End With
                lblNombreCbx.Location = New System.Drawing.Point(25, 87)
                cbxDato.Location = New System.Drawing.Point(84, 83)
                lblNombreDtp.Location = New System.Drawing.Point(25, 112)
                dtpDato.Location = New System.Drawing.Point(164, 108)
                lblHs.Location = New System.Drawing.Point(296, 112)
                dtpDato.MinDate = Instancia.FechaHora
                txtDato.Visible = False
                lblNombreTxt.Visible = False
            ' This mode sets no control positions, so all three fields stay where the designer
            ' placed them.
            Case 6
                Me.Text = "Ingresar " & Cls.parNombreTxt.Trim & " " & Cls.parNombreCbx.Trim & " " & Cls.parNombreDtp.Trim
                lblMensaje.Text = Cls.parMensaje.Trim
                lblNombreDtp.Visible = True
                dtpDato.Visible = True
                dtpDato.MinDate = Instancia.FechaHora
                lblNombreDtp.Text = Cls.parNombreDtp.Trim & ":"
                lblHs.Visible = True
                lblNombreCbx.Visible = True
                lblNombreCbx.Text = Cls.parNombreCbx.Trim & ":"
                cbxDato.Visible = True
                With cbxDato
                    .ValueMember = Cls.parCbxValueMember
                    .DisplayMember = Cls.parCbxDisplayMember
                    If Cls.parLst IsNot Nothing Then .DataSource = Cls.parLst
                    If Cls.parCbxDefaultValue > -1 Then .SelectedValue = Cls.parCbxDefaultValue
                End With
                txtDato.Visible = True
                lblNombreTxt.Visible = True
                lblNombreTxt.Text = Cls.parNombreTxt.Trim & ":"
                txtDato.Text = Cls.parDatoDefectoTxt.Trim
        End Select
        ' Runs for every mode after any DataSource binding, even when the combo is hidden.
        cbxAjustaAncho(cbxDato)
    End Sub
    Private Sub txtDato_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDato.KeyPress
        ' Only the types "I" and "D" filter keystrokes. Each keystroke goes through contDecimal
        ' with the text box, the typed char, a flag (True for "I", False for "D") and 2. Other
        ' types accept any key.
        Select Case Cls.parTipoDato
            Case "I"
                e.KeyChar = contDecimal(sender, e.KeyChar, True, 2)
            Case "D"
                e.KeyChar = contDecimal(sender, e.KeyChar, False, 2)
        End Select
    End Sub

    Private Sub txtDato_Validating(sender As Object, e As CancelEventArgs) Handles txtDato.Validating
        ' Hidden text boxes are skipped, so modes 2, 4 and 5 pass validation regardless of their
        ' content.
        If txtDato.Visible Then
            If txtDato.Text.Trim.Length = 0 Then
                ErrorProvider1.SetError(txtDato, "Debe indicar el dato")
                e.Cancel = True
            Else
                If Cls.parTipoDato = "I" Or Cls.parTipoDato = "D" Then
                    ' For numeric types, zero is rejected as well as non-numbers. For example, "0"
                    ' and "abc" fail, while "2.5" passes. Cancelling keeps focus on the box and
                    ' blocks ValidateChildren.
                    If Not IsNumeric(txtDato.Text) OrElse CDbl(txtDato.Text) = 0 Then
                        ErrorProvider1.SetError(txtDato, "Debe indicar el dato")
                        e.Cancel = True
                    Else
                        ErrorProvider1.SetError(txtDato, Nothing)
                    End If
                Else
                    ErrorProvider1.SetError(txtDato, Nothing)
                End If
            End If
        End If
    End Sub

    Private Sub cbx_Validating(sender As Object, e As CancelEventArgs) Handles cbxDato.Validating
        If cbxDato.Visible Then
            ' A visible combo with no selection fails, for example when it is unbound or no
            ' default was applied.
            If cbxDato.SelectedIndex = -1 Then
                ErrorProvider1.SetError(cbxDato, "Seleccione un elemento")
                e.Cancel = True
            Else
                ErrorProvider1.SetError(cbxDato, Nothing)
            End If
        End If
    End Sub

    Private Sub FrmIngresar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Escape is compared as char 27. Closing this way leaves DialogResult unset, so the caller
        ' does not get OK.
        If e.KeyChar = Chr(Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' ValidateChildren raises the Validating handlers above and returns False if any of them
        ' cancelled.
        If Me.ValidateChildren() Then
            ' All three outputs are copied whatever the mode, so the caller must read only those
            ' that match parQueMostrar.
            Cls.salTxtText = txtDato.Text
            Cls.salCbxSelectedValue = CStr(cbxDato.SelectedValue)
            Cls.salDtpValue = dtpDato.Value
            ' Truncates the picked time to the whole hour, so 14:37:20 on a given day is stored as
            ' 14:00:00 on that day.
            Cls.salDtpValue = New Date(dtpDato.Value.Year, dtpDato.Value.Month, dtpDato.Value.Day, dtpDato.Value.Hour, 0, 0)
            ' Exposes the same ClsVarios instance through Tag, letting callers read the results
            ' from the form too.
            Me.Tag = Cls
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        ' Closes without writing any sal* values or setting DialogResult.
        Me.Close()
    End Sub

End Class
