Imports System.ComponentModel
Public Class QueryItemsList
    Inherits System.Collections.CollectionBase
    Implements System.ComponentModel.IBindingList

    ''' <summary>
    ''' Read-only descriptor that exposes each QueryItem's Index as an Integer; ApplySort passes it
    ''' to PropertyComparer, so sorting always goes by Index.
    ''' </summary>
    Private Class pdIndex
        Inherits PropertyDescriptor

        Public Sub New()
            ' Registered under the name "pdIndex" with no attributes; SetValue and ResetValue do
            ' nothing, which matches IsReadOnly returning True.
            MyBase.New("pdIndex", New Attribute() {})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean

        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(QueryItem)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Components must be QueryItems; any other type fails the cast.
            Return (CType(component, QueryItem)).Index
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean

        End Function

    End Class

#Region " Events "
    ''' <summary>
    ''' Raised by OnListChanged, which the CollectionBase completion hooks below call after each
    ''' insert, removal, clear or replacement made through List.
    ''' </summary>
    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged
#End Region

#Region " Members "
    ''' <summary>
    ''' Only stored here; IsQueryValid reads its QuerySQL and FinalSQL to decide whether there is
    ''' anything to validate.
    ''' </summary>
    Private _BaseQuery As BaseQuery
#End Region

#Region " Properties "
    Public Property BaseQuery() As BaseQuery
        Get
            Return Me._BaseQuery
        End Get
        Set(ByVal value As BaseQuery)
            Me._BaseQuery = value
        End Set
    End Property
#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns False at the first failing check, in this order: no query or empty SQL text, then
    ''' unbalanced parentheses, then any item whose IsValid is False. It also changes the list,
    ''' because it first removes items without a table, and each removal raises ItemDeleted for
    ''' bound controls.
    ''' </summary>
    Public Function IsQueryValid() As Boolean
        If Me.BaseQuery Is Nothing OrElse Me.BaseQuery.QuerySQL = "" OrElse Me.BaseQuery.FinalSQL = "" Then
            Return False
        End If

        'Clean up the query items
        RemoveEmptyQueryItems()

        'Check the parenthesis
        If Not AreParenthesisBalanced() Then
            Return False
        End If

        'Ask each item if it is valid
        For Each qi As QueryItem In Me.List
            If Not qi.IsValid Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sums the lengths of each item's LParenthesis and RParenthesis strings in list order, so
    ''' every character counts as one bracket. The running totals fail as soon as closers outnumber
    ''' openers: items "(", "))", "(" fail at the second item, even though the final totals would be
    ''' 2 and 2. An empty list is balanced.
    ''' </summary>
    Public Function AreParenthesisBalanced() As Boolean
        Dim LParenthesisCount As Integer = 0
        Dim RParenthesisCount As Integer = 0
        For Each qi As QueryItem In Me.List
            LParenthesisCount += qi.LParenthesis.Length
            RParenthesisCount += qi.RParenthesis.Length
            If RParenthesisCount > LParenthesisCount Then Return False
        Next
        ' Catches openers that are left unclosed, e.g. totals of 3 and 2.
        If Not LParenthesisCount = RParenthesisCount Then Return False
        Return True
    End Function

    Public Sub RemoveEmptyQueryItems()
        ' The bound Count - 1 is fixed when the loop starts, so the guard below skips positions
        ' that no longer exist after removals.
        For index As Integer = 0 To Me.List.Count - 1
            If index < Me.List.Count Then
                If Me.List(index).Table Is Nothing Then
                    Me.List.RemoveAt(index)
                    ' Stepping the counter back makes the next pass re-check the same position,
                    ' which now holds the following item; with tables Nothing, Nothing, T both
                    ' removals happen at position 0 and T is kept.
                    index -= 1
                End If
            End If
        Next
    End Sub
#End Region

