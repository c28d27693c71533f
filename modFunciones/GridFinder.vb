''' <summary>
''' A small search bar for a DataGridView: the typed text is looked up in the visible cells of the
''' grid (ignoring case and accents) and the next matching row becomes current. Enter or
''' "Siguiente" moves to the next match. With Timer(ms) the bar hides itself after that time
''' without use; the screens show it again (F4).
''' </summary>
Public Class GridFinder
    Inherits UserControl

    Private ReadOnly _lbl As New Label With {.Text = "Buscar:", .AutoSize = True}
    Private ReadOnly _txt As New TextBox
    Private ReadOnly _btnSiguiente As New Button With {.Text = "Siguiente"}
    Private ReadOnly _btnCerrar As New Button With {.Text = "X"}
    Private ReadOnly _lblEstado As New Label With {.AutoSize = True}
    Private ReadOnly _timer As New Windows.Forms.Timer

    Private _intervalo As Integer

    Public Property Grilla As DataGridView

    Public Sub New()
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = True}
        _txt.Width = 140
        _btnSiguiente.AutoSize = True
        _btnCerrar.Width = 24
        pnl.Controls.AddRange(New Control() {_lbl, _txt, _btnSiguiente, _btnCerrar, _lblEstado})
        Controls.Add(pnl)
        AddHandler _txt.TextChanged, Sub() Buscar(False)
        AddHandler _txt.KeyDown, AddressOf Txt_KeyDown
        AddHandler _btnSiguiente.Click, Sub() Buscar(True)
        AddHandler _btnCerrar.Click, Sub() Visible = False
        AddHandler _timer.Tick, Sub()
                                    _timer.Stop()
                                    Visible = False
                                End Sub
    End Sub

    ''' <summary>Hides the bar after <paramref name="milisegundos"/> without typing; 0 keeps it.</summary>
    Public Sub Timer(milisegundos As Integer)
        _intervalo = milisegundos
        If milisegundos > 0 Then _timer.Interval = milisegundos
        ReiniciarTimer()
    End Sub

    Private Sub ReiniciarTimer()
        _timer.Stop()
        If _intervalo > 0 AndAlso Visible Then _timer.Start()
    End Sub

    ''' <summary>
    ''' Mono hands the bar the focus and then may fail activating its box ("Cannot activate
    ''' invisible or disabled control", e.g. when a message box closes during its form's Load),
    ''' which would end the form: such a focus is left as it is.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_SETFOCUS As Integer = &H7
        If m.Msg <> WM_SETFOCUS Then
            MyBase.WndProc(m)
            Return
        End If
        Try
            MyBase.WndProc(m)
        Catch ex As ArgumentException
        End Try
    End Sub

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then
            _txt.Focus()
            _txt.SelectAll()
            ReiniciarTimer()
        Else
            _timer.Stop()
        End If
    End Sub

    Private Sub Txt_KeyDown(sender As Object, e As KeyEventArgs)
        ReiniciarTimer()
        If e.KeyCode = Keys.Enter Then
            Buscar(True)
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Escape Then
            Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Finds the text from the current row (or from the next one when <paramref name="siguiente"/>),
    ''' going round to the top, and makes the first row found current.
    ''' </summary>
    Private Sub Buscar(siguiente As Boolean)
        ReiniciarTimer()
        _lblEstado.Text = ""
        If Grilla Is Nothing OrElse _txt.Text.Trim = "" OrElse Grilla.Rows.Count = 0 Then Return
        Dim buscado As String = FuncUtiles.Sin_Acentos(_txt.Text.Trim).ToLower()
        Dim total As Integer = Grilla.Rows.Count
        Dim desde As Integer = If(Grilla.CurrentRow Is Nothing, 0, Grilla.CurrentRow.Index + If(siguiente, 1, 0))
        For k As Integer = 0 To total - 1
            Dim fila = Grilla.Rows((desde + k) Mod total)
            If fila.IsNewRow OrElse Not fila.Visible Then Continue For
            For Each celda As DataGridViewCell In fila.Cells
                If Not celda.Visible Then Continue For
                Dim v = celda.FormattedValue
                If v IsNot Nothing AndAlso FuncUtiles.Sin_Acentos(v.ToString()).ToLower().Contains(buscado) Then
                    Grilla.CurrentCell = celda
                    Grilla.ClearSelection()
                    fila.Selected = True
                    Return
                End If
            Next
        Next
        _lblEstado.Text = "Sin resultados"
    End Sub
End Class
