' Stand-in for the data side shared by Infragistics' UltraGrid and UltraCombo: binds the DataSource
' (IList, IListSource such as a DataTable, BindingSource, ITypedList), follows the list's changes and
' keeps the bands, columns and arranged rows that both controls and the exporters read.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Binds the data source to a list and builds the band columns from the properties of its
    ''' items. DataBind and the list's change events call InvalidateRows, which clears the arranged
    ''' rows so that Rows rebuilds them on the next read, reusing row objects matched to their items
    ''' by reference. BeginInit holds off binding until EndInit. BuildLines flattens the arranged
    ''' rows into the lines that views and exports read.
    ''' </summary>
    Public MustInherit Class UltraGridBase
        Inherits Control
        Implements ISupportInitialize

        Private _dataSource As Object
        Private _list As IList
        Private _rows As RowsCollection
        Private _rowCache As New Dictionary(Of Object, UltraGridRow)(New ReferenceComparer)
        Private _initializing As Boolean

        Public Sub New()
            DisplayLayout = New UltraGridLayout(Me)
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                If Not _initializing Then DataBind()
            End Set
        End Property

        ''' <summary>The bound list (a DataTable gives its DefaultView), or Nothing.</summary>
        Friend ReadOnly Property List As IList
            Get
                Return _list
            End Get
        End Property

        ''' <summary>Reads the data source again: its list, its properties (the columns) and its rows.</summary>
        Public Sub DataBind()
            Dim old = TryCast(_list, IBindingList)
            If old IsNot Nothing Then RemoveHandler old.ListChanged, AddressOf OnListChanged
            _list = Nothing
            If _dataSource IsNot Nothing Then
                Dim found = ListBindingHelper.GetList(_dataSource)
                _list = TryCast(found, IList)
                If _list Is Nothing AndAlso TypeOf found Is IEnumerable Then _list = New ArrayList(DirectCast(found, IEnumerable).Cast(Of Object)().ToList())
            End If
            Dim bindable = TryCast(_list, IBindingList)
            If bindable IsNot Nothing Then AddHandler bindable.ListChanged, AddressOf OnListChanged
            BindColumns()
            InvalidateRows()
        End Sub

        Private Function GetItemProperties(ByVal accessors As PropertyDescriptor()) As PropertyDescriptorCollection
            If _dataSource Is Nothing Then Return Nothing
            Dim typed = TryCast(ListBindingHelper.GetList(_dataSource), ITypedList)
            If typed Is Nothing Then typed = TryCast(_dataSource, ITypedList)
            If typed IsNot Nothing Then Return typed.GetItemProperties(accessors)
            If accessors Is Nothing Then Return ListBindingHelper.GetListItemProperties(_list)
            ' A child band: the properties of the child list's items (its indexer's type).
            Dim indexer = accessors.Last.PropertyType.GetProperty("Item", New Type() {GetType(Integer)})
            Return If(indexer Is Nothing, Nothing, TypeDescriptor.GetProperties(indexer.PropertyType))
        End Function

        ''' <summary>Band 0 from the list's properties; a child band from each child-list property.</summary>
        Private Sub BindColumns()
            Dim band = DisplayLayout.Bands(0)
            band.Bind(GetItemProperties(Nothing))
            For Each column In band.Columns.Where(Function(c) c.IsChaptered AndAlso c.PropertyDescriptor IsNot Nothing).ToList()
                Dim child = DisplayLayout.Bands(column.Key)
                If child Is Nothing Then
                    child = New UltraGridBand(column.Key, 0)
                    DisplayLayout.Bands.Add(child)
                End If
                If child IsNot band Then child.Bind(GetItemProperties(New PropertyDescriptor() {column.PropertyDescriptor}))
            Next
        End Sub

        Private Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            If e.ListChangedType = ListChangedType.Reset OrElse e.ListChangedType = ListChangedType.PropertyDescriptorAdded OrElse
               e.ListChangedType = ListChangedType.PropertyDescriptorDeleted OrElse e.ListChangedType = ListChangedType.PropertyDescriptorChanged Then
                SyncColumns()
            End If
            InvalidateRows()
        End Sub

        ''' <summary>
        ''' After a reset the columns stay (with their sort, filters and totals) when the list still
        ''' has the same properties; otherwise they are built again.
        ''' </summary>
        Private Sub SyncColumns()
            Dim pds = If(GetItemProperties(Nothing), New PropertyDescriptorCollection(Nothing))
            Dim bound = DisplayLayout.Bands(0).Columns.Where(Function(c) c.PropertyDescriptor IsNot Nothing).ToList()
            Dim names = Function(list As IEnumerable(Of String)) String.Join(vbLf, list.OrderBy(Function(n) n, StringComparer.Ordinal))
            If names(pds.Cast(Of PropertyDescriptor)().Select(Function(pd) pd.Name)) <> names(bound.Select(Function(c) c.PropertyDescriptor.Name)) Then
                BindColumns()
                Return
            End If
            Dim unused = pds.Cast(Of PropertyDescriptor)().ToList()
            For Each c In bound
                Dim pd = unused.First(Function(x) x.Name = c.PropertyDescriptor.Name)
                unused.Remove(pd)
                c.PropertyDescriptor = pd
            Next
        End Sub

        ''' <summary>The top rows in display order (group-by rows when grouped).</summary>
        Public ReadOnly Property Rows As RowsCollection
            Get
                If _rows Is Nothing Then _rows = ArrangeRows()
                Return _rows
            End Get
        End Property

        ''' <summary>Every data row of band 0, filtered out or not.</summary>
        Friend Function DataRows() As IEnumerable(Of UltraGridRow)
            Dim unused = Rows
            Return _rowCache.Values
        End Function

        Private Function ArrangeRows() As RowsCollection
            Dim band = DisplayLayout.Bands(0)
            Dim rows As New List(Of UltraGridRow)
            Dim cache As New Dictionary(Of Object, UltraGridRow)(New ReferenceComparer)
            If _list IsNot Nothing Then
                For i As Integer = 0 To _list.Count - 1
                    Dim item = _list(i)
                    Dim row As UltraGridRow = Nothing
                    If item Is Nothing OrElse Not _rowCache.TryGetValue(item, row) OrElse row.Band IsNot band OrElse cache.ContainsKey(item) Then
                        row = New UltraGridRow(band, item, _list)
                    End If
                    row.ListIndex = i
                    If item IsNot Nothing AndAlso Not cache.ContainsKey(item) Then cache.Add(item, row)
                    rows.Add(row)
                Next
            End If
            _rowCache = cache
            Return band.Arrange(rows, DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy)
        End Function

        ''' <summary>The list, sort, filters or grouping changed: rows are arranged again when next read.</summary>
        Friend Sub InvalidateRows()
            _rows = Nothing
            InvalidateView()
        End Sub

        ''' <summary>Something shown changed; the control redraws itself from the rows.</summary>
        Friend Overridable Sub InvalidateView()
        End Sub

        ''' <summary>Removes the rows' items from their lists.</summary>
        Friend Overridable Function DeleteRows(ByVal rows As UltraGridRow(), ByVal displayPrompt As Boolean) As Boolean
            ' displayPrompt is ignored in this stub, so the items are removed without asking,
            ' unlike UltraGrid's DeleteSelectedRows, which shows a confirmation prompt when
            ' displayPrompt is True.
            For Each r In rows
                r.OwnerList.Remove(r.ListObject)
            Next
            InvalidateRows()
            Return rows.Length > 0
        End Function

        ''' <summary>
        ''' The lines a view or export shows: data rows and group-by rows in order (filtered-out
        ''' rows left out), child band rows under their parent row, the new-row template and the totals.
        ''' </summary>
        Friend Function BuildLines(ByVal withAddRow As Boolean) As List(Of GridLine)
            Dim lines As New List(Of GridLine)
            Dim band = DisplayLayout.Bands(0)
            Dim multiBand = DisplayLayout.ViewStyle = ViewStyle.MultiBand
            AddLines(lines, Rows, 0, multiBand)
            If withAddRow Then
                Dim template As New GridLine(LineKind.AddNew, Nothing, band, 0)
                template.Columns.AddRange(band.VisibleColumns())
                template.Texts.AddRange(template.Columns.Select(Function(c) ""))
                lines.Add(template)
            End If
            If band.Summaries.Count > 0 Then
                Dim summary As New GridLine(LineKind.Summary, Nothing, band, 0)
                Dim rows = Me.Rows.GetFilteredInNonGroupByRows()
                For Each c In band.VisibleColumns()
                    summary.Texts.Add(String.Join("  ", band.Summaries.Where(Function(s) s.SourceColumn Is c).Select(Function(s) s.GetText(rows))))
                Next
                Dim caption = If(band.SummaryFooterCaption, "").Replace("[GROUPBYROWVALUE]", "").Trim()
                If summary.Texts.Count > 0 AndAlso summary.Texts(0) = "" Then summary.Texts(0) = caption
                lines.Add(summary)
            End If
            Return lines
        End Function

        Private Sub AddLines(ByVal lines As List(Of GridLine), ByVal rows As RowsCollection, ByVal depth As Integer, ByVal multiBand As Boolean)
            For Each r In rows
                If r.Hidden Then Continue For
                If r.IsGroupByRow Then
                    Dim g As New GridLine(LineKind.GroupBy, r, r.Band, depth)
                    g.Texts.Add(DirectCast(r, UltraGridGroupByRow).Description)
                    lines.Add(g)
                    AddLines(lines, DirectCast(r, UltraGridGroupByRow).Rows, depth + 1, multiBand)
                    Continue For
                End If
                Dim line As New GridLine(LineKind.Data, r, r.Band, depth)
                For Each c In r.Band.VisibleColumns()
                    line.Columns.Add(c)
                    line.Texts.Add(If(c.Style = ColumnStyle.Button AndAlso r.Cells(c).Text = "", If(c.NullText, ""), r.Cells(c).Text))
                Next
                lines.Add(line)
                If Not multiBand Then Continue For
                For Each child In r.GetChildRows()
                    If child.Value.VisibleRowCount = 0 Then Continue For
                    Dim header As New GridLine(LineKind.BandHeader, Nothing, child.Key, depth + 1)
                    header.Texts.AddRange(child.Key.VisibleColumns().Select(Function(c) c.Header.Caption))
                    lines.Add(header)
                    AddLines(lines, child.Value, depth + 1, False)
                Next
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            DataBind()
        End Sub

        Private Class ReferenceComparer
            Implements IEqualityComparer(Of Object)

            Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                Return x Is y
            End Function

            Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                Return RuntimeHelpers.GetHashCode(obj)
            End Function
        End Class
    End Class

    Friend Enum LineKind
        Data
        GroupBy
        BandHeader
        AddNew
        Summary
    End Enum

    ''' <summary>One shown line: its kind, row, band, nesting depth, and cell columns and texts.</summary>
    Friend Class GridLine
        Public ReadOnly Kind As LineKind
        Public ReadOnly Row As UltraGridRow
        Public ReadOnly Band As UltraGridBand
        Public ReadOnly Depth As Integer
        Public ReadOnly Columns As New List(Of UltraGridColumn)
        Public ReadOnly Texts As New List(Of String)

        Public Sub New(ByVal kind As LineKind, ByVal row As UltraGridRow, ByVal band As UltraGridBand, ByVal depth As Integer)
            Me.Kind = kind
            Me.Row = row
            Me.Band = band
            Me.Depth = depth
        End Sub
    End Class

End Namespace
