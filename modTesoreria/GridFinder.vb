''' <summary>
''' A search box for a grid: the text typed is looked for in the visible cells of Grilla, from the
''' row after the current one onwards (wrapping to the top); the first row that contains it becomes
''' the current, selected row.
''' </summary>
Public Class GridFinder
    Inherits UserControl

    Private WithEvents txtBuscar As New TextBox
    Private WithEvents btnBuscar As New Button
    Private ReadOnly lblEstado As New Label

    ''' <summary>The grid searched.</summary>
    Public Property Grilla As DataGridView

    Public Sub New()
        Dim lbl As New Label With {.Text = "Buscar:", .AutoSize = True, .Location = New Point(3, 8)}
        txtBuscar.Location = New Point(55, 4)
        txtBuscar.Width = 180
        txtBuscar.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        btnBuscar.Text = ">>"
        btnBuscar.Width = 36
        btnBuscar.Location = New Point(240, 3)
        btnBuscar.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblEstado.AutoSize = True
        lblEstado.Location = New Point(55, 30)
        Controls.AddRange({lbl, txtBuscar, btnBuscar, lblEstado})
        Size = New Size(280, 50)
    End Sub

    Private Sub txtBuscar_KeyDown(sender As Object, e As KeyEventArgs) Handles txtBuscar.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            BuscarSiguiente()
        End If
    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        BuscarSiguiente()
    End Sub

    ''' <summary>Moves to the next row that contains the text; True when one was found.</summary>
    Public Function BuscarSiguiente() As Boolean
        lblEstado.Text = ""
        If Grilla Is Nothing OrElse Grilla.Rows.Count = 0 OrElse txtBuscar.Text.Trim = "" Then Return False
        Dim texto = txtBuscar.Text.Trim.ToUpper
        Dim n = Grilla.Rows.Count
        Dim inicio = If(Grilla.CurrentRow Is Nothing, 0, Grilla.CurrentRow.Index + 1)
        For k = 0 To n - 1
            Dim fila = Grilla.Rows((inicio + k) Mod n)
            If Not fila.Visible Then Continue For
            For Each celda As DataGridViewCell In fila.Cells
                If Not celda.Visible Then Continue For
                Dim v = celda.FormattedValue
                If v IsNot Nothing AndAlso CStr(v).ToUpper.Contains(texto) Then
                    Grilla.ClearSelection()
                    Grilla.CurrentCell = celda
                    fila.Selected = True
                    Return True
                End If
            Next
        Next
        lblEstado.Text = "No se encontró """ & txtBuscar.Text & """"
        Return False
    End Function

End Class
