''' <summary>
''' What the session's user may do: the named authorisations (usuario_autorizado) and the screens
''' his role may open (a rol_restriccion row of the form's name restricts it: seccion "" for the
''' whole screen, or the screen's title for that variant of it).
''' </summary>
Public Class ClsPermisos

    ''' <summary>
    ''' Whether <paramref name="usuario"/> holds the authorisation <paramref name="permiso"/> (created,
    ''' with <paramref name="descripcion"/>, the first time it is asked for). When he does not and
    ''' <paramref name="mostrarMensaje"/>, he is told so (with <paramref name="mensaje"/> when given).
    ''' </summary>
    Public Shared Function EstaAutorizadoPara(usuario As usuario, permiso As String, Optional mostrarMensaje As Boolean = False,
                                              Optional mensaje As String = "", Optional descripcion As String = "") As Boolean
        Dim usuarioId As Integer = If(usuario Is Nothing, 0, usuario.id)
        Dim autorizado As Boolean = usuario_autorizado.EstaAutorizado(permiso, descripcion, usuarioId)
        If Not autorizado AndAlso mostrarMensaje Then
            MessageBox.Show(If(String.IsNullOrEmpty(mensaje), "No está autorizado para: " & permiso, mensaje),
                            "Permisos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return autorizado
    End Function

    ''' <summary>Whether the role of the session's user may open the screen <paramref name="frm"/>.</summary>
    Public Shared Function getPermisoForm(frm As Form) As Boolean
        If frm Is Nothing Then Return False
        Return Not (rol_restriccion.SeccionRestringida(frm.Name, "") OrElse
                    (Not String.IsNullOrEmpty(frm.Text) AndAlso rol_restriccion.SeccionRestringida(frm.Name, frm.Text)))
    End Function

    ''' <summary>
    ''' The screen ready to be shown, when the user may open it: as a dialog when
    ''' <paramref name="esDialogo"/>, otherwise as a child of the main MDI window (when there is one).
    ''' When he may not, he is told so and gets an empty window that closes at once with Cancel,
    ''' so the caller's Show / ShowDialog does nothing.
    ''' </summary>
    Public Shared Function loadForm(frm As Form, esDialogo As Boolean) As Form
        If Not getPermisoForm(frm) Then
            MessageBox.Show("No tiene permiso para abrir la pantalla " & If(String.IsNullOrEmpty(frm?.Text), frm?.Name, frm.Text) & ".",
                            "Permisos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            If frm IsNot Nothing Then frm.Dispose()
            Return New FrmSinPermiso()
        End If
        If Not esDialogo Then
            Dim principal As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.IsMdiContainer)
            If principal IsNot Nothing Then frm.MdiParent = principal
        End If
        Return frm
    End Function

    ''' <summary>The screen ready to be shown as a child of the main MDI window (see loadForm).</summary>
    Public Shared Function loadMForm(frm As Form) As Form
        Return loadForm(frm, False)
    End Function

    ''' <summary>What loadForm hands back when the screen may not be opened: closes at once with Cancel.</summary>
    Private Class FrmSinPermiso
        Inherits Form

        Public Sub New()
            ShowInTaskbar = False
            Opacity = 0
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            DialogResult = DialogResult.Cancel
            BeginInvoke(New Action(AddressOf Close))
        End Sub
    End Class

End Class
