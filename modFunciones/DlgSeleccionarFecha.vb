''' <summary>Asks for a date, starting on the one given; with Aceptar the chosen date is in Tag (DialogResult OK).</summary>
Public Class DlgSeleccionarFecha
    Inherits Form

    Private ReadOnly dtpFecha As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 140}

    Public Sub New(fecha As Date)
        Name = "DlgSeleccionarFecha"
        Text = "Seleccionar fecha"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 90)
        ' DateTimePicker throws when Value is outside MinDate..MaxDate, so a date out of range
        ' (e.g. Date.MinValue, year 1) is skipped and the picker keeps its own starting value,
        ' today.
        If fecha >= dtpFecha.MinDate AndAlso fecha <= dtpFecha.MaxDate Then dtpFecha.Value = fecha
        dtpFecha.Location = New Point(60, 15)
        Dim btnAceptar As New Button With {.Text = "Aceptar", .Location = New Point(60, 50)}
        ' The button's own DialogResult closes the dialog as Cancel with no handler, and Tag stays
        ' unset.
        Dim btnCancelar As New Button With {.Text = "Cancelar", .Location = New Point(145, 50), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {dtpFecha, btnAceptar, btnCancelar})
        AcceptButton = btnAceptar
        CancelButton = btnCancelar
        AddHandler btnAceptar.Click, Sub()
                                         ' Only the date part goes into Tag; the time of day is
                                         ' dropped.
                                         Tag = dtpFecha.Value.Date
                                         DialogResult = DialogResult.OK
                                         Close()
                                     End Sub
    End Sub
End Class
