' Stand-in for Infragistics.Win.UltraWinGrid.UltraGrid: the grid control, shown through a DataGridView
' built from the arranged rows (group-by rows, child band rows and the totals row as plain lines).
' Header clicks sort; the header's right-click menu groups, filters and sets totals; cells edit
' through the column's EditorControl or as text (a link editor's cells are links that raise its
' LinkClicked); the grid raises the events of those actions and passes on keys.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Draws through a DataGridView in this stub, so group-by rows and child-band rows are flat
    ''' read-only lines that never collapse, unlike Infragistics, whose group-by and parent rows
    ''' expand and collapse.
    ''' </summary>
    Public Class UltraGrid
        Inherits UltraGridBase

        Private WithEvents _view As DataGridView
        Private WithEvents _editor As ComboBox
        Private _lines As New List(Of GridLine)
        Private _refreshing As Boolean
        Private _refreshPosted As Boolean
        Private _viewDirty As Boolean
        Private _editCell As UltraGridCell
        Private _editText As String
        Private _editClicked As Date
        Private _columnOffset As Integer

        ''' <summary>
        ''' Only After events are raised for sorting, filtering and edits in this stub; Infragistics
        ''' also raises cancellable Before events such as BeforeSortChange, BeforeRowFilterChanged
        ''' and BeforeCellUpdate.
        ''' </summary>
        Public Event AfterSortChange(ByVal sender As Object, ByVal e As BandEventArgs)
        Public Event AfterColPosChanged(ByVal sender As Object, ByVal e As AfterColPosChangedEventArgs)
        Public Event AfterRowFilterChanged(ByVal sender As Object, ByVal e As AfterRowFilterChangedEventArgs)
        Public Event AfterSummaryDialog(ByVal sender As Object, ByVal e As AfterSummaryDialogEventArgs)
        Public Event AfterSelectChange(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs)
        Public Event CellDataError(ByVal sender As Object, ByVal e As CellDataErrorEventArgs)
        Public Event [Error](ByVal sender As Object, ByVal e As ErrorEventArgs)
        Public Event AfterRowUpdate(ByVal sender As Object, ByVal e As RowEventArgs)
        Public Event AfterRowsDeleted As EventHandler
        Public Event BeforeEnterEditMode As CancelEventHandler
        Public Event ClickCellButton As CellEventHandler
        Public Event BeforeRowsDeleted As BeforeRowsDeletedEventHandler

        Public Sub New()
            _view = New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                           .AllowUserToResizeRows = False, .EditMode = DataGridViewEditMode.EditProgrammatically,
                                           .BackgroundColor = SystemColors.Window, .BorderStyle = BorderStyle.None}
            _editor = New ComboBox With {.Visible = False}
            _view.Controls.Add(_editor)
            Controls.Add(_view)
            Selected = New Selected(AddressOf SelectedRows)
        End Sub

        Public ReadOnly Property Selected As Selected

        ''' <summary>
        ''' Gives Nothing while a group-by, band header, totals or new-row line is current, and
        ''' cannot be set, whereas in Infragistics a group-by row can be the active row and
        ''' ActiveRow can be assigned.
        ''' </summary>
        Public ReadOnly Property ActiveRow As UltraGridRow
            Get
                If _editCell IsNot Nothing Then Return _editCell.Row
                Dim line = LineAt(If(_view.CurrentCell Is Nothing, -1, _view.CurrentCell.RowIndex))
                Return If(line IsNot Nothing AndAlso line.Kind = LineKind.Data, line.Row, Nothing)
            End Get
        End Property

        ''' <summary>
        ''' Read-only in this stub, unlike Infragistics, where assigning ActiveCell moves the grid
        ''' to that cell.
        ''' </summary>
        Public ReadOnly Property ActiveCell As UltraGridCell
            Get
                If _editCell IsNot Nothing Then Return _editCell
                If _view.CurrentCell Is Nothing Then Return Nothing
                Return CellAt(_view.CurrentCell.RowIndex, _view.CurrentCell.ColumnIndex)
            End Get
        End Property

        ''' <summary>Ends the edit in progress and writes it to the row's item.</summary>
        Public Sub UpdateData()
            CloseEditor(True, False)
            If _view.IsCurrentCellInEditMode Then _view.EndEdit()
        End Sub

        Public Sub DeleteSelectedRows(ByVal displayPrompt As Boolean)
            DeleteRows(SelectedRows().ToArray(), displayPrompt)
        End Sub

        Friend Overrides Function DeleteRows(ByVal rows As UltraGridRow(), ByVal displayPrompt As Boolean) As Boolean
            If rows.Length = 0 Then Return False
            Dim e As New BeforeRowsDeletedEventArgs(rows, displayPrompt)
            RaiseEvent BeforeRowsDeleted(Me, e)
            If e.Cancel Then Return False
            If e.DisplayPromptMsg AndAlso MessageBox.Show(FindForm(), "You have selected " & rows.Length & " row(s) for deletion." & vbCrLf &
                                                          "Choose Yes to delete the row(s) or No to exit.", "Delete Rows",
                                                          MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then Return False
            Try
                MyBase.DeleteRows(rows, False)
            Catch ex As Exception
                ShowError("Unable to delete the row(s): " & ex.Message)
                Return False
            End Try
            RaiseEvent AfterRowsDeleted(Me, EventArgs.Empty)
            Return True
        End Function

        Private Function SelectedRows() As List(Of UltraGridRow)
            Return _view.SelectedRows.Cast(Of DataGridViewRow)().OrderBy(Function(r) r.Index).Select(Function(r) LineAt(r.Index)) _
                        .Where(Function(l) l IsNot Nothing AndAlso l.Kind = LineKind.Data).Select(Function(l) l.Row).ToList()
        End Function

        Private Function LineAt(ByVal index As Integer) As GridLine
            Return If(index >= 0 AndAlso index < _lines.Count, _lines(index), Nothing)
        End Function

        Private Function ColumnAt(ByVal line As GridLine, ByVal index As Integer) As UltraGridColumn
            index -= _columnOffset
            Return If(line IsNot Nothing AndAlso index >= 0 AndAlso index < line.Columns.Count, line.Columns(index), Nothing)
        End Function

        Private Function CellAt(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As UltraGridCell
            Dim line = LineAt(rowIndex)
            Dim column = ColumnAt(line, columnIndex)
            Return If(column Is Nothing OrElse line.Kind <> LineKind.Data, Nothing, line.Row.Cells(column))
        End Function

#Region " Drawing the lines "

        Friend Overrides Sub InvalidateView()
            If _view Is Nothing Then Return
            _viewDirty = True
            If _refreshPosted OrElse Not IsHandleCreated Then Return
            _refreshPosted = True
            BeginInvoke(New MethodInvoker(AddressOf RefreshView))
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If _viewDirty Then InvalidateView()
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(ByVal e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            _view.ContextMenuStrip = ContextMenuStrip
        End Sub

        ''' <summary>Rebuilds the shown lines, keeping the selection, the current row and the scroll.</summary>
        Private Sub RefreshView()
            _refreshPosted = False
            If IsDisposed OrElse _view.IsCurrentCellInEditMode OrElse _editCell IsNot Nothing Then Return
            _viewDirty = False
            _refreshing = True
            Try
                Dim wasSelected = SelectedRows()
                Dim current = ActiveRow
                Dim currentColumn = If(_view.CurrentCell Is Nothing, 0, _view.CurrentCell.ColumnIndex)
                Dim firstShown = _view.FirstDisplayedScrollingRowIndex
                Dim ov = DisplayLayout.Override
                Dim bindable = TryCast(List, IBindingList)
                Dim addRow = (ov.AllowAddNew = AllowAddNew.Yes OrElse ov.AllowAddNew = AllowAddNew.FixedAddRowOnBottom) AndAlso bindable IsNot Nothing AndAlso bindable.AllowNew
                _lines = BuildLines(addRow)
                ApplySettings()
                Dim shown = DisplayLayout.Bands(0).VisibleColumns()
                Dim extra = _lines.Where(Function(l) l.Kind = LineKind.BandHeader).Select(Function(l) l.Texts.Count).DefaultIfEmpty(0).Max()
                _view.Rows.Clear()
                _view.Columns.Clear()
                _columnOffset = If(_lines.Any(Function(l) l.Kind = LineKind.GroupBy), 1, 0)
                If _columnOffset = 1 Then AddColumn(Nothing)
                For i As Integer = 0 To Math.Max(shown.Count, extra) - 1
                    AddColumn(If(i < shown.Count, shown(i), Nothing))
                Next
                If _view.Columns.Count = 0 Then Return
                Dim bold As New Font(_view.Font, FontStyle.Bold)
                _view.Rows.AddRange(_lines.Select(Function(l) MakeRow(l, bold)).ToArray())
                For i As Integer = 0 To _lines.Count - 1
                    If _lines(i).Kind <> LineKind.Data AndAlso _lines(i).Kind <> LineKind.AddNew Then
                        _view.Rows(i).ReadOnly = True
                    ElseIf Not _view.ReadOnly Then
                        For j As Integer = 0 To _lines(i).Columns.Count - 1
                            If Not CanEdit(_lines(i).Columns(j)) Then _view.Rows(i).Cells(j + _columnOffset).ReadOnly = True
                        Next
                    End If
                Next
                _view.ClearSelection()
                _view.CurrentCell = Nothing
                Dim currentIndex = _lines.FindIndex(Function(l) l.Kind = LineKind.Data AndAlso l.Row Is current)
                If currentIndex >= 0 Then _view.CurrentCell = _view(Math.Min(currentColumn, _view.Columns.Count - 1), currentIndex)
                _view.ClearSelection()
                For i As Integer = 0 To _lines.Count - 1
                    If _lines(i).Kind = LineKind.Data AndAlso wasSelected.Contains(_lines(i).Row) Then _view.Rows(i).Selected = True
                Next
                If firstShown >= 0 AndAlso firstShown < _view.Rows.Count AndAlso _view.DisplayedRowCount(False) > 0 Then _view.FirstDisplayedScrollingRowIndex = firstShown
            Finally
                _refreshing = False
            End Try
        End Sub

        Private Sub ApplySettings()
            Dim ov = DisplayLayout.Override
            Dim editable = ov.AllowUpdate <> DefaultableBoolean.False
            Dim mode = If(ov.CellClickAction = CellClickAction.RowSelect OrElse Not editable, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.RowHeaderSelect)
            If _view.SelectionMode <> mode Then _view.SelectionMode = mode
            _view.MultiSelect = ov.SelectTypeRow <> SelectType.Single AndAlso ov.SelectTypeRow <> SelectType.None
            _view.ReadOnly = Not editable
            _view.RowHeadersVisible = ov.RowSelectors <> DefaultableBoolean.False
            _view.AllowUserToOrderColumns = ov.AllowColMoving <> AllowColMoving.NotAllowed
            _view.AllowUserToResizeColumns = ov.AllowColSizing <> AllowColSizing.None
            _view.CellBorderStyle = If(ov.BorderStyleCell = UIElementBorderStyle.None, DataGridViewCellBorderStyle.None, DataGridViewCellBorderStyle.Single)
            _view.BackgroundColor = Solid(DisplayLayout.Appearance.BackColor, SystemColors.Window)
            _view.DefaultCellStyle.BackColor = Solid(ov.RowAppearance.BackColor, SystemColors.Window)
            _view.DefaultCellStyle.SelectionBackColor = Solid(ov.ActiveRowAppearance.BackColor, SystemColors.Highlight)
            _view.DefaultCellStyle.SelectionForeColor = Solid(ov.ActiveRowAppearance.ForeColor, SystemColors.HighlightText)
            If Not ov.HeaderAppearance.BackColor.IsEmpty Then
                _view.EnableHeadersVisualStyles = False
                _view.ColumnHeadersDefaultCellStyle.BackColor = Solid(ov.HeaderAppearance.BackColor, SystemColors.Control)
                _view.ColumnHeadersDefaultCellStyle.ForeColor = Solid(ov.HeaderAppearance.ForeColor, SystemColors.ControlText)
            End If
        End Sub

        ''' <summary>DataGridView styles take no see-through colours.</summary>
        Private Shared Function Solid(ByVal color As Color, ByVal fallback As Color) As Color
            Return If(color.IsEmpty OrElse color.A < 255, fallback, color)
        End Function

        Private Sub AddColumn(ByVal column As UltraGridColumn)
            Dim dc As New DataGridViewTextBoxColumn With {.SortMode = DataGridViewColumnSortMode.Programmatic, .Tag = column}
            _view.Columns.Add(dc)
            If column Is Nothing Then
                If _view.Columns.Count = 1 AndAlso _columnOffset = 1 Then dc.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Return
            End If
            dc.HeaderText = column.Header.Caption
            dc.ToolTipText = column.Header.ToolTipText
            dc.Width = Math.Max(5, column.Width)
            If column.CellAppearance.TextHAlign <> HAlign.Default Then dc.DefaultCellStyle.Alignment = column.CellAppearance.Alignment
            If column.Header.Appearance.TextHAlign <> HAlign.Default Then dc.HeaderCell.Style.Alignment = column.Header.Appearance.Alignment
            Select Case column.SortIndicator
                Case SortIndicator.Ascending : dc.HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Case SortIndicator.Descending : dc.HeaderCell.SortGlyphDirection = SortOrder.Descending
            End Select
        End Sub

        Private Function MakeRow(ByVal line As GridLine, ByVal bold As Font) As DataGridViewRow
            Dim r As New DataGridViewRow
            Dim ov = DisplayLayout.Override
            For i As Integer = 0 To _view.Columns.Count - 1
                Dim t = If(line.Kind = LineKind.GroupBy, i, i - _columnOffset)
                Dim text = If(t >= 0 AndAlso t < line.Texts.Count, line.Texts(t), "")
                If t = 0 AndAlso line.Depth > 0 AndAlso line.Kind <> LineKind.Data Then text = New String(" "c, 4 * line.Depth) & text
                Dim column = If(line.Kind = LineKind.Data, ColumnAt(line, i), Nothing)
                If column IsNot Nothing AndAlso column.Style = ColumnStyle.Button Then
                    r.Cells.Add(New DataGridViewButtonCell With {.Value = text})
                ElseIf column IsNot Nothing AndAlso TypeOf column.EditorControl Is Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor Then
                    r.Cells.Add(New DataGridViewLinkCell With {.Value = text})
                ElseIf column IsNot Nothing AndAlso column.IsCheckBox Then
                    Dim ticked As Boolean
                    Boolean.TryParse(Convert.ToString(line.Row.Cells(column).Value), ticked)
                    r.Cells.Add(New DataGridViewCheckBoxCell With {.Value = ticked})
                Else
                    r.Cells.Add(New DataGridViewTextBoxCell With {.Value = text})
                End If
            Next
            Select Case line.Kind
                Case LineKind.GroupBy
                    r.DefaultCellStyle.BackColor = Solid(ov.GroupByRowAppearance.BackColor, SystemColors.Control)
                    r.DefaultCellStyle.ForeColor = Solid(ov.GroupByRowAppearance.ForeColor, SystemColors.ControlText)
                    r.DefaultCellStyle.Font = bold
                Case LineKind.BandHeader
                    r.DefaultCellStyle.BackColor = SystemColors.Control
                    r.DefaultCellStyle.Font = bold
                Case LineKind.Summary
                    r.DefaultCellStyle.BackColor = Solid(ov.SummaryFooterCaptionAppearance.BackColor, SystemColors.Control)
                    r.DefaultCellStyle.ForeColor = Solid(ov.SummaryFooterCaptionAppearance.ForeColor, SystemColors.ControlText)
                    r.DefaultCellStyle.Font = bold
                Case LineKind.AddNew
                    r.DefaultCellStyle.BackColor = Solid(ov.TemplateAddRowAppearance.BackColor, SystemColors.ControlLight)
            End Select
            Return r
        End Function

#End Region

#Region " Editing "

        Private Function CanEdit(ByVal column As UltraGridColumn) As Boolean
            Return DisplayLayout.Override.AllowUpdate <> DefaultableBoolean.False AndAlso column IsNot Nothing AndAlso
                   column.PropertyDescriptor IsNot Nothing AndAlso Not column.PropertyDescriptor.IsReadOnly AndAlso column.Style <> ColumnStyle.Button
        End Function

        Private Sub View_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _view.CellClick
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse _view.ReadOnly Then Return
            Dim line = LineAt(e.RowIndex)
            Dim column = ColumnAt(line, e.ColumnIndex)
            If column IsNot Nothing AndAlso CanEdit(column) AndAlso Not column.IsCheckBox Then
                _editClicked = Date.Now
                _view.BeginEdit(True)
            End If
        End Sub

        Private Sub View_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles _view.CellBeginEdit
            If _refreshing Then Return
            Dim line = LineAt(e.RowIndex)
            Dim column = ColumnAt(line, e.ColumnIndex)
            If column Is Nothing OrElse Not CanEdit(column) Then
                e.Cancel = True
            ElseIf line.Kind = LineKind.AddNew Then
                e.Cancel = True
                BeginInvoke(New MethodInvoker(Sub() AddRowAndEdit(column)))
            Else
                Dim ce As New CancelEventArgs
                RaiseEvent BeforeEnterEditMode(Me, ce)
                If ce.Cancel Then
                    e.Cancel = True
                ElseIf TypeOf column.EditorControl Is Infragistics.Win.UltraWinEditors.UltraComboEditor Then
                    e.Cancel = True
                    ShowEditor(line.Row.Cells(column), e.ColumnIndex, e.RowIndex)
                Else
                    _editText = line.Row.Cells(column).Text
                End If
            End If
        End Sub

        Private Sub View_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _view.CellEndEdit
            Dim cell = CellAt(e.RowIndex, e.ColumnIndex)
            If _refreshing OrElse cell Is Nothing OrElse cell.Column.IsCheckBox Then Return
            Dim text = Convert.ToString(_view(e.ColumnIndex, e.RowIndex).Value)
            If text <> _editText Then CommitValue(cell, text)
            _view(e.ColumnIndex, e.RowIndex).Value = cell.Text
            If _viewDirty Then InvalidateView()
        End Sub

        Private Sub View_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _view.CurrentCellDirtyStateChanged
            If _view.IsCurrentCellDirty AndAlso TypeOf _view.CurrentCell Is DataGridViewCheckBoxCell Then _view.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _view.CellValueChanged
            Dim cell = CellAt(e.RowIndex, e.ColumnIndex)
            If Not _refreshing AndAlso cell IsNot Nothing AndAlso cell.Column.IsCheckBox Then CommitValue(cell, CBool(_view(e.ColumnIndex, e.RowIndex).Value))
        End Sub

        Private Sub View_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _view.CellContentClick
            Dim cell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell IsNot Nothing AndAlso cell.Column.Style = ColumnStyle.Button Then RaiseEvent ClickCellButton(Me, New CellEventArgs(cell))
            Dim link = If(cell Is Nothing, Nothing, TryCast(cell.Column.EditorControl, Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor))
            If link IsNot Nothing Then link.ClickLink(cell)
        End Sub

        ''' <summary>Writes an edited value; a refused value raises Error (and a message unless cancelled).</summary>
        Private Function CommitValue(ByVal cell As UltraGridCell, ByVal value As Object) As Boolean
            Try
                cell.Value = value
            Catch ex As Exception
                Dim inner = ex
                While inner.InnerException IsNot Nothing
                    inner = inner.InnerException
                End While
                If TypeOf inner Is InvalidCastException Then
                    Dim de As New CellDataErrorEventArgs
                    RaiseEvent CellDataError(Me, de)
                    If Not de.RaiseErrorEvent Then Return False
                End If
                ShowError("Unable to update the data value: " & inner.Message)
                Return False
            End Try
            ' Raised after every single committed cell here, whereas Infragistics raises
            ' AfterCellUpdate per cell and AfterRowUpdate only once the row's changes are
            ' committed, as on leaving the row or calling UpdateData.
            RaiseEvent AfterRowUpdate(Me, New RowEventArgs(cell.Row))
            Return True
        End Function

        Private Sub ShowError(ByVal text As String)
            Dim e As New ErrorEventArgs(text)
            RaiseEvent [Error](Me, e)
            If Not e.Cancel Then MessageBox.Show(FindForm(), text, "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        ''' <summary>Adds an item to the list through the new-row line and starts editing it.</summary>
        Private Sub AddRowAndEdit(ByVal column As UltraGridColumn)
            Dim bindable = TryCast(List, IBindingList)
            If bindable Is Nothing OrElse Not bindable.AllowNew Then Return
            ' The new item is committed to the list at once through EndNew, so it stays even if no
            ' value is then typed, unlike the Infragistics add-row, whose pending item is only
            ' kept once the user enters data.
            Dim item = bindable.AddNew()
            Dim pending = TryCast(bindable, ICancelAddNew)
            If pending IsNot Nothing Then pending.EndNew(bindable.IndexOf(item))
            InvalidateRows()
            RefreshView()
            Dim index = _lines.FindIndex(Function(l) l.Kind = LineKind.Data AndAlso l.Row.ListObject Is item)
            If index < 0 Then Return
            _view.CurrentCell = _view(Math.Max(0, _lines(index).Columns.IndexOf(column)) + _columnOffset, index)
            _view.BeginEdit(True)
        End Sub

        ''' <summary>Edits a cell in a drop-down filled from the column's UltraComboEditor.</summary>
        Private Sub ShowEditor(ByVal cell As UltraGridCell, ByVal columnIndex As Integer, ByVal rowIndex As Integer)
            Dim source = DirectCast(cell.Column.EditorControl, Infragistics.Win.UltraWinEditors.UltraComboEditor)
            _editor.Items.Clear()
            _editor.Items.AddRange(source.ListedItems().ToArray())
            _editor.DropDownStyle = If(source.DropDownStyle = DropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            _editCell = cell
            Dim current = _editor.Items.Cast(Of ValueListItem)().FirstOrDefault(Function(i) Object.Equals(i.DataValue, cell.Value))
            If current IsNot Nothing Then
                _editor.SelectedItem = current
            ElseIf _editor.DropDownStyle = ComboBoxStyle.DropDown Then
                _editor.Text = cell.Text
            End If
            Dim rect = _view.GetCellDisplayRectangle(columnIndex, rowIndex, False)
            _editor.SetBounds(rect.X, rect.Y, rect.Width, rect.Height)
            _editor.Visible = True
            _editor.Focus()
            _editor.DroppedDown = True
        End Sub

        Private Sub CloseEditor(ByVal commit As Boolean, ByVal refocus As Boolean)
            Dim cell = _editCell
            If cell Is Nothing Then Return
            _editCell = Nothing
            Dim item = TryCast(_editor.SelectedItem, ValueListItem)
            Dim text = _editor.Text
            _editor.Visible = False
            If commit Then
                If item Is Nothing Then item = _editor.Items.Cast(Of ValueListItem)().FirstOrDefault(Function(i) String.Equals(i.DisplayText, text, StringComparison.CurrentCultureIgnoreCase))
                Dim value = If(item IsNot Nothing, item.DataValue, CObj(text))
                If Not Object.Equals(value, cell.Value) AndAlso (item IsNot Nothing OrElse text <> cell.Text) Then CommitValue(cell, value)
            End If
            If refocus Then _view.Focus()
            InvalidateView()
        End Sub

        Private Sub Editor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles _editor.SelectionChangeCommitted
            BeginInvoke(New MethodInvoker(Sub() CloseEditor(True, True)))
        End Sub

        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _editor.KeyDown
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
                CloseEditor(e.KeyCode = Keys.Enter, True)
                e.Handled = True
            End If
        End Sub

        Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _editor.Leave
            CloseEditor(True, False)
        End Sub

        Private Sub View_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _view.Scroll
            CloseEditor(True, False)
        End Sub

#End Region

#Region " Header actions: sort, group-by, filters, totals "

        Private Sub View_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles _view.ColumnHeaderMouseClick
            Dim column = TryCast(_view.Columns(e.ColumnIndex).Tag, UltraGridColumn)
            If column Is Nothing Then Return
            If e.Button = MouseButtons.Right Then
                ShowHeaderMenu(column)
                Return
            End If
            Dim action = DisplayLayout.Override.HeaderClickAction
            If e.Button <> MouseButtons.Left OrElse (action <> HeaderClickAction.SortSingle AndAlso action <> HeaderClickAction.SortMulti) Then Return
            Dim band = column.Band
            If action = HeaderClickAction.SortSingle OrElse (ModifierKeys And Keys.Control) = 0 Then
                For Each c In band.SortedColumns.ToList()
                    If Not c.IsGroupByColumn AndAlso c IsNot column Then band.SortedColumns.Remove(c)
                Next
            End If
            band.SortedColumns.Add(column, column.SortIndicator = SortIndicator.Ascending, column.IsGroupByColumn)
            RaiseEvent AfterSortChange(Me, New BandEventArgs(band))
        End Sub

        ''' <summary>
        ''' Grouping, filtering and totals are reached only through this right-click header menu in
        ''' this stub, where Infragistics offers them through the group-by box, header filter icons
        ''' and the summary button.
        ''' </summary>
        Private Sub ShowHeaderMenu(ByVal column As UltraGridColumn)
            Dim ov = DisplayLayout.Override
            Dim band = column.Band
            Dim menu As New ContextMenuStrip
            If DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy AndAlso ov.AllowGroupBy <> DefaultableBoolean.False Then
                menu.Items.Add(If(column.IsGroupByColumn, "Ungroup", "Group By This Column"), Nothing,
                               Sub()
                                   If column.IsGroupByColumn Then band.SortedColumns.Remove(column) Else band.SortedColumns.Add(column, False, True)
                                   RaiseEvent AfterSortChange(Me, New BandEventArgs(band))
                               End Sub)
            End If
            If ov.AllowRowFiltering = DefaultableBoolean.True Then
                menu.Items.Add("Filter...", Nothing, Sub() EditFilter(column))
                If band.ColumnFilters(column).FilterConditions.Count > 0 Then menu.Items.Add("Clear Filter", Nothing, Sub() SetFilter(column, Nothing))
            End If
            If ov.AllowRowSummaries = AllowRowSummaries.True OrElse ov.AllowRowSummaries = AllowRowSummaries.BasedOnDataType Then
                Dim numeric = Not {GetType(String), GetType(Boolean), GetType(Date)}.Contains(If(System.Nullable.GetUnderlyingType(column.DataType), column.DataType))
                For Each type As SummaryType In [Enum].GetValues(GetType(SummaryType))
                    If Not numeric AndAlso ov.AllowRowSummaries = AllowRowSummaries.BasedOnDataType AndAlso (type = SummaryType.Sum OrElse type = SummaryType.Average) Then Continue For
                    Dim t = type
                    Dim existing = band.Summaries.FirstOrDefault(Function(s) s.SourceColumn Is column AndAlso s.SummaryType = t)
                    ' Each click toggles a single total and raises AfterSummaryDialog at once with
                    ' no dialog shown, unlike Infragistics, which raises that event after its
                    ' summary dialog closes.
                    Dim item As New ToolStripMenuItem(t.ToString() & " Total", Nothing,
                                                      Sub()
                                                          If existing IsNot Nothing Then band.Summaries.Remove(existing) Else band.Summaries.Add(column.Key & t.ToString(), t, column)
                                                          RaiseEvent AfterSummaryDialog(Me, New AfterSummaryDialogEventArgs(column))
                                                      End Sub) With {.Checked = existing IsNot Nothing}
                    menu.Items.Add(item)
                Next
            End If
            If menu.Items.Count > 0 Then menu.Show(_view, _view.PointToClient(Cursor.Position))
        End Sub

        ''' <summary>
        ''' Keeps one condition per column, since the dialog edits only the first and SetFilter
        ''' clears the rest, unlike Infragistics, where a column filter can hold several conditions
        ''' joined by a logical operator.
        ''' </summary>
        Private Sub EditFilter(ByVal column As UltraGridColumn)
            Dim existing = column.Band.ColumnFilters(column).FilterConditions.FirstOrDefault()
            Using f As New Form With {.Text = "Filter: " & column.Header.Caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .ClientSize = New Size(330, 70),
                                      .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim op As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(8, 8, 130, 21)}
                op.Items.AddRange([Enum].GetNames(GetType(FilterComparisionOperator)))
                op.SelectedIndex = If(existing Is Nothing, 0, CInt(existing.ComparisionOperator))
                Dim value As New ComboBox With {.Bounds = New Rectangle(146, 8, 176, 21), .Text = If(existing Is Nothing, "", Convert.ToString(existing.CompareValue))}
                value.Items.AddRange(DataRows().Select(Function(r) r.Cells(column).Text).Distinct().OrderBy(Function(t) t).Cast(Of Object)().ToArray())
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(166, 40, 75, 23)}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(247, 40, 75, 23)}
                f.Controls.AddRange(New Control() {op, value, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel
                If f.ShowDialog(FindForm()) = DialogResult.OK Then SetFilter(column, New FilterCondition(CType(op.SelectedIndex, FilterComparisionOperator), value.Text))
            End Using
        End Sub

        Private Sub SetFilter(ByVal column As UltraGridColumn, ByVal condition As FilterCondition)
            Dim filter = column.Band.ColumnFilters(column)
            filter.FilterConditions.Clear()
            If condition IsNot Nothing Then filter.FilterConditions.Add(condition)
            RaiseEvent AfterRowFilterChanged(Me, New AfterRowFilterChangedEventArgs(column, filter))
        End Sub

        Private Sub View_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles _view.ColumnWidthChanged
            Dim column = TryCast(e.Column.Tag, UltraGridColumn)
            If _refreshing OrElse column Is Nothing Then Return
            column.Width = e.Column.Width
            RaiseEvent AfterColPosChanged(Me, New AfterColPosChangedEventArgs(PosChanged.Sized, New ColumnHeader() {column.Header}))
        End Sub

        Private Sub View_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles _view.ColumnDisplayIndexChanged
            Dim column = TryCast(e.Column.Tag, UltraGridColumn)
            If _refreshing OrElse column Is Nothing Then Return
            column.Header.VisiblePosition = e.Column.DisplayIndex
            RaiseEvent AfterColPosChanged(Me, New AfterColPosChangedEventArgs(PosChanged.Moved, New ColumnHeader() {column.Header}))
        End Sub

#End Region

#Region " Events passed on from the DataGridView "

        Private Sub View_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _view.SelectionChanged
            If Not _refreshing AndAlso Not Disposing Then RaiseEvent AfterSelectChange(Me, New AfterSelectChangeEventArgs(GetType(UltraGridRow)))
        End Sub

        Private Sub View_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _view.KeyDown
            If e.KeyCode = Keys.Delete AndAlso Not _view.IsCurrentCellInEditMode AndAlso DisplayLayout.Override.AllowDelete = DefaultableBoolean.True Then
                DeleteSelectedRows(True)
                e.Handled = True
            End If
            OnKeyDown(e)
        End Sub

        Private Sub View_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _view.KeyPress
            OnKeyPress(e)
        End Sub

        Private Sub View_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _view.MouseClick
            OnMouseClick(e)
        End Sub

        Private Sub View_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _view.DoubleClick
            OnDoubleClick(e)
        End Sub

        Private Sub View_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _view.LostFocus
            OnLostFocus(e)
        End Sub

#End Region

    End Class

End Namespace
