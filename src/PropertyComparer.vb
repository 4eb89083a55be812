Imports System.ComponentModel

''' <summary>
''' Compares two items by the value of one property, for SortableBindingList.ApplySortCore.
''' </summary>
Public Class PropertyComparer(Of T)
    Implements IComparer(Of T)

    Private ReadOnly _prop As PropertyDescriptor
    Private ReadOnly _direction As ListSortDirection

    Public Sub New(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
        _prop = prop
        _direction = direction
    End Sub

    Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements IComparer(Of T).Compare
        ' Comparer.Default compares the two values through their IComparable, so both values must
        ' be comparable with each other; Nothing sorts before any value.
        Dim ret As Integer = Comparer.Default.Compare(_prop.GetValue(x), _prop.GetValue(y))
        ' Negating reverses the order: values 3 and 5 give a negative result ascending but a
        ' positive one descending, so 5 comes first.
        If _direction = ListSortDirection.Descending Then ret = -ret
        Return ret
    End Function
End Class
