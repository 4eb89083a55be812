Imports System.ComponentModel
Imports TORTERIO.Symbolica

Public Class SortableBindingListTests
    Public Class Row
        Public Property Name As String
    End Class

    <Fact>
    Public Sub SortsByColumnBothWays()
        Dim list As New SortableBindingList(Of Row)
        ' Rows go in unsorted, so both the ascending and the descending sort must reorder them.
        ' The same Name descriptor from TypeDescriptor is passed to ApplySort through IBindingList
        ' each time.
        For Each n In {"b", "c", "a"}
            list.Add(New Row With {.Name = n})
        Next
        Dim prop = TypeDescriptor.GetProperties(GetType(Row))("Name")
        CType(list, IBindingList).ApplySort(prop, ListSortDirection.Ascending)
        Assert.Equal({"a", "b", "c"}, list.Select(Function(r) r.Name).ToArray)
        CType(list, IBindingList).ApplySort(prop, ListSortDirection.Descending)
        Assert.Equal({"c", "b", "a"}, list.Select(Function(r) r.Name).ToArray)
    End Sub
End Class
