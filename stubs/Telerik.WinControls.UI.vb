' Replaces Telerik.WinControls.UI (not served by any registry): the called members only, each
' doing its work on the WinForms control it resembles. RadDropDownList is a ComboBox;
' RadCheckedDropDownList is a text box with a drop-down CheckedListBox.
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    Public Enum SizingMode
        None
        RightBottom
        UpDown
        UpDownAndRightBottom
    End Enum

    Public Enum SuggestMode
        Append
        Contains
        StartsWith
    End Enum

    ''' <summary>Layout values the designer writes on the root element (kept, not used for layout).</summary>
    Public Class RootRadElement
        Public Property ControlBounds As Rectangle
        Public Property StretchVertically As Boolean
        Public Property Enabled As Boolean = True
    End Class

    ''' <summary>
    ''' Suggests items while typing. With SuggestMode.Contains, leaving the box with a text that
    ''' is no item's text selects the first item whose text contains it (StartsWith: begins with it).
    ''' </summary>
    Public Class AutoCompleteSuggestHelper
        Private ReadOnly _owner As ComboBox

        Public Property SuggestMode As SuggestMode = SuggestMode.StartsWith

        ''' <summary>
        ''' Unlike Telerik, which shows a drop-down list of matching items as the user types, this
        ''' stub shows no suggestions: it only listens to the owner's Validating event and may then
        ''' change the selected index.
        ''' </summary>
        Public Sub New(owner As RadDropDownListElement)
            _owner = If(owner Is Nothing, Nothing, owner.Owner)
            If _owner IsNot Nothing Then AddHandler _owner.Validating, AddressOf Owner_Validating
        End Sub

        Protected Overridable Function Coincide(textoItem As String, buscado As String) As Boolean
            If SuggestMode = SuggestMode.Contains Then
                Return textoItem.IndexOf(buscado, StringComparison.CurrentCultureIgnoreCase) >= 0
            End If
            Return textoItem.StartsWith(buscado, StringComparison.CurrentCultureIgnoreCase)
        End Function

        Private Sub Owner_Validating(sender As Object, e As CancelEventArgs)
            Dim buscado As String = _owner.Text
            If String.IsNullOrEmpty(buscado) Then Return
            If _owner.SelectedIndex >= 0 AndAlso _owner.GetItemText(_owner.SelectedItem) = buscado Then Return
            For i As Integer = 0 To _owner.Items.Count - 1
                If Coincide(_owner.GetItemText(_owner.Items(i)), buscado) Then
                    _owner.SelectedIndex = i
                    Return
                End If
            Next
        End Sub
    End Class

    ''' <summary>The list part of a drop-down: its suggest helper and the height of its list.</summary>
    Public Class RadDropDownListElement
        Public ReadOnly Property Owner As ComboBox
        Public Property AutoCompleteSuggest As AutoCompleteSuggestHelper

        Public Sub New(owner As ComboBox)
            Me.Owner = owner
        End Sub

        Public Property DropDownHeight As Integer
            Get
                Return Owner.DropDownHeight
            End Get
            Set(value As Integer)
                Owner.DropDownHeight = value
            End Set
        End Property
    End Class

    Public Class RadDropDownList
        Inherits ComboBox
        Implements ISupportInitialize

        Public Delegate Sub PositionChangedEventHandler(sender As Object, e As Data.PositionChangedEventArgs)

        ''' <summary>Raised with the new position, as Telerik does.</summary>
        Public Shadows Event SelectedIndexChanged As PositionChangedEventHandler

        Private ReadOnly _root As New RootRadElement
        Private _listElement As RadDropDownListElement

        Public Sub New()
            Me.DropDownStyle = ComboBoxStyle.DropDown
        End Sub

        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        Public ReadOnly Property DropDownListElement As RadDropDownListElement
            Get
                If _listElement Is Nothing Then _listElement = New RadDropDownListElement(Me)
                Return _listElement
            End Get
        End Property

        ''' <summary>
        ''' Only stored in this stub; in Telerik this lets the user resize the open drop-down by
        ''' dragging its grip, which here has no effect.
        ''' </summary>
        Public Property DropDownSizingMode As SizingMode

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedIndexChanged(Me, New Data.PositionChangedEventArgs(Me.SelectedIndex))
        End Sub

        ''' <summary>
        ''' Empty in this stub, as is EndInit; in Telerik these suspend and then resume the
        ''' control's layout and property updates while the designer code sets its properties.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>One row of a RadCheckedDropDownList: the bound object, its text and value, checked or not.</summary>
    Public Class RadCheckedListDataItem
        Friend Owner As RadCheckedDropDownList
        Private _checked As Boolean

        Public Property Text As String
        Public Property Value As Object
        Public Property DataBoundItem As Object

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                If Owner IsNot Nothing Then Owner.NotificarCambio(Me)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class RadCheckedListDataItemEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As RadCheckedListDataItem

        Public Sub New(item As RadCheckedListDataItem)
            Me.Item = item
        End Sub
    End Class

    Public Class RadCheckAllItem
        Public Property Text As String = "Todos"
    End Class

    Public Class RadCheckedDropDownListElement
        Public ReadOnly Property CheckAllItem As New RadCheckAllItem
    End Class

    ''' <summary>
    ''' A read-only text box listing the checked items, and a button opening a CheckedListBox
    ''' (with a first "check all" row when ShowCheckAllItems) where the items are checked.
    ''' </summary>
    Public Class RadCheckedDropDownList
        Inherits UserControl
        Implements ISupportInitialize

        Public Event ItemCheckedChanged As EventHandler(Of RadCheckedListDataItemEventArgs)

        Private ReadOnly _texto As New TextBox
        Private ReadOnly _boton As New Button
        Private ReadOnly _lista As New CheckedListBox
        Private ReadOnly _popup As New ToolStripDropDown
        Private ReadOnly _oculto As New ComboBox
        Private ReadOnly _items As New List(Of RadCheckedListDataItem)
        Private ReadOnly _root As New RootRadElement
        Private ReadOnly _checkedElement As New RadCheckedDropDownListElement
        Private _listElement As RadDropDownListElement
        Private _dataSource As Object
        Private _llenandoLista As Boolean

        Private _displayMember As String = ""
        Private _valueMember As String = ""

        Public Property DisplayMember As String
            Get
                Return _displayMember
            End Get
            Set(value As String)
                _displayMember = value
                Releer()
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return _valueMember
            End Get
            Set(value As String)
                _valueMember = value
                Releer()
            End Set
        End Property
        Public Property ShowCheckAllItems As Boolean
        Public Property FormattingEnabled As Boolean
        ''' <summary>
        ''' Stored but never read in this stub, whose text box is read-only; in Telerik the user can
        ''' type into the checked drop-down and get items completed from the list.
        ''' </summary>
        Public Property AutoCompleteMode As AutoCompleteMode
        Public Property DropDownSizingMode As SizingMode
        Public Property DropDownMinSize As Size

        Public Sub New()
            _texto.ReadOnly = True
            _texto.Dock = DockStyle.Fill
            _boton.Text = "▼"
            _boton.Width = 20
            _boton.Dock = DockStyle.Right
            Controls.Add(_texto)
            Controls.Add(_boton)
            Height = 22
            _lista.CheckOnClick = True
            _lista.BorderStyle = BorderStyle.None
            Dim host As New ToolStripControlHost(_lista)
            host.Margin = Padding.Empty
            host.Padding = Padding.Empty
            _popup.Padding = Padding.Empty
            _popup.Items.Add(host)
            AddHandler _boton.Click, AddressOf AbrirLista
            AddHandler _texto.Click, AddressOf AbrirLista
            AddHandler _lista.ItemCheck, AddressOf Lista_ItemCheck
        End Sub

        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        Public ReadOnly Property CheckedDropDownListElement As RadCheckedDropDownListElement
            Get
                Return _checkedElement
            End Get
        End Property

        ''' <summary>The list element: its height sets the height of the drop-down list.</summary>
        Public ReadOnly Property DropDownListElement As RadDropDownListElement
            Get
                If _listElement Is Nothing Then _listElement = New RadDropDownListElement(_oculto)
                Return _listElement
            End Get
        End Property

        <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text As String
            Get
                Return _texto.Text
            End Get
            Set(value As String)
                _texto.Text = value
            End Set
        End Property

        Public ReadOnly Property Items As List(Of RadCheckedListDataItem)
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property CheckedItems As List(Of RadCheckedListDataItem)
            Get
                Return _items.Where(Function(i) i.Checked).ToList()
            End Get
        End Property

        ''' <summary>Each object of the list becomes an item, its text and value read from DisplayMember and ValueMember.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                _items.Clear()
                If TypeOf value Is IEnumerable Then
                    For Each o In CType(value, IEnumerable)
                        _items.Add(New RadCheckedListDataItem With {.Owner = Me, .DataBoundItem = o,
                                   .Text = LeerMiembro(o, DisplayMember), .Value = LeerValor(o, ValueMember)})
                    Next
                End If
                MostrarChequeados()
            End Set
        End Property

        Private Shared Function LeerValor(o As Object, miembro As String) As Object
            If o Is Nothing OrElse String.IsNullOrEmpty(miembro) Then Return o
            Dim p = TypeDescriptor.GetProperties(o).Find(miembro, True)
            Return If(p Is Nothing, o, p.GetValue(o))
        End Function

        Private Shared Function LeerMiembro(o As Object, miembro As String) As String
            Dim v = LeerValor(o, miembro)
            Return If(v Is Nothing, "", v.ToString())
        End Function

        ''' <summary>DisplayMember and ValueMember may be set after DataSource: the texts and values follow.</summary>
        Private Sub Releer()
            For Each it In _items
                it.Text = LeerMiembro(it.DataBoundItem, DisplayMember)
                it.Value = LeerValor(it.DataBoundItem, ValueMember)
            Next
            MostrarChequeados()
        End Sub

        Private Sub AbrirLista(sender As Object, e As EventArgs)
            If Not Enabled Then Return
            Releer()
            _llenandoLista = True
            _lista.Items.Clear()
            If ShowCheckAllItems Then _lista.Items.Add(_checkedElement.CheckAllItem.Text, _items.Count > 0 AndAlso _items.All(Function(i) i.Checked))
            For Each it In _items
                _lista.Items.Add(it.Text, it.Checked)
            Next
            _llenandoLista = False
            _lista.Width = Math.Max(Width, DropDownMinSize.Width)
            Dim alto As Integer = (_lista.Items.Count + 1) * _lista.ItemHeight
            ' The cap applies only once DropDownListElement has been read, because that is when
            ' its height setter can have written to _oculto; a ComboBox already has a nonzero
            ' DropDownHeight of its own, so checking that value alone would cap every list.
            If _oculto.DropDownHeight > 0 AndAlso _listElement IsNot Nothing Then alto = Math.Min(alto, _oculto.DropDownHeight)
            _lista.Height = Math.Max(alto, DropDownMinSize.Height)
            _popup.Show(Me, New Point(0, Height))
        End Sub

        Private Sub Lista_ItemCheck(sender As Object, e As ItemCheckEventArgs)
            If _llenandoLista Then Return
            Dim marcado As Boolean = (e.NewValue = CheckState.Checked)
            Dim desde As Integer = If(ShowCheckAllItems, 1, 0)
            If ShowCheckAllItems AndAlso e.Index = 0 Then
                For Each it In _items
                    it.Checked = marcado
                Next
                _llenandoLista = True
                For i As Integer = 1 To _lista.Items.Count - 1
                    _lista.SetItemChecked(i, marcado)
                Next
                _llenandoLista = False
            Else
                _items(e.Index - desde).Checked = marcado
            End If
        End Sub

        Friend Sub NotificarCambio(item As RadCheckedListDataItem)
            MostrarChequeados()
            RaiseEvent ItemCheckedChanged(Me, New RadCheckedListDataItemEventArgs(item))
        End Sub

        Private Sub MostrarChequeados()
            _texto.Text = String.Join("; ", _items.Where(Function(i) i.Checked).Select(Function(i) i.Text))
        End Sub

        ''' <summary>
        ''' Empty in this stub; Telerik's control suspends and resumes its updates here.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.UI.Data

    Public Class PositionChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Position As Integer

        Public Sub New(position As Integer)
            Me.Position = position
        End Sub
    End Class

End Namespace
