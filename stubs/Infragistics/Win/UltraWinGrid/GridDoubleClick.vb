' Stand-in for the grid's double-click and drag events (Infragistics UltraWinGrid): a double click
' on a data cell (also one in edit mode) raises DoubleClickCell and DoubleClickRow, on a row selector
' DoubleClickRow, on a column header DoubleClickHeader;
' dragging the selected rows raises SelectionDrag; the Excel exporter's cell events.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinGrid

    Public Class DoubleClickRowEventArgs
        Inherits EventArgs
        Public Sub New(ByVal Row As UltraGridRow)
            Me.Row = Row
        End Sub
        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class DoubleClickCellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal Cell As UltraGridCell)
            Me.Cell = Cell
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
    End Class

    Public Class DoubleClickHeaderEventArgs
        Inherits EventArgs
        Public Sub New(ByVal Header As ColumnHeader)
            Me.Header = Header
        End Sub
        Public ReadOnly Property Header As ColumnHeader
    End Class

    Partial Public Class UltraGrid
        Public Event DoubleClickRow(ByVal sender As Object, ByVal e As DoubleClickRowEventArgs)
        Public Event DoubleClickCell(ByVal sender As Object, ByVal e As DoubleClickCellEventArgs)
        Public Event DoubleClickHeader(ByVal sender As Object, ByVal e As DoubleClickHeaderEventArgs)
        Public Event SelectionDrag(ByVal sender As Object, ByVal e As CancelEventArgs)

        Private Sub View_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _view.CellDoubleClick
            If e.RowIndex < 0 Then
                Dim column = ColumnAt(LineAt(0), e.ColumnIndex)
                If column IsNot Nothing Then RaiseEvent DoubleClickHeader(Me, New DoubleClickHeaderEventArgs(column.Header))
                Return
            End If
            Dim cell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing Then Return
            RaiseEvent DoubleClickCell(Me, New DoubleClickCellEventArgs(cell))
            RaiseDoubleClickRow(e.RowIndex)
        End Sub

        Private Sub View_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _view.MouseDoubleClick
            Dim hit = _view.HitTest(e.X, e.Y)
            Dim line = LineAt(hit.RowIndex)
            If hit.Type = DataGridViewHitTestType.RowHeader AndAlso line IsNot Nothing AndAlso line.Kind = LineKind.Data Then RaiseDoubleClickRow(hit.RowIndex)
        End Sub

        ''' <summary>The handlers act on the selected rows, so the row double-clicked is selected.</summary>
        Private Sub RaiseDoubleClickRow(ByVal index As Integer)
            If Not _view.Rows(index).Selected Then
                _view.ClearSelection()
                _view.Rows(index).Selected = True
            End If
            RaiseEvent DoubleClickRow(Me, New DoubleClickRowEventArgs(_lines(index).Row))
        End Sub

        Private Sub View_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles _view.EditingControlShowing
            RemoveHandler e.Control.MouseDown, AddressOf EditingControl_MouseDown
            AddHandler e.Control.MouseDown, AddressOf EditingControl_MouseDown
        End Sub

        ''' <summary>A cell in edit mode takes the clicks: its double click, or a click soon after the
        ''' click that began the edit, is a double click on the cell.</summary>
        Private Sub EditingControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim soon = (Date.Now - _editClicked).TotalMilliseconds <= SystemInformation.DoubleClickTime
            _editClicked = Date.MinValue
            If (e.Clicks = 2 OrElse soon) AndAlso _view.CurrentCell IsNot Nothing Then
                View_CellDoubleClick(_view, New DataGridViewCellEventArgs(_view.CurrentCell.ColumnIndex, _view.CurrentCell.RowIndex))
            End If
        End Sub

        Private Sub View_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _view.MouseMove
            ' This stub raises SelectionDrag on every mouse move with the left button down while
            ' any row is selected, and it ignores Cancel; the library raises it once, when a drag
            ' of the selection starts.
            If e.Button <> MouseButtons.Left OrElse _view.SelectedRows.Count = 0 Then Return
            Dim cancel As New CancelEventArgs
            RaiseEvent SelectionDrag(Me, cancel)
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

    ''' <summary>
    ''' The library's args also carry CurrentWorksheet, which this stub has none of.
    ''' </summary>
    Public Class CellExportedEventArgs
        Inherits EventArgs
        Public Property GridRow As UltraGridRow
        Public Property GridColumn As UltraGridColumn
        Public Property CurrentRowIndex As Integer
        Public Property CurrentColumnIndex As Integer
    End Class

    Public Class HeaderCellExportedEventArgs
        Inherits EventArgs
        Public Property GridColumn As UltraGridColumn
        Public Property CurrentRowIndex As Integer
        Public Property CurrentColumnIndex As Integer
    End Class

    Partial Public Class UltraGridExcelExporter
        ''' <summary>
        ''' These events are declared but never raised by this stub's Export, whereas the library
        ''' raises CellExported for each exported cell and HeaderCellExported for each header cell.
        ''' </summary>
        Public Event CellExported(ByVal sender As Object, ByVal e As CellExportedEventArgs)
        Public Event HeaderCellExported(ByVal sender As Object, ByVal e As HeaderCellExportedEventArgs)
    End Class

End Namespace
