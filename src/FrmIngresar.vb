' Shows a small modal input dialog whose fields, labels and layout are chosen by the parameters in
' the ClsVarios instance passed to the constructor. The load handler reads the mode in
' parQueMostrar and shows only the text box, combo box and date picker it needs. The key and
' validation handlers use parTipoDato to limit what can be typed and accepted. On Aceptar, the
' entered values are written back into that same instance, which is also placed in Tag, and the
' dialog returns OK.
Imports System.ComponentModel
Imports modCompras.ClsVarios
Imports modEntities
Imports modFunciones.FuncUtiles
Imports modEstilos.ClsEstilo

Public Class FrmIngresar

    ''' <summary>
    ''' Replaced in the constructor by the caller's instance, so the caller reads its sal fields
    ''' here after the dialog closes.
    ''' </summary>
    Private Cls As New ClsVarios

    Public Sub New(clase As ClsVarios)

        'Inicializar componentes
        InitializeComponent()

        Cls = clase

    End Sub

    ''' <summary>
    ''' Runs after the constructor, so every par value the caller set is already in Cls. Modes
    ''' outside 1 to 6 fall through the Select and leave the designer layout unchanged.
    ''' </summary>
    Private Sub FrmIngresar_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Aplico estilo visual
        AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        ' The message label sits at the top left in every mode; each case only places the controls
        ' below it.
        lblMensaje.Location = New Drawing.Point(12, 9)

        Select Case Cls.parQueMostrar

            Case 1  'TexBox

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

                ' String entries get a text box 150 pixels wider than the numeric ones. The
                ' Location assigned below then fixes its left edge at 84.
                If Cls.parTipoDato = "S" Then   'TIPO: STRING
                    txtDato.Width = txtDato.Width + 150
                    txtDato.Left = txtDato.Left - 75
                End If

                lblNombreTxt.Location = New Drawing.Point(25, 72)
                txtDato.Location = New Drawing.Point(84, 68)

            Case 2  'Combo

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
                    ' The list is bound only when given, so a null list leaves the combo empty and
                    ' its validation fails until items exist.
                    If Not Cls.parLst Is Nothing Then .DataSource = Cls.parLst
                    ' A default of -1 means no preselection; 0 and above are applied as
                    ' SelectedValue.
                    If Cls.parCbxDefaultValue > -1 Then .SelectedValue = Cls.parCbxDefaultValue

                End With

                lblNombreCbx.Location = New Drawing.Point(25, 72)
                cbxDato.Location = New Drawing.Point(84, 68)

            Case 3  'ComboTextBox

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

                    ' In this mode the members are set only when a value member is named, so a
                    ' list of plain values can be bound as is.
                    If Cls.parCbxValueMember.Length > 0 Then

                        .ValueMember = Cls.parCbxValueMember
                        .DisplayMember = Cls.parCbxDisplayMember

                    End If

                    If Not Cls.parLst Is Nothing Then .DataSource = Cls.parLst
                    ' Unlike the other combo modes, only positive defaults are preselected here,
                    ' so a default of 0 leaves the combo unselected.
                    If Cls.parCbxDefaultValue > 0 Then .SelectedValue = Cls.parCbxDefaultValue

                End With

                lblNombreTxt.Location = New Drawing.Point(25, 72)
                txtDato.Location = New Drawing.Point(84, 68)
                lblNombreCbx.Location = New Drawing.Point(25, 96)
                cbxDato.Location = New Drawing.Point(84, 92)
                lblNombreDtp.Visible = False
                dtpDato.Visible = False
                lblHs.Visible = False

            Case 4  'DateTimePicker (Solo Fecha y Hora)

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

                lblNombreDtp.Location = New Drawing.Point(25, 87)
                dtpDato.Location = New Drawing.Point(164, 85)
                lblHs.Location = New Drawing.Point(296, 87)

                ' Stops the user from choosing a date earlier than the session's current date and
                ' time.
                dtpDato.MinDate = ClsVariablesSesion.Instancia.FechaHora

            Case 5  'ComboBox y DateTimePicker (Solo Fecha y Hora)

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
                    If Not Cls.parLst Is Nothing Then .DataSource = Cls.parLst
                    If Cls.parCbxDefaultValue > -1 Then .SelectedValue = Cls.parCbxDefaultValue
                End With

                lblNombreCbx.Location = New Drawing.Point(25, 87)
                cbxDato.Location = New Drawing.Point(84, 83)
                lblNombreDtp.Location = New Drawing.Point(25, 112)
                dtpDato.Location = New Drawing.Point(164, 108)
                lblHs.Location = New Drawing.Point(296, 112)
                dtpDato.MinDate = ClsVariablesSesion.Instancia.FechaHora
                txtDato.Visible = False
                lblNombreTxt.Visible = False

            Case 6  'ComboBox, TextBox y DateTimePicker (Solo Fecha y Hora)

                Me.Text = "Ingresar " & Cls.parNombreTxt.Trim & " " & Cls.parNombreCbx.Trim & " " & Cls.parNombreDtp.Trim
                lblMensaje.Text = Cls.parMensaje.Trim
                lblNombreDtp.Visible = True
                dtpDato.Visible = True
                ' Mode 6 sets no positions, so its controls keep where the designer put them.
                dtpDato.MinDate = ClsVariablesSesion.Instancia.FechaHora
                lblNombreDtp.Text = Cls.parNombreDtp.Trim & ":"
                lblHs.Visible = True
                lblNombreCbx.Visible = True
                lblNombreCbx.Text = Cls.parNombreCbx.Trim & ":"
                cbxDato.Visible = True

                With cbxDato
                    .ValueMember = Cls.parCbxValueMember
                    .DisplayMember = Cls.parCbxDisplayMember
                    If Not Cls.parLst Is Nothing Then .DataSource = Cls.parLst
                    If Cls.parCbxDefaultValue > -1 Then .SelectedValue = Cls.parCbxDefaultValue
                End With

                txtDato.Visible = True
                lblNombreTxt.Visible = True
                lblNombreTxt.Text = Cls.parNombreTxt.Trim & ":"
                txtDato.Text = Cls.parDatoDefectoTxt.Trim

        End Select

        ' Called for every mode after the list has been bound.
        cbxAjustaAncho(cbxDato)

    End Sub

    Private Sub txtDato_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDato.KeyPress

        ' "D" passes False as the only-positive flag and "I" passes True; both allow 2 decimals.
        ' The returned character replaces the pressed key, and other types are not filtered.
        Select Case Cls.parTipoDato
            Case "D"c
                '(sender, keyvalue, solo positivo, cantidad de decimales) (true or false)
                e.KeyChar = contDecimal(sender, e.KeyChar, False, 2)
            Case "I"c
                '(sender, keyvalue, solo positivo, cantidad de decimales) (true or false)
                e.KeyChar = contDecimal(sender, e.KeyChar, True, 2)
        End Select

    End Sub

    Private Sub txtDato_Validating(sender As Object, e As CancelEventArgs) Handles txtDato.Validating

        ' Hidden controls are skipped, so modes without a text box are never blocked by this
        ' check.
        If txtDato.Visible = True Then

            If txtDato.Text.Trim.Length = 0 Then

                ErrorProvider1.SetError(txtDato, "Debe indicar el dato")
                ' Cancelling keeps focus on the text box and makes ValidateChildren in
                ' btnAceptar_Click return False.
                e.Cancel = True

            Else

                If Cls.parTipoDato = "I" Or Cls.parTipoDato = "D" Then

                    ' Numeric types also reject zero, so "0" and "0.00" fail just like "abc".
                    ' OrElse keeps CDbl from running on text that is not numeric.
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

        If cbxDato.Visible = True Then

            ' SelectedIndex is -1 when nothing is selected or the list is empty.
            If cbxDato.SelectedIndex = -1 Then

                ErrorProvider1.SetError(cbxDato, "Seleccione un elemento")
                e.Cancel = True

            Else

                ErrorProvider1.SetError(cbxDato, Nothing)

            End If

        End If

    End Sub

    Private Sub FrmIngresar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        ' Closes without setting DialogResult to OK, so the caller treats Escape the same as
        ' Cancelar.
        If e.KeyChar = Chr(Keys.Escape) Then Close()

    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click

        ' ValidateChildren raises the Validating handlers above, so Aceptar does nothing while any
        ' visible field is empty or invalid.
        If ValidateChildren Then

            ' All three outputs are copied in every mode, so the caller should read only the ones
            ' its mode showed.
            Cls.salTxtText = txtDato.Text
            Cls.salCbxSelectedValue = cbxDato.SelectedValue
            Cls.salDtpValue = dtpDato.Value
            ' Keeps only the hour and drops minutes and seconds, so 14:37:52 is stored as 14:00:00
            ' on the same day.
            Cls.salDtpValue = New DateTime(dtpDato.Value.Year, dtpDato.Value.Month, dtpDato.Value.Day, dtpDato.Value.Hour, 0, 0)
            ' Tag holds the same instance the caller passed in, so the caller can read the results
            ' from either one.
            Me.Tag = Cls
            DialogResult = DialogResult.OK
            Close()

        End If

    End Sub

    ''' <summary>
    ''' No result is written back, so the sal fields keep whatever values they had before.
    ''' </summary>
    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click

        Close()

    End Sub

End Class
