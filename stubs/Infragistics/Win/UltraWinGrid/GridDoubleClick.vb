' Stand-in for the grid's double-click and drag events (Infragistics UltraWinGrid): a double click
' on a data cell raises DoubleClickCell and DoubleClickRow, on a column header DoubleClickHeader;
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
            RaiseEvent DoubleClickRow(Me, New DoubleClickRowEventArgs(cell.Row))
        End Sub

        Private Sub View_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _view.MouseMove
            If e.Button <> MouseButtons.Left OrElse _view.SelectedRows.Count = 0 Then Return
            Dim cancel As New CancelEventArgs
            RaiseEvent SelectionDrag(Me, cancel)
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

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
        Public Event CellExported(ByVal sender As Object, ByVal e As CellExportedEventArgs)
        Public Event HeaderCellExported(ByVal sender As Object, ByVal e As HeaderCellExportedEventArgs)
    End Class

End Namespace
