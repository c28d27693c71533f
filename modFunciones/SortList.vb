Imports System.ComponentModel

''' <summary>
''' A binding list over the given items that a DataGridView can sort by clicking a column header
''' (ascending, then descending), by the value of the bound property.
''' </summary>
Public Class SortList(Of T)
    Inherits BindingList(Of T)

    ''' <summary>
    ''' Reported through IsSortedCore; ApplySortCore sets it and RemoveSortCore clears it.
    ''' </summary>
    Private _ordenado As Boolean
    Private _direccion As ListSortDirection
    ''' <summary>
    ''' The property of the last sort. It becomes Nothing after RemoveSortCore, while _direccion
    ''' keeps its last value.
    ''' </summary>
    Private _propiedad As PropertyDescriptor

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(lista As IEnumerable(Of T))
        ' The items are copied into a new List(Of T), so sorting never reorders the caller's
        ' collection, and Nothing gives an empty list. The cast in ApplySortCore relies on Items
        ' being that List(Of T).
        MyBase.New(If(lista Is Nothing, New List(Of T), New List(Of T)(lista)))
    End Sub

    ''' <summary>
    ''' Returning True is what lets a bound grid ask for a sort, which calls ApplySortCore.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _ordenado
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _direccion
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _propiedad
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        Dim items = CType(Me.Items, List(Of T))
        ' Items whose value is Nothing sort before every value. IComparable values compare
        ' themselves, and anything else compares by text in the current culture. Example: values
        ' 5, Nothing, 3 ascending give Nothing, 3, 5; descending negates r and gives 5, 3,
        ' Nothing.
        Dim comparar As Comparison(Of T) =
            Function(a, b)
                Dim va = If(a Is Nothing, Nothing, prop.GetValue(a))
                Dim vb = If(b Is Nothing, Nothing, prop.GetValue(b))
                Dim r As Integer
                If va Is Nothing AndAlso vb Is Nothing Then
                    r = 0
                ElseIf va Is Nothing Then
                    r = -1
                ElseIf vb Is Nothing Then
                    r = 1
                ElseIf TypeOf va Is IComparable Then
                    r = CType(va, IComparable).CompareTo(vb)
                Else
                    r = String.Compare(va.ToString(), vb.ToString(), StringComparison.CurrentCulture)
                End If
                Return If(direction = ListSortDirection.Ascending, r, -r)
            End Function
        ' A stable sort, so rows with equal values keep their order.
        Dim ordenados = items.Select(Function(x, i) New With {.x = x, .i = i}).ToList()
        ' Ties fall back to the original index, and that index is not negated. So in either
        ' direction, two equal rows at positions 2 and 7 stay in order 2 then 7.
        ordenados.Sort(Function(p, q)
                           Dim r = comparar(p.x, q.x)
                           Return If(r <> 0, r, p.i.CompareTo(q.i))
                       End Function)
        ' Clear and AddRange act on the inner list, so no per-item ListChanged is raised. The
        ' single Reset below makes the grid redraw every row.
        items.Clear()
        items.AddRange(ordenados.Select(Function(p) p.x))
        ' Stored after reordering, so SortPropertyCore and SortDirectionCore describe the order
        ' the Reset announces.
        _propiedad = prop
        _direccion = direction
        _ordenado = True
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub RemoveSortCore()
        ' The rows keep their current order, and no ListChanged is raised.
        _ordenado = False
        _propiedad = Nothing
    End Sub
End Class
