' STAND-IN: the label printer of the host system (FrmEtiquetas) is not part of modCompras. This
' plain form shows the labels it is handed (kind, code, description, price) and lets the caller
' go on; it prints nothing.
Imports modEntities
Imports modEstilos

Public Class FrmEtiquetas
    Inherits System.Windows.Forms.Form

    Public Class Etiqueta
        Public Property codigo As String = ""
        Public Property descripcion As String = ""
        Public Property precio As Decimal
    End Class

    Public Sub CargarEtiquetas(tipo As String, etiquetas As List(Of Etiqueta))
        lblTitulo.Text = "Etiquetas: " & tipo & " (" & etiquetas.Count & ")"
        dgvEtiquetas.DataSource = etiquetas
    End Sub

    Private Sub FrmEtiquetas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

End Class
