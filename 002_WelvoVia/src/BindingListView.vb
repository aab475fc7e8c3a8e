' Rebuilds the bound view from a source list while keeping a master copy in step with ordinary
' inserts, removals and replacements. The Filter property sends control to DoFilter or
' RemoveFilter. Both end in FillList, which rewrites the inner Items collection and raises one
' Reset. ApplySortCore sorts Items in place with a PropertyComparer and raises Reset too, so bound
' controls reload after any sort or filter change. The public compare helpers turn an operator
' string into a Boolean test on numbers, dates or strings.
Imports System.ComponentModel


''' <summary>
''' Bindable list that keeps every added item in m_lstOriginal, so removing a filter refills the view
''' from that copy; sorting reorders only the shown items.
''' </summary>
Public Class BindingListView(Of T)
    Inherits BindingList(Of T)
    Implements IBindingListView, ITypedList


    Private m_bIsSorted As Boolean = False
    Private m_bIsFiltered As Boolean = False
    Private m_SortDirection As ListSortDirection
    Private m_SortProperty As PropertyDescriptor
    Private m_strFilter As String
    ''' <summary>
    ''' Master list in insertion order. It only grows through InsertItem while filtering is False,
    ''' and RemoveItem and SetItem keep it matched to the view.
    ''' </summary>
    Dim m_lstOriginal As New List(Of T)
    ''' <summary>
    ''' Raised only for the duration of FillList; InsertItem reads it to decide whether to mirror an
    ''' insert.
    ''' </summary>
    Dim filtering As Boolean = False

    Public Sub New()
        Mybase.New()
    End Sub

    
    ''' <summary>
    ''' The view index is reused for m_lstOriginal, so the two positions line up only while the view
    ''' holds every item in original order, e.g. appending at Count 3 inserts at 3 in both.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
        MyBase.InsertItem(index, item)
        If Not filtering Then
            m_lstOriginal.Insert(index, item)
        End If
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' The item is read before MyBase.RemoveItem, because afterwards the index points at the
        ' next item. List.Remove drops the first Equals match from the master list and ignores an
        ' item it does not hold.
        Dim used As T = Me.Items.Item(index)
        MyBase.RemoveItem(index)
        m_lstOriginal.Remove(used)
    End Sub

    ''' <summary>
    ''' The old item must be read before MyBase.SetItem overwrites the slot. IndexOf matches by
    ''' Equals, so with duplicates the first equal entry in m_lstOriginal is replaced.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
        Dim used As T = Me.Items.Item(index)
        MyBase.SetItem(index, item)
        Dim i As Integer = m_lstOriginal.IndexOf(used)

        m_lstOriginal.Item(i) = item
    End Sub

