Imports System.Reflection

''' <summary>
''' The look shared by the screens (colours, fonts, grid styling) and the hot keys of a form.
''' The named style values (ColorResaltado, SEMAFORO_...) are the palette of the system.
''' </summary>
Public Class ClsEstilo

    Private ReadOnly _sesion As ClsVariablesSesion

    ''' <summary>The named values of the style that AplicarPropiedad hands to a control.</summary>
    Private Shared ReadOnly Paleta As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
        {"ColorResaltado", Color.OrangeRed},
        {"ColorEncabezado", Color.SteelBlue},
        {"ColorTextoEncabezado", Color.White},
        {"ColorFilaAlterna", Color.AliceBlue},
        {"ColorSeleccion", Color.LightSteelBlue},
        {"SEMAFORO_VERDE", Color.LightGreen},
        {"SEMAFORO_AMARILLO", Color.Khaki},
        {"SEMAFORO_ROJO", Color.LightCoral}
    }

    ''' <summary>The keys of the actions that AddHotKey registers.</summary>
    Private Shared ReadOnly TeclasAccion As New Dictionary(Of String, Keys)(StringComparer.OrdinalIgnoreCase) From {
        {"NUEVO", Keys.Control Or Keys.N},
        {"GUARDAR", Keys.Control Or Keys.G},
        {"BUSCAR", Keys.Control Or Keys.B},
        {"IMPRIMIR", Keys.Control Or Keys.P},
        {"ELIMINAR", Keys.Control Or Keys.Delete},
        {"MODIFICAR", Keys.Control Or Keys.M},
        {"CANCELAR", Keys.Escape}
    }

    ''' <summary>Per form: the registered hot keys and the action each one runs.</summary>
    Private ReadOnly _hotKeys As New Dictionary(Of Form, Dictionary(Of Keys, Action))
    ''' <summary>Per form: the containers where Enter moves to the next control.</summary>
    Private ReadOnly _enterComoTab As New Dictionary(Of Form, List(Of Control))

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(sesion As ClsVariablesSesion)
        _sesion = sesion
    End Sub

