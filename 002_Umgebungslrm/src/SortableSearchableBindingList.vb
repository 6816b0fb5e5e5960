Imports System.ComponentModel

''' <summary>
''' BindingList, die eine DataGridView nach einer Spalte sortieren (und die Sortierung wieder
''' aufheben) und eine BindingSource nach einem Eigenschaftswert suchen lässt.
''' </summary>
Public Class SortableSearchableBindingList(Of T)
    Inherits BindingList(Of T)

    Private _isSorted As Boolean
    Private _sortProperty As PropertyDescriptor
    Private _sortDirection As ListSortDirection
    ''' <summary>
    ''' Snapshot of the order before the first sort, used by RemoveSortCore to restore it.
    ''' </summary>
    Private _unsortiert As List(Of T)

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property SupportsSearchingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _isSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _sortProperty
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _sortDirection
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        ' Sorts the inner list in place. The cast relies on the list having been created by
        ' BindingList's default constructor, which wraps a List(Of T).
        Dim Liste As List(Of T) = CType(Items, List(Of T))
        ' The snapshot is taken only when the list is not sorted yet, so sorting by another column
        ' still restores the very first order.
        If Not _isSorted Then _unsortiert = New List(Of T)(Liste)
        ' Compares the property values with Comparer.Default, which puts Nothing first and needs
        ' the values to be comparable.
        Dim Vergleich As Comparison(Of T) = Function(a, b) Comparer.Default.Compare(prop.GetValue(a), prop.GetValue(b))
        If direction = ListSortDirection.Descending Then
            ' Descending order negates the ascending comparison.
            Liste.Sort(Function(a, b) -Vergleich(a, b))
        Else
            Liste.Sort(Vergleich)
        End If
        _sortProperty = prop
        _sortDirection = direction
        _isSorted = True
        ' A Reset notification makes a bound grid redraw all rows.
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    ''' <summary>
    ''' Stellt die Reihenfolge vor der Sortierung wieder her; danach Hinzugefügtes steht am Ende.
    ''' </summary>
    Protected Overrides Sub RemoveSortCore()
        If Not _isSorted Then Exit Sub
        Dim Liste As List(Of T) = CType(Items, List(Of T))
        Dim Rest As New List(Of T)(Liste)
        Liste.Clear()
        ' Each snapshot entry is taken from Rest once, so deleted entries are skipped and
        ' duplicates are matched one to one. Example: snapshot A,B,C sorted to C,A,B, then D added
        ' and B deleted, gives Rest C,A,D and restores A,C,D.
        For Each Eintrag As T In _unsortiert
            If Rest.Remove(Eintrag) Then Liste.Add(Eintrag)
        Next
        Liste.AddRange(Rest)
        _isSorted = False
        _sortProperty = Nothing
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Public Sub RemoveSort()
        RemoveSortCore()
    End Sub

    ''' <summary>
    ''' Linear search with Object.Equals that returns the index of the first match, or -1 when
    ''' nothing matches.
    ''' </summary>
    Protected Overrides Function FindCore(prop As PropertyDescriptor, key As Object) As Integer
        For i As Integer = 0 To Count - 1
            If Object.Equals(prop.GetValue(Items(i)), key) Then Return i
        Next
        Return -1
    End Function

End Class