#Region "IBindingList Overrides"

    ''' <summary>
    ''' Returning True lets BindingList pass ApplySort calls on to ApplySortCore.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
        Get
            Return True

        End Get

    End Property

    Protected Overrides ReadOnly Property IsSortedCore() As Boolean
        Get
            Return m_bIsSorted

        End Get

    End Property

    ''' <summary>
    ''' Only the flag is cleared; the view keeps its sorted order until a filter change refills it.
    ''' </summary>
    Protected Overrides Sub RemoveSortCore()
        m_bIsSorted = False

    End Sub

#End Region

   
    Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
        ' Sort exists on List(Of T), not on IList, hence the cast. BindingList's default inner
        ' list is a List(Of T), so normally the sorted branch runs, and otherwise the list is
        ' marked unsorted.
        Dim itemsList As List(Of T) = TryCast(Me.Items, List(Of T))

        If itemsList IsNot Nothing Then
            m_SortDirection = direction
            m_SortProperty = prop
            Dim pc As PropertyComparer(Of T) = New PropertyComparer(Of T)(prop, direction)

            itemsList.Sort(pc)
            m_bIsSorted = True

        Else
            m_bIsSorted = False

        End If
        ' Reset is raised on both branches so bound controls re-read the whole list.
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))


    End Sub

    Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
        Get
            Return m_SortProperty

        End Get

    End Property

    Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
        Get
            Return m_SortDirection

        End Get

    End Property

#Region "IBindingListView Members"
    Public Sub ApplySort(ByVal sorts As System.ComponentModel.ListSortDescriptionCollection) Implements System.ComponentModel.IBindingListView.ApplySort

    End Sub

    Public Property Filter() As String Implements System.ComponentModel.IBindingListView.Filter
        Get
            Return m_strFilter
        End Get
        Set(ByVal value As String)
            ' The text is stored before dispatch. A Nothing or empty value restores every item,
            ' and any other value filters the current view, so consecutive filters narrow the
            ' result further.
            m_strFilter = value
            If String.IsNullOrEmpty(value) Then
                RemoveFilter()
            Else
                DoFilter()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Refilling from m_lstOriginal restores insertion order and drops any sort applied to the view.
    ''' </summary>
    Public Sub RemoveFilter() Implements System.ComponentModel.IBindingListView.RemoveFilter
        m_bIsFiltered = False
        FillList(m_lstOriginal)

    End Sub

    Public ReadOnly Property SortDescriptions() As System.ComponentModel.ListSortDescriptionCollection Implements System.ComponentModel.IBindingListView.SortDescriptions
        Get
            Return Nothing

        End Get
    End Property

    Public ReadOnly Property SupportsAdvancedSorting() As Boolean Implements System.ComponentModel.IBindingListView.SupportsAdvancedSorting
        Get
            Return True

        End Get
    End Property

    Public ReadOnly Property SupportsFiltering() As Boolean Implements System.ComponentModel.IBindingListView.SupportsFiltering
        Get
            Return True

        End Get
    End Property

#End Region

    Private Sub FillList(ByVal lst As List(Of T))
        ' FillList writes to the inner Items collection directly, bypassing InsertItem and
        ' RemoveItem and their per-item events, so m_lstOriginal is untouched and the single Reset
        ' below is the only notice bound controls get.
        filtering = True
        ' Removing from the end means no remaining element shifts on each RemoveAt.
        For i As Integer = Items.Count - 1 To 0 Step -1

            Items.RemoveAt(i)
        Next

        Dim val As T
        For Each val In lst
            Me.Items.Add(val)
        Next
        filtering = False
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))

    End Sub

    Private Sub DoFilter()
        ' FindAll builds a separate list before FillList clears Items, so the source is not
        ' emptied while it is being copied.
        FillList(CType(Items, List(Of T)).FindAll(AddressOf FindFilter))
    End Sub

    Private Function FindFilter(ByVal value As T) As Boolean

    End Function

    ''' <summary>
    ''' Unknown operator strings, "=" included, fall through to equality. "contains" matches on
    ''' number text, e.g. 1234 contains 23 gives True.
    ''' </summary>
    Public Function NumCompare(ByVal strType As String, ByVal propval As Double, ByVal compareval As Double) As Boolean
        Select Case strType
            Case "contains"
                Return propval.ToString.Contains(compareval.ToString)
            Case ">"
                Return (propval > compareval)
            Case "<"
                Return (propval < compareval)
            Case ">="
                Return (propval >= compareval)
            Case "<="
                Return (propval <= compareval)
            Case "<>"
                Return Not (propval = compareval)
            Case Else
                Return (propval = compareval)
        End Select
    End Function

    ''' <summary>
    ''' Unknown operators give False. "like" and "contains" turn both dates into text implicitly,
    ''' and a Like failure is caught and answered by plain equality.
    ''' </summary>
    Public Function DateCompare(ByVal strtype As String, ByVal propval As DateTime, ByVal compareval As DateTime) As Boolean
        Select Case strtype
            Case "="
                Return (propval = compareval)
            Case "like"
                Try
                    Return propval Like compareval
                Catch
                    Return (propval = compareval)
                End Try
            Case "contains"
                Return LCase(propval).Contains(LCase(compareval))
            Case ">"
                Return (propval > compareval)
            Case "<"
                Return (propval < compareval)
            Case ">="
                Return (propval >= compareval)
            Case "<="
                Return (propval <= compareval)
            Case "<>"
                Return Not (propval = compareval)
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' The comparison operators follow the project's Option Compare setting. "contains" lowercases
    ''' both sides and gives False for a Nothing propval. An invalid Like pattern throws, and the
    ''' catch falls back to equality.
    ''' </summary>
    Public Function StringCompare(ByVal strtype As String, ByVal propval As String, ByVal compareval As String) As Boolean
        Select Case strtype
            Case "="
                Return (propval = compareval)
            Case "like"
                Try
                    Return propval Like compareval
                Catch
                    Return (propval = compareval)
                End Try
            Case "contains"
                If Not propval Is Nothing Then
                    Return (LCase(propval).Contains(LCase(compareval)))
                Else
                    Return False
                End If
            Case ">"
                Return (propval > compareval)
            Case "<"
                Return (propval < compareval)
            Case ">="
                Return (propval >= compareval)
            Case "<="
                Return (propval <= compareval)
            Case "<>"

                Return Not (propval = compareval)
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' One empty collection is shared by every GetItemProperties call, so binding sees the same
    ''' property set each time.
    ''' </summary>
    Dim pdc As New PropertyDescriptorCollection(New PropertyDescriptor() {})

    Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
        Return pdc
    End Function

    Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        Return "Smart List"
    End Function

End Class

''' <summary>
''' Orders items of T by one property in one direction; ApplySortCore hands it to List.Sort.
''' </summary>
Public Class PropertyComparer(Of T)
    Inherits Comparer(Of T)


    Private _property As PropertyDescriptor
    Private _direction As ListSortDirection


    Public Sub New(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection)
        Me._property = [property]
        Me._direction = direction


    End Sub