#Region "Estilo"

    ''' <summary>
    ''' Gives the form (or any control) and every control in it the look of the system; the form
    ''' keeps the colours of its design.
    ''' </summary>
    Public Shared Sub AplicarEstilo(ctrl As Control, sesion As ClsVariablesSesion)
        If ctrl Is Nothing Then Return
        If TypeOf ctrl Is Form Then
            Dim frm = CType(ctrl, Form)
            If frm.StartPosition = FormStartPosition.WindowsDefaultLocation Then frm.StartPosition = FormStartPosition.CenterParent
            RemoveHandler frm.Closing, AddressOf Form_Closing
            AddHandler frm.Closing, AddressOf Form_Closing
        End If
        EstiloControl(ctrl)
    End Sub

    ''' <summary>
    ''' A form whose AutoValidate lets the focus leave a field that fails its Validating closes all
    ''' the same, as on .NET (Mono cancels the close). Closing runs before FormClosing, so a cancel
    ''' that the form's own FormClosing makes stands.
    ''' </summary>
    Private Shared Sub Form_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        If CType(sender, Form).AutoValidate = AutoValidate.EnableAllowFocusChange Then e.Cancel = False
    End Sub

    ''' <summary>
    ''' Under Mono a field that fails its Validating holds the focus; where the form's AutoValidate lets
    ''' the focus leave, the focus change goes on, as on .NET. The field keeps its error icon, and
    ''' ValidateChildren (Aceptar) still refuses it. Added after the form's own handlers (on Load).
    ''' </summary>
    Private Shared Sub Control_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim frm = CType(sender, Control).FindForm()
        If e.Cancel AndAlso frm IsNot Nothing AndAlso frm.AutoValidate = AutoValidate.EnableAllowFocusChange AndAlso
            New Diagnostics.StackTrace().GetFrames().Any(Function(f) f.GetMethod().Name = "set_ActiveControl") Then e.Cancel = False
    End Sub

    ''' <summary>
    ''' Gives the form the look of the system; with <paramref name="conHotKeys"/> its basic hot keys
    ''' are also installed (the screens that add their own keys later pass False).
    ''' </summary>
    Public Sub AplicarEstilo(ctrl As Control, conHotKeys As Boolean)
        AplicarEstilo(ctrl, _sesion)
        If conHotKeys AndAlso ctrl IsNot Nothing AndAlso ctrl.FindForm() IsNot Nothing Then
            ManejarKeyDown(ctrl.FindForm(), True)
            HotKeysBasicas(ctrl, ctrl.FindForm())
        End If
    End Sub

    Private Shared Sub EstiloControl(ctrl As Control)
        If TypeOf ctrl Is DataGridView Then EstiloGrilla(CType(ctrl, DataGridView))
        RemoveHandler ctrl.Validating, AddressOf Control_Validating
        AddHandler ctrl.Validating, AddressOf Control_Validating
        If TypeOf ctrl Is ButtonBase AndAlso ColorLegible(ctrl.ForeColor, ctrl.BackColor) <> ctrl.ForeColor Then ctrl.ForeColor = ColorLegible(ctrl.ForeColor, ctrl.BackColor)
        ' Under Mono a fixed-size label lower than one line of its text draws nothing: it gets that height.
        If TypeOf ctrl Is Label AndAlso Not ctrl.AutoSize AndAlso ctrl.Height < CType(ctrl, Label).PreferredHeight Then ctrl.Height = CType(ctrl, Label).PreferredHeight
        For Each hijo As Control In ctrl.Controls
            EstiloControl(hijo)
        Next
    End Sub

    ''' <summary>Grid look: coloured bold headers, alternate rows shaded, whole-row selection colour, text that reads.</summary>
    Private Shared Sub EstiloGrilla(dgv As DataGridView)
        dgv.EnableHeadersVisualStyles = False
        dgv.BackgroundColor = Color.White
        With dgv.ColumnHeadersDefaultCellStyle
            .BackColor = CType(Paleta("ColorEncabezado"), Color)
            .ForeColor = CType(Paleta("ColorTextoEncabezado"), Color)
            .Font = New Font(dgv.Font, FontStyle.Bold)
        End With
        dgv.AlternatingRowsDefaultCellStyle.BackColor = CType(Paleta("ColorFilaAlterna"), Color)
        dgv.DefaultCellStyle.SelectionBackColor = CType(Paleta("ColorSeleccion"), Color)
        dgv.DefaultCellStyle.SelectionForeColor = Color.Black
        RemoveHandler dgv.CellFormatting, AddressOf Grilla_CellFormatting
        AddHandler dgv.CellFormatting, AddressOf Grilla_CellFormatting
        RemoveHandler dgv.DataBindingComplete, AddressOf Grilla_DataBindingComplete
        AddHandler dgv.DataBindingComplete, AddressOf Grilla_DataBindingComplete
    End Sub

    ''' <summary>Per grid: the list (currency manager) whose changes AjustarColumnas follows, and the handler that follows them.</summary>
    Private Shared ReadOnly ListaDeGrilla As New Runtime.CompilerServices.ConditionalWeakTable(Of DataGridView, Tuple(Of CurrencyManager, System.ComponentModel.ListChangedEventHandler))

    ''' <summary>
    ''' Once bound, the grid's columns take the width of their values, and again on each change of its
    ''' list (rows added, a refill): Mono raises no RowsAdded for bound rows nor DataBindingComplete on a refill.
    ''' Each binding adds the grid's own list handler anew, so this one is added again after it: the
    ''' grid's rows are then those of the list.
    ''' </summary>
    Private Shared Sub Grilla_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs)
        Dim dgv = CType(sender, DataGridView)
        Dim cm = TryCast(dgv.BindingContext(dgv.DataSource, dgv.DataMember), CurrencyManager)
        Dim seguida As Tuple(Of CurrencyManager, System.ComponentModel.ListChangedEventHandler) = Nothing
        If ListaDeGrilla.TryGetValue(dgv, seguida) Then
            RemoveHandler seguida.Item1.ListChanged, seguida.Item2
            ListaDeGrilla.Remove(dgv)
        End If
        If cm IsNot Nothing Then
            Dim manejador As System.ComponentModel.ListChangedEventHandler = Sub(o, a) AjustarColumnas(dgv)
            AddHandler cm.ListChanged, manejador
            ListaDeGrilla.Add(dgv, Tuple.Create(cm, manejador))
        End If
        AjustarColumnas(dgv)
    End Sub

    ''' <summary>
    ''' The columns that size to their cells (AllCells, DisplayedCells) take the width of their values:
    ''' Mono leaves them as wide as the header.
    ''' </summary>
    Private Shared Sub AjustarColumnas(dgv As DataGridView)
        For Each col As DataGridViewColumn In dgv.Columns
            If col.InheritedAutoSizeMode >= DataGridViewAutoSizeColumnMode.AllCellsExceptHeader AndAlso col.InheritedAutoSizeMode <= DataGridViewAutoSizeColumnMode.DisplayedCells Then dgv.AutoResizeColumn(col.Index, col.InheritedAutoSizeMode)
        Next
    End Sub

    ''' <summary>
    ''' Each cell, selected or not, in a plain or an alternate row, shows its text in a colour that
    ''' reads on its background (after the screen's own formatting).
    ''' </summary>
    Private Shared Sub Grilla_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
        e.CellStyle.ForeColor = ColorLegible(e.CellStyle.ForeColor, e.CellStyle.BackColor)
        e.CellStyle.SelectionForeColor = ColorLegible(e.CellStyle.SelectionForeColor, e.CellStyle.SelectionBackColor)
    End Sub

    ''' <summary>The text colour when it reads on the background; otherwise white on a dark background, black on a light one.</summary>
    Private Shared Function ColorLegible(texto As Color, fondo As Color) As Color
        Dim luz As Func(Of Color, Double) = Function(c) (0.299 * c.R + 0.587 * c.G + 0.114 * c.B) / 255
        If fondo.A = 0 OrElse Math.Abs(luz(texto) - luz(fondo)) >= 0.3 Then Return texto
        Return If(luz(fondo) < 0.5, Color.White, Color.Black)
    End Function

    ''' <summary>
    ''' Sets the property <paramref name="propiedad"/> of the control (e.g. "ForeColor") to the style
    ''' value named <paramref name="valorEstilo"/> (e.g. "ColorResaltado").
    ''' </summary>
    Public Shared Sub AplicarPropiedad(ctrl As Object, propiedad As String, valorEstilo As String)
        If ctrl Is Nothing OrElse Not Paleta.ContainsKey(valorEstilo) Then Return
        Dim p As PropertyInfo = ctrl.GetType().GetProperty(propiedad)
        If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(ctrl, Paleta(valorEstilo), Nothing)
    End Sub

#End Region

#Region "Hot keys"

    ''' <summary>
    ''' Turns on (or off) the handling of the registered hot keys for the form; off also forgets the
    ''' keys registered for it.
    ''' </summary>
    Public Sub ManejarKeyDown(frm As Form, activar As Boolean)
        If frm Is Nothing Then Return
        RemoveHandler frm.KeyDown, AddressOf Form_KeyDown
        If activar Then
            frm.KeyPreview = True
            AddHandler frm.KeyDown, AddressOf Form_KeyDown
            If Not _hotKeys.ContainsKey(frm) Then _hotKeys(frm) = New Dictionary(Of Keys, Action)
        Else
            _hotKeys.Remove(frm)
            _enterComoTab.Remove(frm)
        End If
    End Sub

    ''' <summary>The basic keys inside <paramref name="contenedor"/>: Enter moves to the next control, as Tab does.</summary>
    Public Sub HotKeysBasicas(contenedor As Control, frm As Form)
        If frm Is Nothing OrElse contenedor Is Nothing Then Return
        If Not _enterComoTab.ContainsKey(frm) Then _enterComoTab(frm) = New List(Of Control)
        If Not _enterComoTab(frm).Contains(contenedor) Then _enterComoTab(frm).Add(contenedor)
    End Sub

    ''' <summary>
    ''' Registers the key of the action <paramref name="accion"/> (NUEVO, GUARDAR, ...) on the form to
    ''' click <paramref name="boton"/> (a Button or a menu / tool strip item); the key is added to its tooltip.
    ''' </summary>
    Public Sub AddHotKey(frm As Form, boton As Object, accion As String, descripcion As String)
        If frm Is Nothing OrElse boton Is Nothing OrElse Not TeclasAccion.ContainsKey(accion) Then Return
        Dim tecla As Keys = TeclasAccion(accion)
        If Not _hotKeys.ContainsKey(frm) Then ManejarKeyDown(frm, True)
        Dim texto As String = descripcion & " (" & New KeysConverter().ConvertToString(tecla) & ")"
        If TypeOf boton Is ToolStripItem Then
            Dim item = CType(boton, ToolStripItem)
            _hotKeys(frm)(tecla) = Sub() If item.Enabled AndAlso item.Available Then item.PerformClick()
            item.ToolTipText = texto
        ElseIf TypeOf boton Is Button Then
            Dim btn = CType(boton, Button)
            _hotKeys(frm)(tecla) = Sub() If btn.Enabled AndAlso btn.Visible Then btn.PerformClick()
        End If
    End Sub

    Private Sub Form_KeyDown(sender As Object, e As KeyEventArgs)
        Dim frm = TryCast(sender, Form)
        If frm Is Nothing Then Return
        Dim accion As Action = Nothing
        If _hotKeys.ContainsKey(frm) AndAlso _hotKeys(frm).TryGetValue(e.KeyData, accion) Then
            accion()
            e.Handled = True
            e.SuppressKeyPress = True
            Return
        End If
        If e.KeyData = Keys.Enter AndAlso _enterComoTab.ContainsKey(frm) Then
            Dim activo As Control = frm.ActiveControl
            While TypeOf activo Is ContainerControl AndAlso CType(activo, ContainerControl).ActiveControl IsNot Nothing
                activo = CType(activo, ContainerControl).ActiveControl
            End While
            If activo Is Nothing OrElse TypeOf activo Is Button OrElse TypeOf activo Is DataGridView Then Return
            If TypeOf activo Is TextBox AndAlso CType(activo, TextBox).Multiline Then Return
            For Each cont In _enterComoTab(frm)
                If cont.Contains(activo) Then
                    cont.SelectNextControl(activo, True, True, True, True)
                    e.Handled = True
                    e.SuppressKeyPress = True
                    Return
                End If
            Next
        End If
    End Sub

#End Region

End Class
