' Stand-in for the Infragistics members the Designer's forms set and read beyond the dashboard's:
' explorer-bar group heights, visibility and item keys, tab keys, grid band headers and per-band
' settings, column settings (auto-complete, activation, column chooser), row selection, the
' exporter's worksheet cells and the grid's print document and preview. Most are kept as set;
' a band's Hidden and a group's Visible hide what they belong to, a row's Selected selects it.
Imports System.ComponentModel

Namespace Infragistics.Win

    Public Enum AutoCompleteMode
        [Default]
        None
        Append
        Suggest
        SuggestAppend
    End Enum

    Partial Public Class Appearance
        Public Property TextVAlignAsString As String
        Public Property Image As Object
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinExplorerBar

    Partial Public Class UltraExplorerBarGroupSettings
        Public Property ContainerHeight As Integer
    End Class

    Partial Public Class AppearancesSmall
        Public Property Appearance As New Appearance
        Public Property ActiveAppearance As New Appearance
    End Class

    Partial Public Class UltraExplorerBarGroupsCollection
        Public Function Exists(ByVal Key As String) As Boolean
            Return Me.Any(Function(g) g.Key = Key)
        End Function
    End Class

    Partial Public Class UltraExplorerBarGroup
        Private _visible As Boolean = True

        ''' <summary>A hidden group's node is taken off the bar and put back in its place when shown.</summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                If value = _visible Then Return
                _visible = value
                If Bar Is Nothing Then Return
                If value Then
                    Bar.Nodes.Insert(Math.Min(Bar.Groups.IndexOf(Me), Bar.Nodes.Count), Node)
                Else
                    Bar.Nodes.Remove(Node)
                End If
            End Set
        End Property
    End Class

    Partial Public Class UltraExplorerBarItem
        Public Property Key As String
    End Class

    Partial Public Class UltraExplorerBarItemsCollection
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As UltraExplorerBarItem
            Get
                Dim found = Me.FirstOrDefault(Function(i) i.Key = key)
                If found Is Nothing Then Throw New ArgumentException("Key not found: " & key, "key")
                Return found
            End Get
        End Property
    End Class

    Partial Public Class UltraExplorerBar
        Public Property GroupSpacing As Integer
        Public Property UseOsThemes As DefaultableBoolean
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinTabControl

    Partial Public Class UltraTab
        Private _key As String

        Public Property Key As String
            Get
                Return If(_key, Text)
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property
    End Class

    Partial Public Class UltraTabsCollection
        Default Public Overloads ReadOnly Property Item(ByVal Key As String) As UltraTab
            Get
                Return Me.FirstOrDefault(Function(t) t.Key = Key)
            End Get
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid

    Public Enum Activation
        AllowEdit
        ActivateOnly
        NoEdit
        Disabled
    End Enum

    Public Enum ExcludeFromColumnChooser
        [Default]
        [True]
        [False]
    End Enum

    Public Enum GroupBySummaryDisplayStyle
        [Default]
        Text
        SummaryCells
        SummaryCellsAlwaysBelowDescription
    End Enum

    Public Enum RowConnectorStyle
        [Default]
        None
        Dotted
        Dashed
        Solid
    End Enum

    Public Enum RowSelectorHeaderStyle
        [Default]
        None
        ExtendFirstColumn
        SeparateElement
        ColumnChooserButton
    End Enum

    Public Class BandHeader
        Private _caption As String
        Friend Band As UltraGridBand

        ''' <summary>The set caption, else the band's key.</summary>
        Public Property Caption As String
            Get
                Return If(_caption, Band.Key)
            End Get
            Set(ByVal value As String)
                _caption = value
            End Set
        End Property
        Public Property Appearance As New Appearance
    End Class

    Partial Public Class UltraGridBand
        Private _hidden As Boolean

        Public ReadOnly Property Header As New BandHeader With {.Band = Me}
        Public Property HeaderVisible As Boolean
        Public ReadOnly Property Override As New UltraGridOverride

        Public ReadOnly Property HasSortedColumns As Boolean
            Get
                Return SortedColumns.Count > 0
            End Get
        End Property

        ''' <summary>A hidden band's rows are not shown.</summary>
        Public Property Hidden As Boolean
            Get
                Return _hidden
            End Get
            Set(ByVal value As Boolean)
                _hidden = value
                Changed(True)
            End Set
        End Property
    End Class

    Partial Public Class UltraGridColumn
        ''' <summary>The designer's form for a column laid out with its sort and visibility.</summary>
        Public Sub New(ByVal key As String, ByVal index As Integer, ByVal valueList As Object, ByVal sortIndex As Integer, ByVal sortIndicator As SortIndicator, ByVal hidden As Boolean)
            Me.New(key)
            _sortIndicator = sortIndicator
            _hidden = hidden
        End Sub

        Public Property AutoCompleteMode As AutoCompleteMode
        Public Property CellActivation As Activation
        Public Property CellClickAction As CellClickAction
        Public Property ExcludeFromColumnChooser As ExcludeFromColumnChooser
    End Class

    Partial Public Class UltraGridOverride
        Public Property GroupBySummaryDisplayStyle As GroupBySummaryDisplayStyle
        Public Property MaxSelectedRows As Integer
        Public Property RowSelectorHeaderStyle As RowSelectorHeaderStyle
        Public Property SelectTypeGroupByRow As SelectType
        Public Property SelectedRowAppearance As New Appearance
    End Class

    Partial Public Class UltraGridLayout
        Public Property RowConnectorStyle As RowConnectorStyle
    End Class

    Partial Public Class SortedColumnsCollection
        ''' <summary>Sorts the rows again by the sorted columns.</summary>
        Public Sub RefreshSort(ByVal RegroupRows As Boolean)
            Band.Changed(True)
        End Sub
    End Class

    Partial Public Class ColumnFiltersCollection
        Public Sub ClearAllFilters()
            For Each column In _band.Columns
                Item(column).FilterConditions.Clear()
            Next
            _band.Changed(True)
        End Sub
    End Class

    Partial Public Class CellDataErrorEventArgs
        Public Property RestoreOriginalValue As Boolean
    End Class

    Partial Public Class UltraGridCell
        Public ReadOnly Property Band As UltraGridBand
            Get
                Return Row.Band
            End Get
        End Property
    End Class

    Partial Public Class UltraGridRow
        ''' <summary>Whether the row is among the grid's selected rows; setting it selects the row.</summary>
        Public Property Selected As Boolean
            Get
                Dim grid = TryCast(If(Band.Layout Is Nothing, Nothing, Band.Layout.Grid), UltraGrid)
                Return grid IsNot Nothing AndAlso grid.Selected.Rows.Contains(Me)
            End Get
            Set(ByVal value As Boolean)
                Dim grid = TryCast(If(Band.Layout Is Nothing, Nothing, Band.Layout.Grid), UltraGrid)
                If grid IsNot Nothing Then grid.SelectRow(Me, value)
            End Set
        End Property
    End Class

    ''' <summary>The rows shown, as the grid scrolls them.</summary>
    Public Class RowScrollRegion
        Private ReadOnly _grid As UltraGrid

        Friend Sub New(ByVal Grid As UltraGrid)
            _grid = Grid
        End Sub

        Public Sub ScrollRowIntoView(ByVal Row As UltraGridRow)
            _grid.ScrollToRow(Row)
        End Sub
    End Class

    Partial Public Class UltraGrid
        Public Property SyncWithCurrencyManager As Boolean = True

        ''' <summary>
        ''' Each read builds a new RowScrollRegion around this grid, so two reads never give the
        ''' same object; the library returns the grid's existing active scroll region.
        ''' </summary>
        Public ReadOnly Property ActiveRowScrollRegion As RowScrollRegion
            Get
                Return New RowScrollRegion(Me)
            End Get
        End Property

        Friend Sub SelectRow(ByVal Row As UltraGridRow, ByVal Selected As Boolean)
            ' A grid not yet drawn (e.g. on a tab not shown) builds its lines first.
            If _viewDirty AndAlso Not _refreshing Then RefreshView()
            For i As Integer = 0 To _lines.Count - 1
                If _lines(i).Kind = LineKind.Data AndAlso _lines(i).Row Is Row AndAlso i < _view.Rows.Count Then _view.Rows(i).Selected = Selected
            Next
        End Sub

        Friend Sub ScrollToRow(ByVal Row As UltraGridRow)
            For i As Integer = 0 To _lines.Count - 1
                If _lines(i).Row Is Row AndAlso i < _view.Rows.Count Then _view.FirstDisplayedScrollingRowIndex = i
            Next
        End Sub
    End Class

    ''' <summary>The grid as a print document: its lines, one to a text line.</summary>
    Public Class UltraGridPrintDocument
        Inherits System.Drawing.Printing.PrintDocument

        Public Property Grid As UltraGrid

        ''' <summary>
        ''' Everything is drawn on one page and HasMorePages is always False, so lines below the
        ''' bottom margin fall off the page; the library's print document lays the grid out with its
        ''' columns and spreads it over as many pages as it needs.
        ''' </summary>
        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Dim y As Single = e.MarginBounds.Top
            Using font As New Font("Arial", 9)
                If Grid IsNot Nothing Then
                    For Each line In Grid.BuildLines(False)
                        e.Graphics.DrawString(String.Join("    ", line.Texts), font, Brushes.Black, e.MarginBounds.Left, y)
                        y += font.GetHeight(e.Graphics)
                    Next
                End If
            End Using
            e.HasMorePages = False
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

    Partial Public Class CellExportedEventArgs
        Public Property CurrentWorksheet As Infragistics.Excel.Worksheet
    End Class

    Partial Public Class HeaderCellExportedEventArgs
        Public Property CurrentWorksheet As Infragistics.Excel.Worksheet
    End Class

End Namespace

Namespace Infragistics.Excel

    Public Enum CellBorderLineStyle
        [Default]
        None
        Thin
        Medium
        Thick
    End Enum

    Public Class CellFormat
        Public Property BottomBorderStyle As CellBorderLineStyle
        Public Property TopBorderStyle As CellBorderLineStyle
        Public Property LeftBorderStyle As CellBorderLineStyle
        Public Property RightBorderStyle As CellBorderLineStyle
        Public Property FillPatternBackgroundColor As Color
        Public Property FillPatternForegroundColor As Color
    End Class

    Public Class WorksheetCell
        Public ReadOnly Property CellFormat As New CellFormat
        Public Property Value As Object
    End Class

    Public Class WorksheetRow
        Private ReadOnly _cells As New Dictionary(Of Integer, WorksheetCell)

        Public ReadOnly Property Cells(ByVal Index As Integer) As WorksheetCell
            Get
                If Not _cells.ContainsKey(Index) Then _cells(Index) = New WorksheetCell
                Return _cells(Index)
            End Get
        End Property
    End Class

    ''' <summary>A worksheet's rows and cells as the exporter's events format them.</summary>
    Public Class Worksheet
        Private ReadOnly _rows As New Dictionary(Of Integer, WorksheetRow)

        Public Property Name As String

        Public ReadOnly Property Rows(ByVal Index As Integer) As WorksheetRow
            Get
                If Not _rows.ContainsKey(Index) Then _rows(Index) = New WorksheetRow
                Return _rows(Index)
            End Get
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.Printing

    ''' <summary>The print preview: a PrintPreviewDialog whose Print button (the first of its tool bar,
    ''' left without work by Mono's dialog) prints the document on the default printer.</summary>
    Public Class UltraPrintPreviewDialog
        Inherits PrintPreviewDialog

        Public Sub New()
            For Each bar In Controls.OfType(Of ToolBar)()
                AddHandler bar.ButtonClick, Sub(s, e) If e.Button Is bar.Buttons(0) Then PrintDocument()
            Next
        End Sub

        Private Sub PrintDocument()
            Dim preview = Document.PrintController
            Document.PrintController = New System.Drawing.Printing.StandardPrintController
            Try
                Document.Print()
            Finally
                Document.PrintController = preview
            End Try
        End Sub
    End Class

End Namespace