#Region "IComparer Members"


    ''' <summary>
    ''' Both values are read by the descriptor's name, and the direction chooses the ascending
    ''' helper or its negation.
    ''' </summary>
    Public Overrides Function Compare(ByVal xWord As T, ByVal yWord As T) As Integer
        Dim xValue As Object = GetPropertyValue(xWord, Me._property.Name)
        Dim yValue As Object = GetPropertyValue(yWord, Me._property.Name)


        If Me._direction = ListSortDirection.Ascending Then
            Return CompareAscending(xValue, yValue)

        Else
            Return CompareDescending(xValue, yValue)

        End If

    End Function


    ''' <summary>
    ''' These are overloads, not overrides; List.Sort calls only Compare.
    ''' </summary>
    Public Overloads Function Equals(ByVal xWord As T, ByVal yWord As T) As Boolean
        Return xWord.Equals(yWord)

    End Function


    Public Overloads Function GetHashCode(ByVal obj As T) As Integer
        Return obj.GetHashCode()

    End Function
#End Region

    ' Compare the property values of two members in ascending order
    Private Function CompareAscending(ByVal xValue As Object, ByVal yValue As Object) As Integer
        ' Equal values give 0 first. Two numeric values compare as Decimal, e.g. 9 against 10
        ' gives -1 where text order would put "10" first. Any other pair compares by ToString
        ' text.
        Dim result As Integer

        If xValue.Equals(yValue) Then

            result = 0

        ElseIf IsNumeric(xValue) AndAlso IsNumeric(yValue) Then

            result = CDec(xValue).CompareTo(CDec(yValue))
        Else

            result = xValue.ToString().CompareTo(yValue.ToString())


        End If
        Return result

    End Function

    ' Compare the property values of two members in descending order
    Private Function CompareDescending(ByVal xValue As Object, ByVal yValue As Object) As Integer
        ' Negating the ascending result reverses the order, and 0 stays 0.
        Return CompareAscending(xValue, yValue) * -1

    End Function

    Private Function GetPropertyValue(ByVal value As T, ByVal [property] As String) As Object
        Return ""
    End Function

End Class
