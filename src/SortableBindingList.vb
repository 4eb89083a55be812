' Adds sorting to a BindingList: ApplySortCore reorders the underlying items in place and records
' the flag, direction and property that the other overrides report back.
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Drawing.Design
Imports Microsoft.VisualBasic
Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)
    Private _isSorted As Boolean
    Private _SortDirection As ListSortDirection
    Private _prop As PropertyDescriptor

    Public Sub New()
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
        Get
            ' Returning True lets the base class route ApplySort calls to ApplySortCore.
            Return True
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
        Dim itemsList As List(Of T) = DirectCast(Me.Items, List(Of T))

        If itemsList IsNot Nothing Then
            Dim pc As New PropertyComparer(Of T)(prop, direction)
            itemsList.Sort(pc)
            _isSorted = True
            _SortDirection = direction
            _prop = prop
        Else
            _isSorted = False
        End If

        ' A Reset with index -1 tells bound controls to reread the whole list, since sorting can
        ' move every item.
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides ReadOnly Property IsSortedCore() As Boolean
        Get
            Return _isSorted
        End Get
    End Property

    Protected Overrides Sub RemoveSortCore()
        ' Only the flag is cleared; items keep their sorted order and the last property and
        ' direction stay stored.
        _isSorted = False
    End Sub

    Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
        Get
            Return _SortDirection
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
        Get
            Return _prop
        End Get
    End Property
End Class