#Region " Collection Stuff "

    Default Public Property Item(ByVal index As Integer) As QueryItem
        Get
            ' Positional access by list order, unlike GetQueryItem, which matches the Index
            ' property; setting through List raises ItemChanged only when a different object is
            ' stored.
            Return Me.List.Item(index)
        End Get
        Set(ByVal value As QueryItem)
            Me.List.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Linear search on each item's Index property, returning the first match, or Nothing when no
    ''' item carries that number.
    ''' </summary>
    Public Function GetQueryItem(ByVal Index As Integer) As QueryItem
        For Each qi As QueryItem In Me.List
            If qi.Index = Index Then
                Return qi
            End If
        Next
        Return Nothing
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal QL As QueryItem)
        Me.List.Insert(Index, QL)
    End Sub

    Public Sub Remove(ByVal QL As QueryItem)
        Me.List.Remove(QL)
    End Sub

    ''' <summary>
    ''' Treats the items' Index properties as list positions, moves each item to the other's
    ''' position and then exchanges the Index values. With [A,B,C], A.Index 0 and C.Index 2:
    ''' removing A gives [B,C], A goes in at 2 for [B,C,A], removing C gives [B,A], and C goes in at
    ''' 0, ending [C,B,A]. Each remove and insert raises its own ListChanged event.
    ''' </summary>
    Public Sub Swap(ByVal QL1 As QueryItem, ByVal QL2 As QueryItem)
        Dim Index1 As Integer = QL1.Index
        Dim Index2 As Integer = QL2.Index

        'remove it
        Me.List.Remove(QL1)

        'add it back
        If Index2 > Me.List.Count Then
            Me.List.Add(QL1)
        Else
            Me.List.Insert(Index2, QL1)
        End If

        Me.List.Remove(QL2)

        'add it back
        If Index1 > Me.List.Count Then
            Me.List.Add(QL2)
        Else
            Me.List.Insert(Index1, QL2)
        End If

        QL1.Index = Index2
        QL2.Index = Index1

    End Sub

    Public Sub Add(ByVal QueryItem As QueryItem)
        ' Adding through List rather than InnerList is what raises ItemAdded via OnInsertComplete.
        Dim index As Integer = List.Add(QueryItem)
    End Sub

    Public Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
        'we don't care
        Throw New NotSupportedException()
    End Sub

    ''' <summary>
    ''' These overrides turn CollectionBase's completion hooks into IBindingList notifications that
    ''' carry the affected position; Clear reports Reset with index -1.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        OnListChanged(New ListChangedEventArgs(ListChangedType.ItemAdded, index))
    End Sub

    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        OnListChanged(New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
    End Sub

    Protected Overrides Sub OnClearComplete()
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        ' Reference comparison, so storing the same object again at a position raises no event.
        If oldValue IsNot newValue Then
            OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, index))
        End If
    End Sub

    Protected Overridable Sub OnListChanged(ByVal ev As ListChangedEventArgs)
        RaiseEvent ListChanged(Me, ev)
    End Sub

    ''' <summary>
    ''' ItemAdded fires before the new item's Index is assigned. The new Index is one more than the
    ''' largest Index in the list, with a floor of 0 and the new item itself included in the scan:
    ''' indexes 1, 2 and 5 give 6, and all values of zero or less give 1.
    ''' </summary>
    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        'first create a new object of the correct type.

        Dim retval As New QueryItem()
        'now add it to myself.  When adding, the add method calls
        'all the corect events.  It also fires the ListChanged event.
        Dim index As Integer = List.Add(retval)

        Dim lastIndex As Integer = 0
        For Each qi As QueryItem In Me.List
            If qi.Index > lastIndex Then
                lastIndex = qi.Index
            End If
        Next
        retval.Index = lastIndex + 1
        Return retval
    End Function

    ''' <summary>
    ''' Both arguments are ignored: the items are copied out, sorted ascending by Index through
    ''' pdIndex and written back. Clearing and re-adding raises one Reset and then an ItemAdded for
    ''' each item, and IsSorted still reports False.
    ''' </summary>
    Public Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort

        Dim listToSort As New List(Of QueryItem)
        For index As Integer = 0 To Me.List.Count - 1
            listToSort.Add(Me.List(index))
        Next
        Dim pc As New PropertyComparer(Of QueryItem)(New pdIndex(), ListSortDirection.Ascending)
        listToSort.Sort(pc)
        Me.List.Clear()
        For Each qi As QueryItem In listToSort
            Me.List.Add(qi)
        Next
    End Sub

    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property

    Public Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find

    End Function

    Public Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
        'we don't care.
    End Sub

    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
        'we don't care.
    End Sub

    Public ReadOnly Property SortDirection() As ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Return ListSortDirection.Ascending
        End Get
    End Property

    Public ReadOnly Property SortProperty() As PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Throw New NotSupportedException()
        End Get
    End Property

#End Region

End Class
