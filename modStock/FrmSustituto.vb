' Stand-in: base of the stand-in screens of other modules (modStock, modTesoreria) that modCompras
' only opens (the real screens belong to those modules, which are not part of this project). It shows what the screen was
' handed and lets the caller go on: Aceptar returns OK (and, in a picker, the chosen row in Tag),
' Cancelar returns Cancel.
Public Class FrmSustituto
    Inherits Form

    Protected ReadOnly lblTitulo As New Label
    Protected ReadOnly txtDatos As New TextBox
    Protected ReadOnly dgvFilas As New DataGridView
    Protected ReadOnly btnAceptar As New Button
    Protected ReadOnly btnCancelar As New Button
    ''' <summary>A picker returns the selected rows' items in Tag: one item, or a list when it allows several.</summary>
    Protected esSelector As Boolean
    Protected seleccionMultiple As Boolean

    Public Sub New()
        Dim pnlBotones As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        btnAceptar.Text = "Aceptar"
        btnCancelar.Text = "Cancelar"
        pnlBotones.Controls.Add(btnCancelar)
        pnlBotones.Controls.Add(btnAceptar)
        lblTitulo.Dock = DockStyle.Top
        lblTitulo.Height = 40
        lblTitulo.Text = "Pantalla del módulo " & Me.GetType.Assembly.GetName.Name & " no incluida en este proyecto (sustituto)."
        txtDatos.Multiline = True
        txtDatos.ReadOnly = True
        txtDatos.ScrollBars = ScrollBars.Vertical
        txtDatos.Dock = DockStyle.Top
        txtDatos.Height = 110
        dgvFilas.Dock = DockStyle.Fill
        dgvFilas.ReadOnly = True
        dgvFilas.AllowUserToAddRows = False
        dgvFilas.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Controls.Add(dgvFilas)
        Controls.Add(txtDatos)
        Controls.Add(lblTitulo)
        Controls.Add(pnlBotones)
        AcceptButton = btnAceptar
        CancelButton = btnCancelar
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(760, 480)
        AddHandler btnAceptar.Click, AddressOf Aceptar
        AddHandler btnCancelar.Click, Sub() DialogResult = DialogResult.Cancel
        AddHandler dgvFilas.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then Aceptar(Nothing, Nothing)
    End Sub

    ''' <summary>Lists, one per line, what the screen was handed: "name: value".</summary>
    Protected Sub MostrarDatos(titulo As String, ParamArray nombreValor() As Object)
        Text = titulo
        Dim lineas As New List(Of String)
        For i = 0 To nombreValor.Length - 2 Step 2
            lineas.Add(CStr(nombreValor(i)) & ": " & Describir(nombreValor(i + 1)))
        Next
        txtDatos.Text = String.Join(Environment.NewLine, lineas)
    End Sub

    Private Shared Function Describir(v As Object) As String
        If v Is Nothing Then Return "(nada)"
        If TypeOf v Is String OrElse v.GetType.IsValueType Then Return CStr(v)
        If TypeOf v Is System.Collections.ICollection Then Return CType(v, System.Collections.ICollection).Count & " elemento(s)"
        Dim partes As New List(Of String)
        For Each n In {"id", "razon_social", "nombre", "descripcion", "num_remito", "nro_orden", "cod_bar"}
            Dim p = v.GetType.GetProperty(n)
            If p IsNot Nothing AndAlso p.GetIndexParameters.Length = 0 Then partes.Add(n & "=" & CStr(If(p.GetValue(v), "")))
        Next
        Return v.GetType.Name & If(partes.Any, " (" & String.Join(", ", partes) & ")", "")
    End Function

    ''' <summary>Shows the rows the screen was handed, or picks from.</summary>
    Protected Sub MostrarFilas(filas As Object)
        dgvFilas.DataSource = filas
    End Sub

    ''' <summary>Shows the rows with only the given properties as columns.</summary>
    Protected Sub MostrarFilas(filas As Object, ParamArray columnas() As String)
        dgvFilas.AutoGenerateColumns = False
        dgvFilas.Columns.Clear()
        For Each c In columnas
            dgvFilas.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = c, .HeaderText = c, .Name = c, .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells})
        Next
        dgvFilas.DataSource = filas
    End Sub

    Private Sub Aceptar(sender As Object, e As EventArgs)
        If esSelector Then
            Dim elegidos = (From r As DataGridViewRow In dgvFilas.SelectedRows Order By r.Index Select r.DataBoundItem).ToList
            If Not elegidos.Any AndAlso dgvFilas.CurrentRow IsNot Nothing Then elegidos.Add(dgvFilas.CurrentRow.DataBoundItem)
            If Not elegidos.Any Then Return
            Tag = Elegido(elegidos)
        End If
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>What a picker returns in Tag for the chosen rows.</summary>
    Protected Overridable Function Elegido(elegidos As List(Of Object)) As Object
        Return elegidos.First
    End Function

End Class
