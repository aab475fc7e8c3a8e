Imports Microsoft.Office.Interop
''' <summary>
''' Each instance starts its own Excel application with a one-sheet workbook, and every export call
''' writes to that same sheet, stacking its rows below the rows already written.
''' </summary>
Public Class Excel
    Implements IDisposable
    ''' <summary>
    ''' Scale that on-screen widths are mapped onto. A 200-pixel column in an 800-pixel list gives
    ''' ColPercent 250 and an Excel column width of 250 * 13.57 / 100 = 33.925.
    ''' </summary>
    Private TotalExcelWidth As Long = 1000
    Private TotalListWidth As Long
    ''' <summary>
    ''' These initializers run on construction, so creating the class launches Excel even if nothing
    ''' is ever exported.
    ''' </summary>
    Private exc As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.ApplicationClass
    Private Workbooks As Microsoft.Office.Interop.Excel.Workbooks = exc.Workbooks
    ''' <summary>
    ''' The xlWBATWorksheet template gives a workbook with a single worksheet, which is why
    ''' Sheets(1) is the only sheet used.
    ''' </summary>
    Private Workbook As Microsoft.Office.Interop.Excel.Workbook = Workbooks.Add(Microsoft.Office.Interop.Excel.XlWBATemplate.xlWBATWorksheet)
    Private Sheets As Microsoft.Office.Interop.Excel.Sheets = Workbook.Sheets
    Private WorkSheet As Microsoft.Office.Interop.Excel.Worksheet = Sheets(1)
    ''' <summary>
    ''' Next row to write, 1-based like Excel cells. It is shared by all export calls, so each panel
    ''' lands beneath the previous one.
    ''' </summary>
    Private YCount As Integer = 1
    ''' <summary>
    ''' One running Double per column: index 0 holds column 1. The list grows as wider totals rows
    ''' arrive.
    ''' </summary>
    Private SheetTotals As New ArrayList
    ''' <summary>
    ''' Totals rows held back by exports called with ShowTotalsRow False, for ShowAllPanelsTotals to
    ''' write later.
    ''' </summary>
    Private TotalsRows As New ArrayList


    ''' <summary>
    ''' Only the text after the last dot is dropped, so "report.v2.xls" is saved as "report.v2".
    ''' Save failures are logged and then passed on to the caller.
    ''' </summary>
    Public Sub Save(ByVal Filename As String)
        If IO.Path.HasExtension(Filename) Then
            Filename = IO.Path.ChangeExtension(Filename, Nothing)

        End If
        ' With alerts off, SaveAs overwrites an existing file without asking.
        exc.DisplayAlerts = False
        Try
            WorkSheet.SaveAs(Filename)
        Catch ex As Exception
            Logging.WriteToLog("Microsoft Excel could not save file.  The error is " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            Throw
        End Try


    End Sub


#Region "Export data to excel methods"
    Public Sub ExportListViewToExcel(ByVal ListView As ListView, ByVal Title As String)
        ExportListViewToExcel(ListView, Title, True, True)
    End Sub
    ''' <summary>
    ''' Sheet layout is a bold title row, then a header row, then one row per item, with the totals
    ''' row last.
    ''' </summary>
    Public Sub ExportListViewToExcel(ByVal ListView As ListView, ByVal Title As String, ByVal ShowTotalsRow As Boolean, ByVal ShowWhenDone As Boolean)
        Dim TotalsGroup As ListViewGroup = Nothing

        If Not exc Is Nothing Then
            Cursor.Current = Cursors.WaitCursor
            Try
                'Establish the column count
                TotalListWidth = ListView.Width
                WorkSheet.Name = "WelvoVia Dash Export"

                If Not WorkSheet Is Nothing Then
                    Try
                        ' Errors while scanning groups are ignored, and TotalsGroup stays Nothing.
                        For Each Group As ListViewGroup In ListView.Groups
                            If Group.Name = "Totals" Then
                                TotalsGroup = Group

                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    Dim xIndex As Integer = 1
                    'Add the column headers
                    WorkSheet.Cells(YCount, xIndex).Font.Bold = True
                    WorkSheet.Cells(YCount, xIndex).Value = Title
                    YCount += 1
                    ' TotalListWidth must be set before this call, because AddColumns scales each
                    ' column width by it.
                    AddColumns(YCount, xIndex, ListView.Columns, WorkSheet)
                    xIndex = 1
                    YCount += 1


                    Dim LastRow As ListViewItem = Nothing

                    ' If several items are in the totals group, only the last one is kept.
                    For Each Entry As ListViewItem In ListView.Items
                        ' The Nothing check stops ungrouped items from matching when there is no
                        ' totals group, since both sides would be Nothing.
                        If Entry.Group Is TotalsGroup AndAlso Not Entry.Group Is Nothing Then
                            LastRow = Entry
                        Else
                            ' The first subitem is the item's own text, so each row starts in
                            ' column 1.
                            For Each item As ListViewItem.ListViewSubItem In Entry.SubItems
                                'Pump the data in row by row
                                WorkSheet.Cells(YCount, xIndex).Value = item.Text
                                xIndex += 1

                            Next
                            xIndex = 1
                            YCount += 1
                        End If
                    Next

                    If ShowTotalsRow Then

                        If Not LastRow Is Nothing Then

                            For Each item As ListViewItem.ListViewSubItem In LastRow.SubItems
                                'Pump the data in row by row
                                WorkSheet.Cells(YCount, xIndex).Value = item.Text
                                'Total the row data and pump it in on the totals line
                                If Me.SheetTotals.Count < xIndex Then
                                    Me.SheetTotals.Add(0)
                                End If
                                ' Non-numeric text leaves the total unchanged but still takes up a
                                ' column position.
                                If IsNumeric(item.Text) Then
                                    SheetTotals(xIndex - 1) += CType(item.Text, Double)
                                End If
                                xIndex += 1
                            Next
                            xIndex = 1
                            YCount += 1
                        End If
                    End If

                    'We need to store their original place in the excel file.  We also need
                    'to stash the totals row.
                    If Not ShowTotalsRow AndAlso Not LastRow Is Nothing Then TotalsRows.Add(LastRow)

                End If

                If ShowWhenDone Then
                    exc.Visible = True
                End If


            Catch ex As System.Exception
                ' Rows written before the error stay on the sheet, and YCount keeps its advanced
                ' value.
                MsgBox("There was an error creating the spreadsheet.  Please make sure that Excel is installed and configured correctly.", MsgBoxStyle.Critical)
                Logging.WriteToLog("There was an error creating the spreadsheet.  Please make sure that Excel is installed and configured correctly. " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            End Try
            Cursor.Current = Cursors.Default
        Else
            MsgBox("Could not create an instance of Excel.", MsgBoxStyle.Critical)
        End If
    End Sub


#End Region
#Region "Totals"
    ''' <summary>
    '''     Keeps track of all of the panels so we can add them to the master spreadsheet.
    ''' </summary>
    ''' <remarks></remarks>

    Public Sub ShowAllPanelsTotals()
        'We need to stack the totals into the new spreadsheet.  At the same time, we need to 
        'total them up for overall totals on the first sheet.

        For Each MyTotalsRow As ListViewItem In TotalsRows
            ' The stashed rows are written at the current row and added into SheetTotals. Rows
            ' already shown through ShowTotalsRow were added when they were written, so they count
            ' as well.
            Dim X As Integer = 1
            For Each Item As ListViewItem.ListViewSubItem In MyTotalsRow.SubItems
                'Pump the data in row by row
                WorkSheet.Cells(YCount, X).Value = Item.Text
                'Total the row data and pump it in on the totals line
                If Me.SheetTotals.Count < X Then SheetTotals.Add(0)
                If IsNumeric(Item.Text) Then
                    SheetTotals(X - 1) += CType(Item.Text, Double)
                End If
                X += 1
            Next
            X = 1
            YCount += 1
        Next
    End Sub
    ''' <summary>
    ''' Puts the final totals row in place for all the totals.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowFinalTotals()


        ' Leaves one blank row between the stacked rows and the final totals.
        YCount += 1

        Dim X As Integer = 1

        For Each value As Double In SheetTotals
            ' Zero totals are left blank, so columns with no numeric text stay empty, and so does
            ' a column whose numbers sum to zero.
            If Not value = 0 Then WorkSheet.Cells(YCount, X).Value = value
            X += 1
        Next
        YCount += 1
    End Sub
    ''' <summary>
    '''     Adds the column headers for the listview
    ''' </summary>
    ''' <param name="Row">Which row to put the headers in</param>
    ''' <param name="Column">Which column to start with</param>
    ''' <param name="Columns">Which columns to add</param>
    ''' <param name="Worksheet">Which Worksheet to pump the data into</param>
    ''' <remarks></remarks>
    Private Sub AddColumns(ByVal Row As Integer, ByVal Column As Integer, ByVal Columns As ListView.ColumnHeaderCollection, ByVal Worksheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim ColPercent As Double
        For Each Item As ColumnHeader In Columns
            Worksheet.Cells(Row, Column).Value = Item.Text

            'Set it as bold.  :-)
            Worksheet.Cells(Row, Column).Font.Bold = True

            'Add colors
            Worksheet.Cells(Row, Column).Interior.Color = ColorTranslator.ToOle(Color.LightBlue)

            'Figure out the column width percentage


            ColPercent = (CDbl(Item.Width) / Me.TotalListWidth) * TotalExcelWidth

            ' Setting ColumnWidth through a cell sizes the whole column, so a later export
            ' overwrites the widths set here.
            Worksheet.Cells(Row, Column).ColumnWidth = (ColPercent * 13.57) / 100
            Column += 1
        Next
    End Sub
    ''' <summary>
    ''' Same as the ListView version, but it takes the header caption and the grid column width.
    ''' </summary>
    Private Sub AddColumns(ByVal Row As Integer, ByVal Column As Integer, ByVal Columns As Infragistics.Win.UltraWinGrid.ColumnsCollection, ByVal Worksheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim ColPercent As Double

        For Each Item As Infragistics.Win.UltraWinGrid.UltraGridColumn In Columns

            Worksheet.Cells(Row, Column).Value = Item.Header.Caption

            'Set it as bold.  :-)
            Worksheet.Cells(Row, Column).Font.Bold = True

            'Add colors
            Worksheet.Cells(Row, Column).Interior.Color = ColorTranslator.ToOle(Color.LightBlue)

            'Figure out the column width percentage


            ColPercent = (CDbl(Item.Width) / Me.TotalListWidth) * TotalExcelWidth

            Worksheet.Cells(Row, Column).ColumnWidth = (ColPercent * 13.57) / 100
            Column += 1
        Next
    End Sub
    ''' <summary>
    ''' Headers come only from band 0. This grid export adds nothing to SheetTotals or TotalsRows.
    ''' </summary>
    Public Sub ExportListViewToExcel(ByVal grdData As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal Title As String, ByVal ShowTotalsRow As Boolean, ByVal ShowWhenDone As Boolean)
        Logging.WriteToLog("ExportList()", Logging.DiagnosticLevel.InfoLog)
        If Not exc Is Nothing Then


            Cursor.Current = Cursors.WaitCursor
            Try
                'Establish the column count
                TotalListWidth = grdData.Width
                WorkSheet.Name = "WelvoVia Dash Export"
                Logging.WriteToLog("Worksheet Name:  Welvovia Dash Export", Logging.DiagnosticLevel.InfoLog)


                If Not WorkSheet Is Nothing Then


                    Dim xIndex As Integer = 1
                    'Add the column headers
                    Logging.WriteToLog("Worksheet Created", Logging.DiagnosticLevel.InfoLog)
                    WorkSheet.Cells(YCount, xIndex).Font.Bold = True
                    WorkSheet.Cells(YCount, xIndex).Value = Title
                    YCount += 1

                    'Add the columns.  
                    AddColumns(YCount, xIndex, grdData.DisplayLayout.Bands(0).Columns, WorkSheet)

                    xIndex = 1
                    YCount += 1


                    Dim LastRow As ListViewItem = Nothing


                    For Each Row As Infragistics.Win.UltraWinGrid.UltraGridRow In grdData.Rows
                        ' A row with no Cells is taken to be a group-by row. Its child rows are
                        ' written in its place, and nested group-by rows are expanded as well.
                        If Not Row.Cells Is Nothing Then
                            For Each Entry As Infragistics.Win.UltraWinGrid.UltraGridColumn In Row.Band.Columns
                                WorkSheet.Cells(YCount, xIndex).Value = Row.Cells(Entry).Text
                                xIndex += 1
                            Next
                            xIndex = 1
                            YCount += 1

                            'Deal with the group-by stuff.
                        Else

                            For Each subEntry As Infragistics.Win.UltraWinGrid.UltraGridRow In CType(Row, Infragistics.Win.UltraWinGrid.UltraGridGroupByRow).Rows
                                If subEntry.Cells Is Nothing Then
                                    WriteGridRow(subEntry)
                                    Continue For
                                End If

                                For Each subEntry2 As Infragistics.Win.UltraWinGrid.UltraGridColumn In subEntry.Band.Columns
                                    WorkSheet.Cells(YCount, xIndex).Value = subEntry.Cells(subEntry2).Text
                                    xIndex += 1
                                Next
                                xIndex = 1
                                YCount += 1
                            Next

                        End If

                    Next


                End If

                If ShowWhenDone Then
                    exc.Visible = True
                End If


            Catch ex As Exception
                Logging.WriteToLog("There was an error creating the spreadsheet.  Please make sure that Excel is installed and configured correctly. " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                MsgBox("There was an error creating the spreadsheet.  Please make sure that Excel is installed and configured correctly.", MsgBoxStyle.Critical)

            End Try
            Cursor.Current = Cursors.Default
        Else
            Logging.WriteToLog("Could not create an instance of Excel.", Logging.DiagnosticLevel.ErrorLog)
            MsgBox("Could not create an instance of Excel.", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub WriteGridRow(ByVal Row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        If Not Row.Cells Is Nothing Then
            Dim xIndex As Integer = 1
            For Each Entry As Infragistics.Win.UltraWinGrid.UltraGridColumn In Row.Band.Columns
                WorkSheet.Cells(YCount, xIndex).Value = Row.Cells(Entry).Text
                xIndex += 1
            Next
            YCount += 1
        Else
            For Each subEntry As Infragistics.Win.UltraWinGrid.UltraGridRow In CType(Row, Infragistics.Win.UltraWinGrid.UltraGridGroupByRow).Rows
                WriteGridRow(subEntry)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Call Save first if the output should be kept, because this closes the workbook and quits
    ''' Excel.
    ''' </summary>
    Public Sub CloseExcel()
        Workbook.Close()
        exc.Quit()
    End Sub

#End Region


    ' IDisposable
#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Dispose only clears the references. It does not close the workbook or quit Excel, so
        ' CloseExcel is needed for that.
        If Not Me.disposedValue Then
            If disposing Then
            End If

            WorkSheet = Nothing
            Sheets = Nothing
            Workbook = Nothing
            Workbooks = Nothing
            exc = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


End Class
