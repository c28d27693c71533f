' FrmMotivoNC: the reason of a credit note for one invoice line; Tag hands back the text typed.
Public Class FrmMotivoNC

    Private descripcionLinea As String

    Public Sub New(descripcion As String)
        InitializeComponent()
        descripcionLinea = descripcion
    End Sub

    Private Sub FrmMotivoNC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblLinea.Text = "Línea: " & descripcionLinea
        AcceptButton = Nothing
        txtMotivo.Select()
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ErrorProvider1.SetError(txtMotivo, Nothing)
        If txtMotivo.Text.Trim = "" Then
            ErrorProvider1.SetError(txtMotivo, "Indique el motivo")
            Return
        End If
        Tag = txtMotivo.Text.Trim
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
