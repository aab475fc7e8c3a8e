' Stand-in for the enums and event arguments of Infragistics.Win.UltraWinGrid (the grid control).
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinGrid

    Public Enum SortIndicator
        None
        Ascending
        Descending
        Disabled
    End Enum

    Public Enum SummaryType
        Sum
        Average
        Minimum
        Maximum
        Count
    End Enum

    Public Enum ViewStyle
        MultiBand
        SingleBand
    End Enum

    Public Enum ViewStyleBand
        Vertical
        Horizontal
        OutlookGroupBy
    End Enum

    Public Enum PosChanged
        Moved
        Sized
        Swapped
    End Enum

    ''' <summary>
    ''' The library's ColumnStyle has many more members, such as DropDown and DropDownList; only the
    ''' ones declared here exist in this stub.
    ''' </summary>
    Public Enum ColumnStyle
        [Default]
        Edit
        [Date]
        DateTime
        Time
        [Integer]
        [Double]
        Currency
        CheckBox
        Button
        TextBox
        HTMLUIElement
    End Enum

    Public Enum FilterLogicalOperator
        [And]
        [Or]
    End Enum

    ''' <summary>
    ''' The library's enum also has a Custom member, which this stub lacks.
    ''' </summary>
    Public Enum FilterComparisionOperator
        Equals
        NotEquals
        LessThan
        LessThanOrEqualTo
        GreaterThan
        GreaterThanOrEqualTo
        [Like]
        NotLike
        Match
        DoesNotMatch
        StartsWith
        DoesNotStartWith
        EndsWith
        DoesNotEndWith
        Contains
        DoesNotContain
    End Enum

    Public Enum AllowAddNew
        [Default]
        No
        Yes
        FixedAddRowOnBottom
    End Enum

    Public Enum AllowColMoving
        [Default]
        NotAllowed
        WithinBand
    End Enum

    Public Enum AllowColSwapping
        [Default]
        NotAllowed
        WithinBand
    End Enum

    Public Enum AllowColSizing
        [Default]
        None
        Free
        Synchronized
    End Enum

    Public Enum AllowRowSummaries
        [Default]
        [False]
        [True]
        BasedOnDataType
    End Enum

    Public Enum CellClickAction
        [Default]
        Edit
        EditAndSelectText
        RowSelect
        CellSelect
    End Enum

    Public Enum ColumnAutoSizeMode
        [Default]
        None
        VisibleRows
        AllRowsInBand
    End Enum

    Public Enum HeaderClickAction
        [Default]
        [Select]
        SortSingle
        SortMulti
    End Enum

    Public Enum LoadStyle
        PreloadRows
        LoadOnDemand
    End Enum

    Public Enum RowSizing
        [Default]
        Fixed
        Free
        AutoFixed
        AutoFree
    End Enum

    Public Enum ScrollBounds
        ScrollToLastItem
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        Deferred
        Immediate
    End Enum

    Public Enum SelectType
        [Default]
        None
        [Single]
        Extended
    End Enum

    <Flags()> Public Enum SummaryDisplayAreas
        None = 0
        Top = 1
        Bottom = 2
        BottomFixed = 4
        RootRowsFootersOnly = 8
        GroupByRowsFooter = 16
    End Enum

    Public Enum ButtonDisplayStyle
        [Default]
        Always
        OnMouseEnter
    End Enum

    Public Enum Nullable
        Automatic
        Null
        EmptyString
    End Enum

    Public Enum UltraComboStyle
        DropDown
        DropDownList
    End Enum

    Public Class BandEventArgs
        Inherits EventArgs
        Public Sub New(ByVal band As UltraGridBand)
            Me.Band = band
        End Sub
        Public ReadOnly Property Band As UltraGridBand
    End Class

    Public Class RowEventArgs
        Inherits EventArgs
        Public Sub New(ByVal row As UltraGridRow)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class CellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal cell As UltraGridCell)
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
    End Class

    Public Delegate Sub CellEventHandler(ByVal sender As Object, ByVal e As CellEventArgs)

    Public Class AfterColPosChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal posChanged As PosChanged, ByVal columnHeaders As ColumnHeader())
            Me.PosChanged = posChanged
            Me.ColumnHeaders = columnHeaders
        End Sub
        Public ReadOnly Property PosChanged As PosChanged
        Public ReadOnly Property ColumnHeaders As ColumnHeader()
    End Class

    Public Class AfterRowFilterChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal column As UltraGridColumn, ByVal newColumnFilter As ColumnFilter)
            Me.Column = column
            Me.NewColumnFilter = newColumnFilter
        End Sub
        Public ReadOnly Property Column As UltraGridColumn
        Public ReadOnly Property NewColumnFilter As ColumnFilter
    End Class

    ''' <summary>Raised when typed cell text cannot be turned into the column's type.</summary>
    Public Class CellDataErrorEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' The library's CellDataErrorEventArgs also offers StayInEditMode, RestoreOriginalValue
        ''' and ForceExit; this stub keeps only RaiseErrorEvent, so a handler can steer nothing
        ''' else.
        ''' </summary>
        Public Property RaiseErrorEvent As Boolean = True
    End Class

    Public Class AfterSummaryDialogEventArgs
        Inherits EventArgs
        Public Sub New(ByVal column As UltraGridColumn)
            Me.Column = column
        End Sub
        Public ReadOnly Property Column As UltraGridColumn
    End Class

    Public Class AfterSelectChangeEventArgs
        Inherits EventArgs
        Public Sub New(ByVal type As Type)
            Me.Type = type
        End Sub
        ''' <summary>The kind of object whose selection changed (rows: UltraGridRow).</summary>
        Public ReadOnly Property Type As Type
    End Class

    Public Class ErrorEventArgs
        Inherits CancelEventArgs
        Public Sub New(ByVal errorText As String)
            Me.ErrorText = errorText
        End Sub
        Public ReadOnly Property ErrorText As String
    End Class

    Public Class BeforeRowsDeletedEventArgs
        Inherits CancelEventArgs
        Public Sub New(ByVal rows As UltraGridRow(), ByVal displayPromptMsg As Boolean)
            Me.Rows = rows
            Me.DisplayPromptMsg = displayPromptMsg
        End Sub
        Public ReadOnly Property Rows As UltraGridRow()
        Public Property DisplayPromptMsg As Boolean
    End Class

    Public Delegate Sub BeforeRowsDeletedEventHandler(ByVal sender As Object, ByVal e As BeforeRowsDeletedEventArgs)

End Namespace
