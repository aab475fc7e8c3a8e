' Stand-in for the rows and cells of Infragistics.Win.UltraWinGrid: a row per item of the bound list,
' group-by rows when grouping, cells that read and write through the columns' property descriptors.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' The rows of one level in display order (sorted; group-by rows when grouped). Filtered-out
    ''' rows stay in the collection but are hidden.
    ''' </summary>
    Public Class RowsCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of UltraGridRow)

        Private _filteredIn As UltraGridRow()

        Friend Sub New(ByVal rows As IEnumerable(Of UltraGridRow))
            MyBase.New(rows.ToList())
            For i As Integer = 0 To Count - 1
                Me(i).Index = i
            Next
        End Sub

        Public ReadOnly Property VisibleRowCount As Integer
            Get
                Return Me.Where(Function(r) Not r.Hidden).Count()
            End Get
        End Property

        Public ReadOnly Property FilteredInNonGroupByRowCount As Integer
            Get
                Return GetFilteredInNonGroupByRows().Length
            End Get
        End Property

        ''' <summary>
        ''' The data rows left by the filters, in display order, from every group level. A rows
        ''' collection is made anew whenever rows change, so the answer is kept.
        ''' </summary>
        Public Function GetFilteredInNonGroupByRows() As UltraGridRow()
            If _filteredIn IsNot Nothing Then Return _filteredIn
            Dim result As New List(Of UltraGridRow)
            For Each r In Me
                If r.IsGroupByRow Then
                    result.AddRange(DirectCast(r, UltraGridGroupByRow).Rows.GetFilteredInNonGroupByRows())
                ElseIf Not r.IsFilteredOut Then
                    result.Add(r)
                End If
            Next
            _filteredIn = result.ToArray()
            Return _filteredIn
        End Function
    End Class

    ''' <summary>
    ''' This stub row has no Selected, Expanded or Activated state of its own and no Update or
    ''' Refresh, unlike the Infragistics row; which rows are selected or current is read back from
    ''' the grid's view.
    ''' </summary>
    Public Class UltraGridRow
        Private _cells As CellsCollection
        Private _appearance As Appearance
        Friend ReadOnly UnboundValues As New Dictionary(Of UltraGridColumn, Object)

        Friend Sub New(ByVal band As UltraGridBand, ByVal listObject As Object, ByVal ownerList As IList)
            Me.Band = band
            Me.ListObject = listObject
            Me.OwnerList = ownerList
        End Sub

        Public ReadOnly Property Band As UltraGridBand
        Public ReadOnly Property ListObject As Object
        ''' <summary>The list the row's item belongs to; deleting the row removes it there.</summary>
        Friend ReadOnly OwnerList As IList
        Friend ParentRow As UltraGridRow
        Friend ListIndex As Integer
        Friend IsFilteredOut As Boolean

        ''' <summary>The position in its rows collection.</summary>
        Public Property Index As Integer
            Get
                Return _Index
            End Get
            Friend Set(ByVal value As Integer)
                _Index = value
            End Set
        End Property
        Private _Index As Integer

        Public Overridable ReadOnly Property Cells As CellsCollection
            Get
                If _cells Is Nothing Then _cells = New CellsCollection(Me)
                Return _cells
            End Get
        End Property

        Public Overridable ReadOnly Property IsGroupByRow As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property Hidden As Boolean
            Get
                Return IsFilteredOut
            End Get
        End Property

        Public ReadOnly Property Appearance As Appearance
            Get
                If _appearance Is Nothing Then _appearance = New Appearance
                Return _appearance
            End Get
        End Property

        ''' <summary>Deletes the row through the grid (events and prompt as for selected rows).</summary>
        Public Function Delete() As Boolean
            Return Band.Layout.Grid.DeleteRows(New UltraGridRow() {Me}, True)
        End Function

        ''' <summary>The rows of each child band (child lists such as a data relation).</summary>
        Friend Function GetChildRows() As List(Of KeyValuePair(Of UltraGridBand, RowsCollection))
            Dim result As New List(Of KeyValuePair(Of UltraGridBand, RowsCollection))
            If Band.Layout Is Nothing Then Return result
            For Each column In Band.Columns.Where(Function(c) c.IsChaptered AndAlso c.PropertyDescriptor IsNot Nothing)
                Dim childBand = Band.Layout.Bands(column.Key)
                Dim list = TryCast(ListBindingHelper.GetList(column.PropertyDescriptor.GetValue(ListObject)), IList)
                If childBand Is Nothing OrElse list Is Nothing OrElse childBand Is Band Then Continue For
                Dim rows As New List(Of UltraGridRow)
                For i As Integer = 0 To list.Count - 1
                    rows.Add(New UltraGridRow(childBand, list(i), list) With {.ListIndex = i, .ParentRow = Me})
                Next
                result.Add(New KeyValuePair(Of UltraGridBand, RowsCollection)(childBand, childBand.Arrange(rows, False)))
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Cannot be expanded or collapsed in this stub, unlike Infragistics, where a group-by row
    ''' folds its child rows away.
    ''' </summary>
    Public Class UltraGridGroupByRow
        Inherits UltraGridRow

        Friend Sub New(ByVal band As UltraGridBand, ByVal column As UltraGridColumn, ByVal value As Object, ByVal rows As RowsCollection)
            MyBase.New(band, Nothing, Nothing)
            Me.Column = column
            Me.Value = value
            Me.Rows = rows
        End Sub

        Public ReadOnly Property Column As UltraGridColumn
        Public ReadOnly Property Value As Object
        Public ReadOnly Property Rows As RowsCollection

        ''' <summary>A group-by row has no cells.</summary>
        Public Overrides ReadOnly Property Cells As CellsCollection
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property IsGroupByRow As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Hidden As Boolean
            Get
                Return Rows.VisibleRowCount = 0
            End Get
        End Property

        ''' <summary>For example "Company : Acme (3 items)".</summary>
        Public ReadOnly Property Description As String
            Get
                Dim n = Rows.FilteredInNonGroupByRowCount
                Return Column.Header.Caption & " : " & Column.GetText(Value) & " (" & n & If(n = 1, " item)", " items)")
            End Get
        End Property
    End Class

    Public Class CellsCollection
        Inherits PerColumnCollection(Of UltraGridCell)

        Private ReadOnly _row As UltraGridRow

        Friend Sub New(ByVal row As UltraGridRow)
            MyBase.New(row.Band, Function(c) New UltraGridCell(row, c))
            _row = row
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
            Get
                Return Item(_row.Band.Columns(index))
            End Get
        End Property

        Public Function HasCell(ByVal key As String) As Boolean
            Return _row.Band.Columns.Find(key) IsNot Nothing
        End Function
    End Class

    Public Class UltraGridCell
        Friend Sub New(ByVal row As UltraGridRow, ByVal column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn

        ''' <summary>Read and written through the column's property descriptor (unbound columns keep their own).</summary>
        Public Property Value As Object
            Get
                If Column.PropertyDescriptor Is Nothing Then
                    Dim v As Object = Nothing
                    Row.UnboundValues.TryGetValue(Column, v)
                    Return v
                End If
                Return Column.PropertyDescriptor.GetValue(Row.ListObject)
            End Get
            Set(ByVal value As Object)
                If Column.PropertyDescriptor Is Nothing Then
                    Row.UnboundValues(Column) = value
                Else
                    Column.PropertyDescriptor.SetValue(Row.ListObject, ConvertTo(value, Column.DataType))
                End If
                If Row.Band.Layout IsNot Nothing Then Row.Band.Layout.Grid.InvalidateRows()
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return Column.GetText(Value)
            End Get
        End Property

        ''' <summary>Turns an edited value into the column's type, or says why it cannot.</summary>
        Friend Shared Function ConvertTo(ByVal value As Object, ByVal type As Type) As Object
            If value Is Nothing OrElse type Is Nothing Then Return value
            Dim target = If(System.Nullable.GetUnderlyingType(type), type)
            If target.IsInstanceOfType(value) Then Return value
            If TypeOf value Is String AndAlso CStr(value) = "" AndAlso (Not target.IsValueType OrElse target IsNot type) Then Return Nothing
            If TypeOf value Is IConvertible AndAlso GetType(IConvertible).IsAssignableFrom(target) Then
                Try
                    Return Convert.ChangeType(value, target, Globalization.CultureInfo.CurrentCulture)
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                End Try
            End If
            Throw New InvalidCastException("Unable to convert from '" & value.GetType().FullName & "' to '" & type.FullName & "'")
        End Function
    End Class

    ''' <summary>What is selected in the grid.</summary>
    Public Class Selected
        Private ReadOnly _rows As Func(Of List(Of UltraGridRow))

        Friend Sub New(ByVal rows As Func(Of List(Of UltraGridRow)))
            _rows = rows
        End Sub

        ''' <summary>
        ''' Each call returns a new read-only snapshot of the rows selected in the view, so nothing
        ''' can be selected or cleared through it, unlike Infragistics, where Selected.Rows takes
        ''' Add and Clear to change the selection.
        ''' </summary>
        Public ReadOnly Property Rows As SelectedRowsCollection
            Get
                Return New SelectedRowsCollection(_rows())
            End Get
        End Property
    End Class

    Public Class SelectedRowsCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of UltraGridRow)

        Friend Sub New(ByVal rows As IList(Of UltraGridRow))
            MyBase.New(rows)
        End Sub
    End Class

End Namespace
