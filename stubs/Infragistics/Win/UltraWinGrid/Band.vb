' Stand-in for a grid band of Infragistics.Win.UltraWinGrid: its columns (built from the bound list's
' property descriptors, plus the ones the designer laid out), sorted and group-by columns, summaries
' computed from the rows, and column filters that really filter the rows.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridBand
        Private ReadOnly _key As String

        Public Sub New(ByVal key As String, ByVal parentIndex As Integer)
            _key = key
            Me.ParentIndex = parentIndex
            Columns = New ColumnsCollection(Me)
            SortedColumns = New SortedColumnsCollection(Me)
            Summaries = New SummariesCollection(Me)
            ColumnFilters = New ColumnFiltersCollection(Me)
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property Columns As ColumnsCollection
        Public ReadOnly Property SortedColumns As SortedColumnsCollection
        Public ReadOnly Property Summaries As SummariesCollection
        Public ReadOnly Property ColumnFilters As ColumnFiltersCollection

        ''' <summary>Caption of the totals row; "[GROUPBYROWVALUE]" stands for the group's value.</summary>
        Public Property SummaryFooterCaption As String

        Friend ReadOnly ParentIndex As Integer
        Friend Layout As UltraGridLayout

        ''' <summary>Tells the grid that rows (sort, filter) or only the view must be rebuilt.</summary>
        Friend Sub Changed(ByVal rows As Boolean)
            If Layout Is Nothing Then Return
            If rows Then Layout.Grid.InvalidateRows() Else Layout.Grid.InvalidateView()
        End Sub

        ''' <summary>The shown columns, in VisiblePosition order: not hidden and not child lists.</summary>
        Friend Function VisibleColumns() As List(Of UltraGridColumn)
            Return Columns.Where(Function(c) Not c.Hidden AndAlso Not c.IsChaptered) _
                          .OrderBy(Function(c) c.Header.VisiblePosition).ThenBy(Function(c) c.Index).ToList()
        End Function

        Friend Sub Bind(ByVal pds As PropertyDescriptorCollection)
            Columns.Bind(pds)
            SortedColumns.Prune()
            Summaries.Prune()
            ColumnFilters.Prune()
        End Sub

        ''' <summary>
        ''' Marks filtered-out rows, sorts (group-by columns first) and, when grouping applies,
        ''' builds the group-by rows.
        ''' </summary>
        Friend Function Arrange(ByVal rows As List(Of UltraGridRow), ByVal grouping As Boolean) As RowsCollection
            For Each r In rows
                r.IsFilteredOut = Not ColumnFilters.Passes(r)
            Next
            Dim sorts = SortedColumns.ToList()
            Dim arr = rows.ToArray()
            Array.Sort(arr, Function(a, b)
                                For Each c In sorts
                                    Dim d = CompareValues(a.Cells(c).Value, b.Cells(c).Value)
                                    If d <> 0 Then Return If(c.SortIndicator = SortIndicator.Descending, -d, d)
                                Next
                                Return a.ListIndex.CompareTo(b.ListIndex)
                            End Function)
            Dim groups = sorts.Where(Function(c) c.IsGroupByColumn).ToList()
            If grouping AndAlso groups.Count > 0 Then Return MakeGroups(arr.ToList(), groups, 0)
            Return New RowsCollection(arr)
        End Function

        Private Function MakeGroups(ByVal rows As List(Of UltraGridRow), ByVal groups As List(Of UltraGridColumn), ByVal level As Integer) As RowsCollection
            Dim column = groups(level)
            Dim result As New List(Of UltraGridRow)
            Dim i As Integer = 0
            While i < rows.Count
                Dim value As Object = rows(i).Cells(column).Value
                Dim members As New List(Of UltraGridRow)
                While i < rows.Count AndAlso CompareValues(rows(i).Cells(column).Value, value) = 0
                    members.Add(rows(i))
                    i += 1
                End While
                Dim children = If(level + 1 < groups.Count, MakeGroups(members, groups, level + 1), New RowsCollection(members))
                result.Add(New UltraGridGroupByRow(Me, column, value, children))
            End While
            Return New RowsCollection(result)
        End Function

        ''' <summary>Orders values: empty first, then by type (numbers, dates...), else by text.</summary>
        Friend Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
            Dim aNull = a Is Nothing OrElse TypeOf a Is DBNull
            Dim bNull = b Is Nothing OrElse TypeOf b Is DBNull
            If aNull OrElse bNull Then Return If(aNull, 0, 1) - If(bNull, 0, 1)
            If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return DirectCast(a, IComparable).CompareTo(b)
            If IsNumber(a) AndAlso IsNumber(b) Then Return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b))
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase)
        End Function

        Friend Shared Function IsNumber(ByVal value As Object) As Boolean
            Select Case Type.GetTypeCode(If(value Is Nothing, Nothing, value.GetType()))
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
            End Select
            Return False
        End Function
    End Class

    ''' <summary>The columns, sorted columns or totals of a band: read-only outside, kept by the band.</summary>
    Public MustInherit Class BandList(Of T)
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of T)

        Friend ReadOnly Band As UltraGridBand
        Friend ReadOnly Members As List(Of T)

        Friend Sub New(ByVal band As UltraGridBand)
            MyBase.New(New List(Of T))
            Me.Band = band
            Members = DirectCast(Items, List(Of T))
        End Sub
    End Class

    ''' <summary>
    ''' In this stub, columns come only from AddRange or from binding, because the list is read-only
    ''' outside the band. The Infragistics ColumnsCollection also has Add(key) for adding unbound
    ''' columns in code, which this stub does not offer.
    ''' </summary>
    Public Class ColumnsCollection
        Inherits BandList(Of UltraGridColumn)

        Friend Sub New(ByVal band As UltraGridBand)
            MyBase.New(band)
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal key As String) As UltraGridColumn
            Get
                Dim column = Find(key)
                If column Is Nothing Then Throw New ArgumentException("Key not found: " & key, "key")
                Return column
            End Get
        End Property

        ''' <summary>Columns laid out by the designer; they keep their settings across bindings.</summary>
        Public Sub AddRange(ByVal columns As Object())
            For Each c As UltraGridColumn In columns
                c.FromDesigner = True
                Members.Add(c)
            Next
            Reindex()
        End Sub

        Friend Function Find(ByVal key As String) As UltraGridColumn
            Return Members.Find(Function(c) String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Designer columns take the descriptor of their key; each other descriptor gets a new
        ''' column, and columns of an earlier binding go.
        ''' </summary>
        Friend Sub Bind(ByVal pds As PropertyDescriptorCollection)
            Members.RemoveAll(Function(c) Not c.FromDesigner)
            For Each c In Members
                c.PropertyDescriptor = Nothing
            Next
            If pds IsNot Nothing Then
                For Each pd As PropertyDescriptor In pds
                    Dim c = Members.Find(Function(x) x.FromDesigner AndAlso x.PropertyDescriptor Is Nothing AndAlso String.Equals(x.Key, pd.Name, StringComparison.OrdinalIgnoreCase))
                    If c Is Nothing Then
                        c = New UltraGridColumn(pd.Name)
                        c.Header.VisiblePosition = Members.Count
                        Members.Add(c)
                    End If
                    c.PropertyDescriptor = pd
                Next
            End If
            Reindex()
        End Sub

        Private Sub Reindex()
            For i As Integer = 0 To Members.Count - 1
                Members(i).Index = i
                Members(i).Band = Band
            Next
        End Sub
    End Class

    Public Class ColumnHeader
        Private _caption As String

        Friend Sub New(ByVal column As UltraGridColumn)
            Me.Column = column
        End Sub

        Public ReadOnly Property Column As UltraGridColumn
        Public Property Appearance As New Appearance
        Public Property ToolTipText As String
        Public Property VisiblePosition As Integer

        ''' <summary>The set caption, else the bound property's display name, else the key.</summary>
        Public Property Caption As String
            Get
                If _caption IsNot Nothing Then Return _caption
                If Column.PropertyDescriptor IsNot Nothing Then Return Column.PropertyDescriptor.DisplayName
                Return Column.Key
            End Get
            Set(ByVal value As String)
                _caption = value
                If Column.Band IsNot Nothing Then Column.Band.Changed(False)
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Private _key As String
        Private _width As Integer = 100
        Private _hidden As Boolean
        Private _sortIndicator As SortIndicator

        Public Sub New(ByVal key As String)
            _key = key
            Header = New ColumnHeader(Me)
        End Sub

        ''' <summary>The designer's form for unbound columns; the number is not used.</summary>
        Public Sub New(ByVal key As String, ByVal index As Integer)
            Me.New(key)
        End Sub

        Public Property Key As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property

        Public Property Index As Integer
            Get
                Return _Index
            End Get
            Friend Set(ByVal value As Integer)
                _Index = value
            End Set
        End Property
        Private _Index As Integer

        Public Property Band As UltraGridBand
            Get
                Return _Band
            End Get
            Friend Set(ByVal value As UltraGridBand)
                _Band = value
            End Set
        End Property
        Private _Band As UltraGridBand

        Public Property PropertyDescriptor As PropertyDescriptor
            Get
                Return _PropertyDescriptor
            End Get
            Friend Set(ByVal value As PropertyDescriptor)
                _PropertyDescriptor = value
            End Set
        End Property
        Private _PropertyDescriptor As PropertyDescriptor

        Public ReadOnly Property Header As ColumnHeader
        Public Property CellAppearance As New Appearance
        Public Property CellMultiLine As DefaultableBoolean
        Public Property EditorControl As Control
        Public Property Nullable As Nullable
        Public Property AutoEdit As Boolean = True
        Public Property ButtonDisplayStyle As ButtonDisplayStyle
        Public Property Style As ColumnStyle
        Public Property Format As String
        Public Property NullText As String

        Friend FromDesigner As Boolean

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
                If Band IsNot Nothing Then Band.Changed(False)
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return _hidden
            End Get
            Set(ByVal value As Boolean)
                _hidden = value
                If Band IsNot Nothing Then Band.Changed(False)
            End Set
        End Property

        Public ReadOnly Property IsGroupByColumn As Boolean
            Get
                Return _IsGroupByColumn
            End Get
        End Property
        Private _IsGroupByColumn As Boolean

        ''' <summary>Setting a direction sorts by this column; None takes it out of the sort.</summary>
        Public Property SortIndicator As SortIndicator
            Get
                Return _sortIndicator
            End Get
            Set(ByVal value As SortIndicator)
                If Band Is Nothing Then
                    _sortIndicator = value
                ElseIf value = SortIndicator.Ascending OrElse value = SortIndicator.Descending Then
                    Band.SortedColumns.Add(Me, value = SortIndicator.Descending, IsGroupByColumn)
                Else
                    Band.SortedColumns.Remove(Me)
                    _sortIndicator = value
                End If
            End Set
        End Property

        Friend Sub SetSort(ByVal indicator As SortIndicator, ByVal groupBy As Boolean)
            _sortIndicator = indicator
            _IsGroupByColumn = groupBy
        End Sub

        Public ReadOnly Property DataType As Type
            Get
                Return If(PropertyDescriptor Is Nothing, GetType(String), PropertyDescriptor.PropertyType)
            End Get
        End Property

        ''' <summary>A column holding a list of child rows (a child band), not a value.</summary>
        Friend ReadOnly Property IsChaptered As Boolean
            Get
                Dim t = DataType
                Return t IsNot GetType(String) AndAlso t IsNot GetType(Byte()) AndAlso
                       (GetType(IList).IsAssignableFrom(t) OrElse GetType(IListSource).IsAssignableFrom(t))
            End Get
        End Property

        Friend ReadOnly Property IsCheckBox As Boolean
            Get
                Return Style = ColumnStyle.CheckBox OrElse (Style = ColumnStyle.Default AndAlso DataType Is GetType(Boolean))
            End Get
        End Property

        ''' <summary>
        ''' The text a cell shows: NullText for empty values, the editor's item text, or the value
        ''' formatted by Format (or by the date/time/currency style).
        ''' </summary>
        Friend Function GetText(ByVal value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return If(NullText, "")
            Dim editor = TryCast(EditorControl, Infragistics.Win.UltraWinEditors.UltraComboEditor)
            If editor IsNot Nothing Then
                For Each item In editor.Items
                    If Object.Equals(item.DataValue, value) Then Return item.DisplayText
                Next
                Return New ValueListItem(editor.Items, value, Nothing).DisplayText
            End If
            Dim fmt As String = Format
            If String.IsNullOrEmpty(fmt) Then
                Select Case Style
                    Case ColumnStyle.Date : fmt = "d"
                    Case ColumnStyle.DateTime : fmt = "g"
                    Case ColumnStyle.Time : fmt = "t"
                    Case ColumnStyle.Currency : fmt = "C"
                End Select
            End If
            If Not String.IsNullOrEmpty(fmt) AndAlso TypeOf value Is IFormattable Then
                Try
                    Return DirectCast(value, IFormattable).ToString(fmt, Globalization.CultureInfo.CurrentCulture)
                Catch ex As FormatException
                End Try
            End If
            Return value.ToString()
        End Function
    End Class

    ''' <summary>The sort of a band; group-by columns always come first.</summary>
    Public Class SortedColumnsCollection
        Inherits BandList(Of UltraGridColumn)

        Friend Sub New(ByVal band As UltraGridBand)
            MyBase.New(band)
        End Sub

        Public Function Add(ByVal key As String, ByVal descending As Boolean, Optional ByVal groupBy As Boolean = False) As UltraGridColumn
            Return Add(Band.Columns(key), descending, groupBy)
        End Function

        Public Function Add(ByVal column As UltraGridColumn, ByVal descending As Boolean, Optional ByVal groupBy As Boolean = False) As UltraGridColumn
            column.SetSort(If(descending, SortIndicator.Descending, SortIndicator.Ascending), groupBy)
            If Not Members.Contains(column) Then Members.Add(column)
            Dim ordered = Members.OrderBy(Function(c) If(c.IsGroupByColumn, 0, 1)).ToList()
            Members.Clear()
            Members.AddRange(ordered)
            Band.Changed(True)
            Return column
        End Function

        Public Sub Clear()
            For Each c In Members
                c.SetSort(SortIndicator.None, False)
            Next
            Members.Clear()
            Band.Changed(True)
        End Sub

        Public Sub Remove(ByVal column As UltraGridColumn)
            column.SetSort(SortIndicator.None, False)
            Members.Remove(column)
            Band.Changed(True)
        End Sub

        Friend Sub Prune()
            Members.RemoveAll(Function(c) Not Band.Columns.Contains(c))
        End Sub
    End Class

    Public Class SummariesCollection
        Inherits BandList(Of SummarySettings)

        Friend Sub New(ByVal band As UltraGridBand)
            MyBase.New(band)
        End Sub

        Public Function Add(ByVal key As String, ByVal summaryType As SummaryType, ByVal sourceColumn As UltraGridColumn) As SummarySettings
            Dim s As New SummarySettings(key, summaryType, sourceColumn)
            Members.Add(s)
            Band.Changed(False)
            Return s
        End Function

        Friend Sub Remove(ByVal summary As SummarySettings)
            Members.Remove(summary)
            Band.Changed(False)
        End Sub

        Friend Sub Prune()
            Members.RemoveAll(Function(s) Not Band.Columns.Contains(s.SourceColumn))
        End Sub
    End Class

    ''' <summary>A total of one column, computed from the filtered-in rows.</summary>
    Public Class SummarySettings
        Friend Sub New(ByVal key As String, ByVal summaryType As SummaryType, ByVal sourceColumn As UltraGridColumn)
            Me.Key = key
            Me.SummaryType = summaryType
            Me.SourceColumn = sourceColumn
            DisplayFormat = summaryType.ToString() & If(summaryType = SummaryType.Sum OrElse summaryType = SummaryType.Average, " = {0:#,##0.##}", " = {0}")
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property SummaryType As SummaryType
        Public ReadOnly Property SourceColumn As UltraGridColumn
        Public Property DisplayFormat As String

        Friend Function Compute(ByVal rows As IEnumerable(Of UltraGridRow)) As Object
            Dim values = rows.Select(Function(r) r.Cells(SourceColumn).Value) _
                             .Where(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull).ToList()
            Select Case SummaryType
                Case SummaryType.Count
                    Return rows.Count()
                Case SummaryType.Minimum
                    Return values.OrderBy(Function(v) v, Comparer(Of Object).Create(AddressOf UltraGridBand.CompareValues)).FirstOrDefault()
                Case SummaryType.Maximum
                    Return values.OrderBy(Function(v) v, Comparer(Of Object).Create(AddressOf UltraGridBand.CompareValues)).LastOrDefault()
            End Select
            Dim total As Decimal = 0
            Dim n As Integer = 0
            For Each v In values
                Dim d As Decimal
                If Decimal.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
                    total += d
                    n += 1
                End If
            Next
            If SummaryType = SummaryType.Average Then Return If(n = 0, 0D, total / n)
            Return total
        End Function

        Friend Function GetText(ByVal rows As IEnumerable(Of UltraGridRow)) As String
            Try
                Return String.Format(DisplayFormat, Compute(rows))
            Catch ex As FormatException
                Return Convert.ToString(Compute(rows))
            End Try
        End Function
    End Class

    ''' <summary>One part per column of a band (a row's cells, a band's filters), made when first asked for.</summary>
    Public MustInherit Class PerColumnCollection(Of T)
        Implements IEnumerable(Of T)

        Private ReadOnly _band As UltraGridBand
        Private ReadOnly _make As Func(Of UltraGridColumn, T)
        Friend ReadOnly Parts As New Dictionary(Of UltraGridColumn, T)

        Friend Sub New(ByVal band As UltraGridBand, ByVal make As Func(Of UltraGridColumn, T))
            _band = band
            _make = make
        End Sub

        Default Public ReadOnly Property Item(ByVal column As UltraGridColumn) As T
            Get
                Dim part As T = Nothing
                If Not Parts.TryGetValue(column, part) Then
                    part = _make(column)
                    Parts.Add(column, part)
                End If
                Return part
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As T
            Get
                Return Item(_band.Columns(key))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _band.Columns.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _band.Columns.Select(Function(c) Item(c)).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ColumnFiltersCollection
        Inherits PerColumnCollection(Of ColumnFilter)

        Private ReadOnly _band As UltraGridBand

        Friend Sub New(ByVal band As UltraGridBand)
            MyBase.New(band, Function(c) New ColumnFilter(c))
            _band = band
        End Sub

        Friend Function Passes(ByVal row As UltraGridRow) As Boolean
            Return Parts.Values.All(Function(f) f.Passes(row))
        End Function

        Friend Sub Prune()
            For Each c In Parts.Keys.Where(Function(k) Not _band.Columns.Contains(k)).ToList()
                Parts.Remove(c)
            Next
        End Sub
    End Class

    Public Class ColumnFilter
        Private _logicalOperator As FilterLogicalOperator

        Friend Sub New(ByVal column As UltraGridColumn)
            Me.Column = column
            FilterConditions = New FilterConditionsCollection(Me)
        End Sub

        Public ReadOnly Property Column As UltraGridColumn
        Public ReadOnly Property FilterConditions As FilterConditionsCollection

        ''' <summary>And: a row must meet every condition; Or: any one of them.</summary>
        Public Property LogicalOperator As FilterLogicalOperator
            Get
                Return _logicalOperator
            End Get
            Set(ByVal value As FilterLogicalOperator)
                _logicalOperator = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            If Column.Band IsNot Nothing Then Column.Band.Changed(True)
        End Sub

        Friend Function Passes(ByVal row As UltraGridRow) As Boolean
            If FilterConditions.Count = 0 Then Return True
            If LogicalOperator = FilterLogicalOperator.Or Then Return FilterConditions.Any(Function(c) c.Meets(row.Cells(Column)))
            Return FilterConditions.All(Function(c) c.Meets(row.Cells(Column)))
        End Function
    End Class

    Public Class FilterConditionsCollection
        Inherits System.Collections.ObjectModel.Collection(Of FilterCondition)

        Private ReadOnly _filter As ColumnFilter

        Friend Sub New(ByVal filter As ColumnFilter)
            _filter = filter
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As FilterCondition)
            MyBase.InsertItem(index, item)
            _filter.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            _filter.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _filter.Changed()
        End Sub
    End Class

    Public Class FilterCondition
        Public Sub New(ByVal comparisionOperator As FilterComparisionOperator, ByVal compareValue As Object)
            Me.ComparisionOperator = comparisionOperator
            Me.CompareValue = compareValue
        End Sub

        Public Property ComparisionOperator As FilterComparisionOperator
        Public Property CompareValue As Object

        ''' <summary>
        ''' Compares the cell with CompareValue: by number or date when both read as one, else by
        ''' text, ignoring case. DBNull (or Nothing) stands for an empty cell.
        ''' </summary>
        Friend Function Meets(ByVal cell As UltraGridCell) As Boolean
            Dim value = cell.Value
            Dim empty = value Is Nothing OrElse TypeOf value Is DBNull OrElse cell.Text = ""
            If CompareValue Is Nothing OrElse TypeOf CompareValue Is DBNull Then
                If ComparisionOperator = FilterComparisionOperator.Equals Then Return empty
                If ComparisionOperator = FilterComparisionOperator.NotEquals Then Return Not empty
                Return False
            End If
            Dim text = cell.Text
            Dim target = CompareValue.ToString()
            Select Case ComparisionOperator
                Case FilterComparisionOperator.Equals : Return Compare(value, text) = 0
                Case FilterComparisionOperator.NotEquals : Return Compare(value, text) <> 0
                Case FilterComparisionOperator.LessThan : Return Not empty AndAlso Compare(value, text) < 0
                Case FilterComparisionOperator.LessThanOrEqualTo : Return Not empty AndAlso Compare(value, text) <= 0
                Case FilterComparisionOperator.GreaterThan : Return Not empty AndAlso Compare(value, text) > 0
                Case FilterComparisionOperator.GreaterThanOrEqualTo : Return Not empty AndAlso Compare(value, text) >= 0
                Case FilterComparisionOperator.Like : Return LCase(text) Like LCase(target)
                Case FilterComparisionOperator.NotLike : Return Not LCase(text) Like LCase(target)
                Case FilterComparisionOperator.Match : Return Regex.IsMatch(text, target, RegexOptions.IgnoreCase)
                Case FilterComparisionOperator.DoesNotMatch : Return Not Regex.IsMatch(text, target, RegexOptions.IgnoreCase)
                Case FilterComparisionOperator.StartsWith : Return text.StartsWith(target, StringComparison.CurrentCultureIgnoreCase)
                Case FilterComparisionOperator.DoesNotStartWith : Return Not text.StartsWith(target, StringComparison.CurrentCultureIgnoreCase)
                Case FilterComparisionOperator.EndsWith : Return text.EndsWith(target, StringComparison.CurrentCultureIgnoreCase)
                Case FilterComparisionOperator.DoesNotEndWith : Return Not text.EndsWith(target, StringComparison.CurrentCultureIgnoreCase)
                Case FilterComparisionOperator.Contains : Return text.IndexOf(target, StringComparison.CurrentCultureIgnoreCase) >= 0
                Case Else : Return text.IndexOf(target, StringComparison.CurrentCultureIgnoreCase) < 0
            End Select
        End Function

        Private Function Compare(ByVal value As Object, ByVal text As String) As Integer
            Dim target = CompareValue.ToString()
            Dim number As Double, day As Date
            If UltraGridBand.IsNumber(value) AndAlso Double.TryParse(target, number) Then Return Convert.ToDouble(value).CompareTo(number)
            If TypeOf value Is Date AndAlso Date.TryParse(target, day) Then Return CDate(value).CompareTo(day)
            Return String.Compare(text, target, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

End Namespace
