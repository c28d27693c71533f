''' <summary>
''' Asks for the login and password of a user who holds the authorisation <c>permiso</c> (a
''' supervisor), so that the session's user may go on with the action. Ends with OK only when the
''' credentials are right and that user is authorised; the authorising user is then in Tag and the
''' authorisation is written to the access log.
''' </summary>
Public Class FrmAutorizar
    Inherits Form

    ''' <summary>
    ''' Supplies the connection for the credential query and for loading the authorising user. It
    ''' falls back to the shared session when the caller passes Nothing.
    ''' </summary>
    Private ReadOnly _sesion As ClsVariablesSesion
    ''' <summary>
    ''' Checked against the user who types the credentials, not the session's user.
    ''' </summary>
    Private ReadOnly _permiso As String
    Private ReadOnly _descripcion As String
    Private ReadOnly txtLogin As New TextBox With {.Width = 200}
    Private ReadOnly txtClave As New TextBox With {.Width = 200, .UseSystemPasswordChar = True}
    Private ReadOnly lblMensaje As New Label With {.AutoSize = True, .ForeColor = Color.DarkRed}

    Public Sub New(sesion As ClsVariablesSesion, permiso As String, descripcion As String)
        _sesion = If(sesion, ClsVariablesSesion.Instancia)
        _permiso = permiso
        _descripcion = descripcion
        Name = "FrmAutorizar"
        Text = "Autorización requerida"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 190)
        ' Layout: row 0 holds the prompt across both columns, rows 1 and 2 hold login and
        ' password, and row 3 holds lblMensaje across both columns.
        Dim tabla As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(10)}
        tabla.Controls.Add(New Label With {.Text = "Se requiere autorización para: " & permiso, .AutoSize = True, .MaximumSize = New Size(330, 0)}, 0, 0)
        ' The prompt label is not kept in a variable, so it is fetched back from cell (0, 0) to
        ' span it.
        tabla.SetColumnSpan(tabla.GetControlFromPosition(0, 0), 2)
        tabla.Controls.Add(New Label With {.Text = "Usuario:", .AutoSize = True}, 0, 1)
        tabla.Controls.Add(txtLogin, 1, 1)
        tabla.Controls.Add(New Label With {.Text = "Clave:", .AutoSize = True}, 0, 2)
        tabla.Controls.Add(txtClave, 1, 2)
        tabla.Controls.Add(lblMensaje, 0, 3)
        tabla.SetColumnSpan(lblMensaje, 2)
        ' With right-to-left flow, Cancelar (added first) sits at the right edge and Aceptar to
        ' its left.
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        ' Cancelar closes through its DialogResult. Aceptar has none, so the form stays open until
        ' Aceptar sets OK.
        Dim btnCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
        Dim btnAceptar As New Button With {.Text = "Aceptar"}
        pnl.Controls.AddRange(New Control() {btnCancelar, btnAceptar})
        Controls.Add(tabla)
        Controls.Add(pnl)
        AcceptButton = btnAceptar
        CancelButton = btnCancelar
        AddHandler btnAceptar.Click, AddressOf Aceptar
    End Sub

    ''' <summary>
    ''' Three checks in order. Each failure writes lblMensaje and returns, leaving the dialog open
    ''' for another try.
    ''' </summary>
    Private Sub Aceptar(sender As Object, e As EventArgs)
        lblMensaje.Text = ""
        ' The login is trimmed, but the password is compared exactly as typed.
        Dim id = EntidadBase.Escalar("SELECT id FROM usuario WHERE login = @l AND clave = @c", _sesion.getConn(), Nothing,
                                     "@l", txtLogin.Text.Trim(), "@c", txtClave.Text)
        ' No matching row yields Nothing and a NULL id yields DBNull; both count as wrong
        ' credentials. The password is selected so it can be retyped at once.
        If id Is Nothing OrElse IsDBNull(id) Then
            lblMensaje.Text = "Usuario o clave incorrectos."
            txtClave.SelectAll()
            txtClave.Focus()
            Return
        End If
        If Not usuario_autorizado.EstaAutorizado(_permiso, _descripcion, CInt(id)) Then
            lblMensaje.Text = "El usuario no está autorizado para esta acción."
            Return
        End If
        ' Callers read Tag after OK to know who authorised.
        Dim autorizante As New usuario
        autorizante.FillByUsuario(CInt(id), _sesion.getConn())
        Tag = autorizante
        ' The log is written before DialogResult is set, so if logging throws, the dialog does not
        ' end with OK.
        Call New log_acceso().LoguearFormularioAutorizacionParametro("AUTORIZACION", _permiso, autorizante.login)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
