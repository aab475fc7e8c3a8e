' Toolbar buttons and the grid's right-click menu act on the rows of the custom-table grid: Excel
' export, printing, group-by toggling, refresh, Word and email merges, jumps to linked contacts,
' companies or groups, bulk field replacement, and copy/paste of records. Most handlers read
' `Datagrid.Selected.Rows`, treat each row's `ListObject` as a `CustomSubEntity`, and pass it to
' `PrimaryTable`, `MetadataManager` or `MergeToWord`. Copy, paste and the menu's Opening handler
' share one clipboard text format, `PrimaryTable:<display name>|ID:<guid>|ID:<guid>...`. Some
' handlers are called directly with Nothing arguments, so those handlers must not read sender or
' e.
Imports Act.Framework
Imports Act.Framework.MutableEntities
Imports Act.Framework.CustomEntities
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports System.ComponentModel
Imports Infragistics.Win
Imports System.Runtime.InteropServices.Marshal


Partial Public Class CSEDataGrid
    Inherits System.Windows.Forms.UserControl

#Region " Private Members "
#End Region

#Region " Controls "

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Exports the whole grid to a path the user picks, then opens the file with the program
    ''' associated with .xls. Failures are logged, never rethrown.
    ''' </summary>
    Private Sub btnExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToExcel.Click
        Dim Dialog As New SaveFileDialog
        Dialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' The default name comes from the table's display name. For example, a table shown as
        ' Projects gives "Projects Export.xls".
        Dialog.FileName = PrimaryTable.DisplayName & " Export.xls"
        Dialog.Filter = "(*.xls)|*.xls"

        If Dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                UltraGridExcelExporter1.Export(Datagrid, Dialog.FileName)
                ' This runs only after a successful export. If it throws, the catch blocks below
                ' log it even though the file was already written.
                Process.Start(Dialog.FileName)
            Catch ioEx As IO.IOException
                ' The test matches the exception's message text. A message worded any other way
                ' falls through to the error-level branch.
                If ioEx.Message.Contains("being used by another process") Then
                    Log.WriteToLog("The file is already open by another program.  Make sure that the file is closed and try again.", ioEx, Log.DiagnosticLevel.InfoLog)
                Else
                    Log.WriteToLog("There was an unexpected error creating the excel spreadsheet.", ioEx, Log.DiagnosticLevel.ErrorLog)
                End If
            Catch ex As Exception
                Log.WriteToLog("There was an error exporting the data to excel.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The main part of the split button runs the same Word merge as the menu items. The menu
    ''' handler ignores its arguments, so Nothing is passed.
    ''' </summary>
    Private Sub btnMergeToWord_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnMergeToWord.ButtonClick
        mnuMergeToWord_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Toggles the Outlook group-by view. The Checked state of the button is kept in step with the
    ''' current view style.
    ''' </summary>
    Private Sub btnGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroup.Click
        If Datagrid.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy Then
            ' Grouped columns are collected first and removed afterwards, so `SortedColumns` is
            ' not modified while it is being enumerated.
            Dim groupedColumns As New List(Of UltraGridColumn)
            ' Only band 0 is examined, so grouping in child bands is left as it is.
            For Each c As UltraGridColumn In Datagrid.DisplayLayout.Bands(0).SortedColumns
                If c.IsGroupByColumn Then
                    groupedColumns.Add(c)
                End If
            Next
            btnGroup.Checked = False
            Datagrid.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.Vertical
            For Each c As UltraGridColumn In groupedColumns
                ' Switching the view style alone would leave these columns flagged as group-by
                ' columns. Removing them from the sort list clears both the grouping and the sort
                ' they imposed.
                Datagrid.DisplayLayout.Bands(0).SortedColumns.Remove(c)
            Next
            ' The focus-lost handler is called directly with Nothing arguments once the layout has
            ' changed.
            DataGrid_LostFocus(Nothing, Nothing)
        Else
            btnGroup.Checked = True
            Datagrid.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        End If
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        UpdateGrid()
    End Sub

    ''' <summary>
    ''' Shows a print preview of the grid in its current layout, owned by this control. The preview
    ''' dialog is disposed once the user closes it.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim doc As New UltraGridPrintDocument
        doc.Grid = Datagrid
        Dim dialog As New Infragistics.Win.Printing.UltraPrintPreviewDialog
        dialog.Document = doc
        dialog.ShowDialog(Me)
        dialog.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the bound entities of the selected rows in selection order. With no selection it
    ''' returns an empty list, never Nothing.
    ''' </summary>
    Public Function GetSelectedRowValues() As List(Of Act.Framework.MutableEntities.MutableEntity)
        Dim values As New List(Of Act.Framework.MutableEntities.MutableEntity)
        If Datagrid.Selected.Rows.Count > 0 Then
            For Each r As UltraGridRow In Datagrid.Selected.Rows
                values.Add(r.ListObject)
            Next
        End If
        Return values
    End Function

    ''' <summary>
    ''' Same as above, but over the grid's top-level `Rows` collection rather than the selection.
    ''' </summary>
    Public Function GetAllRowValues() As List(Of Act.Framework.MutableEntities.MutableEntity)
        Dim values As New List(Of Act.Framework.MutableEntities.MutableEntity)
        If Datagrid.Rows.Count > 0 Then
            For Each r As UltraGridRow In Datagrid.Rows
                values.Add(r.ListObject)
            Next
        End If
        Return values
    End Function

    ''' <summary>
    ''' Returns the selected grid row objects themselves, for callers that need cells or layout
    ''' rather than the bound entity. The list is empty when nothing is selected.
    ''' </summary>
    Public Function GetSelectedRows() As List(Of UltraGridRow)
        Dim values As New List(Of UltraGridRow)
        If Datagrid.Selected.Rows.Count > 0 Then
            For Each r As UltraGridRow In Datagrid.Selected.Rows
                values.Add(r)
            Next
        End If
        Return values
    End Function

    ''' <summary>
    ''' Returns every row in the grid's top-level `Rows` collection, or an empty list.
    ''' </summary>
    Public Function GetAllRows() As List(Of UltraGridRow)
        Dim values As New List(Of UltraGridRow)
        If Datagrid.Rows.Count > 0 Then
            For Each r As UltraGridRow In Datagrid.Rows
                values.Add(r)
            Next
        End If

        Return values
    End Function

    ''' <summary>
    ''' Gathers the IDs of the contacts linked to every selected row and reloads them as one
    ''' `ContactList`. It then makes that list the application's current contact lookup, opening
    ''' detail view for exactly one contact and list view for several. If nothing is linked, no view
    ''' changes.
    ''' </summary>
    Private Sub mnuGoToContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGoToContact.Click
        If Datagrid.Selected.Rows.Count > 0 Then
            If PrimaryTable IsNot Nothing AndAlso PrimaryTable.AllowedLinkToContact Then
                Dim contactIDList As New ArrayList
                For Each uRow As UltraGridRow In Datagrid.Selected.Rows
                    Dim row As CustomSubEntity = uRow.ListObject
                    ' A row with no linked contacts may return Nothing, and that row is simply
                    ' skipped.
                    Dim contacts As Act.Framework.Contacts.ContactList = row.GetContacts(Nothing)
                    If Not contacts Is Nothing Then
                        For Each c As Act.Framework.Contacts.Contact In contacts
                            contactIDList.Add(c.ID)
                        Next
                    End If
                Next

                ' Passing `GetType(Guid)` to `ToArray` makes a typed `Guid()` array instead of
                ' `Object()`, which the by-ID fetch needs. With no linked contacts the array is
                ' empty.
                Dim contactList As Act.Framework.Contacts.ContactList = MetadataManager.ActFwk.Contacts.GetContactsByID(Nothing, contactIDList.ToArray(GetType(System.Guid)))
                If Not contactList Is Nothing AndAlso contactList.Count > 0 Then
                    MetadataManager.ActUI.ApplicationState.SetCurrentContactList(contactList, MetadataManager.ActFwk.Lookups.LookupContacts(contactList))
                    If contactList.Count = 1 Then
                        MetadataManager.ActUI.UIContactManager.ShowDetailView()
                    Else
                        MetadataManager.ActUI.UIContactManager.ShowListView()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the contact jump, but over linked companies. One company is made current through
    ''' `ShowCompany` before detail view. Several replace `CurrentCompanyList` and open list view,
    ''' with no lookup built.
    ''' </summary>
    Private Sub mnuGoToCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGoToCompany.Click
        If Datagrid.Selected.Rows.Count > 0 Then
            If PrimaryTable.AllowedLinkToCompany Then
                Dim companyIDList As New ArrayList
                For Each uRow As UltraGridRow In Datagrid.Selected.Rows
                    Dim row As CustomSubEntity = uRow.ListObject
                    Dim companies As Act.Framework.Companies.CompanyList = row.GetCompanies(Nothing)
                    If Not companies Is Nothing Then
                        For Each c As Act.Framework.Companies.Company In companies
                            companyIDList.Add(c.ID)
                        Next
                    End If
                Next

                Dim companyList As Act.Framework.Companies.CompanyList = MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, companyIDList.ToArray(GetType(System.Guid)))
                If Not companyList Is Nothing AndAlso companyList.Count > 0 Then
                    If companyList.Count = 1 Then
                        MetadataManager.ActUI.UICompanyManager.ShowCompany(companyList(0))
                        MetadataManager.ActUI.UICompanyManager.ShowDetailView()
                    Else
                        MetadataManager.ActUI.ApplicationState.CurrentCompanyList = companyList
                        MetadataManager.ActUI.UICompanyManager.ShowListView()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the company jump, for the groups linked to the selected rows.
    ''' </summary>
    Private Sub mnuGoToGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGoToGroup.Click
        If Datagrid.Selected.Rows.Count > 0 Then
            If PrimaryTable.AllowedLinkToGroup Then
                Dim groupIDList As New ArrayList
                For Each uRow As UltraGridRow In Datagrid.Selected.Rows
                    Dim row As CustomSubEntity = uRow.ListObject
                    Dim rowGroups As Act.Framework.Groups.GroupList = row.GetGroups(Nothing)
                    If Not rowGroups Is Nothing Then
                        For Each g As Act.Framework.Groups.Group In rowGroups
                            groupIDList.Add(g.ID)
                        Next
                    End If
                Next

                Dim groupList As Act.Framework.Groups.GroupList = MetadataManager.ActFwk.Groups.GetGroupsByID(Nothing, groupIDList.ToArray(GetType(System.Guid)))
                If Not groupList Is Nothing AndAlso groupList.Count > 0 Then
                    If groupList.Count = 1 Then
                        ' `ShowGroup` must come before `ShowDetailView` so the detail view opens
                        ' on this group.
                        MetadataManager.ActUI.UIGroupManager.ShowGroup(groupList(0))
                        MetadataManager.ActUI.UIGroupManager.ShowDetailView()
                    Else
                        MetadataManager.ActUI.ApplicationState.CurrentGroupList = groupList
                        MetadataManager.ActUI.UIGroupManager.ShowListView()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passing True asks `MergeToWord` to create a new template for this table. The edit handler
    ''' below passes False to edit an existing one.
    ''' </summary>
    Private Sub mnuNewTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNewTemplate.Click, mnuBtnNewTemplate.Click
        Dim merger As New MergeToWord(MetadataManager)
        merger.EditTemplate(True, PrimaryTable)
    End Sub

    Private Sub mnuEditTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditTemplate.Click, mnuBtnEditTemplate.Click
        Dim merger As New MergeToWord(MetadataManager)
        merger.EditTemplate(False, PrimaryTable)
    End Sub

    ''' <summary>
    ''' Merges the selected rows' entities into Word. With nothing selected it does nothing, which
    ''' also covers the direct call from the split button.
    ''' </summary>
    Private Sub mnuMergeToWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMergeToWord.Click, mnuBtnMergeToWord.Click
        If Datagrid.Selected.Rows.Count > 0 Then
            Dim merger As New MergeToWord(MetadataManager)
            Dim values As New ArrayList
            For Each r As UltraGridRow In Datagrid.Selected.Rows
                values.Add(r.ListObject)
            Next
            merger.PerformMerge(values, PrimaryTable, Nothing, MergeToWord.MergeTypes.Word)
        End If
    End Sub

    ''' <summary>
    ''' Shared by the toolbar button and both email-merge menu items. It is identical to the Word
    ''' merge except for `MergeTypes.Email`.
    ''' </summary>
    Private Sub btnSendMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendMail.Click, mnuSendEmailMerge.Click, mnuSendEmailMerge2.Click
        If Datagrid.Selected.Rows.Count > 0 Then
            Dim merger As New MergeToWord(MetadataManager)
            Dim values As New ArrayList
            For Each r As UltraGridRow In Datagrid.Selected.Rows
                values.Add(r.ListObject)
            Next
            merger.PerformMerge(values, PrimaryTable, Nothing, MergeToWord.MergeTypes.Email)
        End If
    End Sub

    ''' <summary>
    ''' Enables the selection-dependent items only when at least one row is selected. It then
    ''' decides whether Paste is enabled from the clipboard contents.
    ''' </summary>
    Private Sub mnuGridRightClick_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuGridRightClick.Opening
        If Datagrid.Selected.Rows.Count = 0 Then
            mnuMergeToWord.Enabled = False
            mnuGoToContact.Enabled = False
            mnuGoToCompany.Enabled = False
            mnuGoToGroup.Enabled = False
            mnuGoToOpportunity.Enabled = False
            mnuSendEmailMerge.Enabled = False
            mnuSendEmailMerge2.Enabled = False
            mnuCopy.Enabled = False
            mnuReplaceFieldValues.Enabled = False
        Else
            mnuMergeToWord.Enabled = True
            mnuGoToContact.Enabled = True
            mnuGoToCompany.Enabled = True
            mnuGoToGroup.Enabled = True
            mnuGoToOpportunity.Enabled = True
            mnuSendEmailMerge.Enabled = True
            mnuSendEmailMerge2.Enabled = True
            mnuCopy.Enabled = True
            mnuReplaceFieldValues.Enabled = True
        End If

        ' Any text that does not fit the copy format makes one of the index lookups below throw.
        ' The catch turns that into a disabled Paste item.
        Dim clipboardText As String = Clipboard.GetText
        Try
            Dim mySplit As String() = clipboardText.Split("|")
            Dim entityType As String = mySplit(0).Split(":")(1)
            ' The ID value itself is not used. Reading it makes text with no `|ID:` segment throw,
            ' so Paste stays disabled.
            Dim id As String = mySplit(1).Split(":")(1)
            ' Pasting is allowed only between grids on the same table. For example,
            ' "PrimaryTable:Projects|ID:..." enables Paste only where the table's display name is
            ' Projects.
            If PrimaryTable.DisplayName = entityType Then
                mnuPaste.Enabled = True
            Else
                mnuPaste.Enabled = False
            End If
        Catch ex As Exception
            mnuPaste.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Opens the field-replacement dialog for the selected records. The records are reloaded by ID
    ''' through the table's manager, so the dialog gets a `CustomEntityList` rather than the grid's
    ''' bound objects.
    ''' </summary>
    Private Sub mnuReplaceFieldValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReplaceFieldValues.Click
        Dim replaceForm As New ReplaceField(MetadataManager)
        replaceForm.CustomTable = PrimaryTable

        Dim selectedEntities As New List(Of CustomSubEntity)
        Dim customEntityIDList As New List(Of System.Guid)
        For Each r As UltraGridRow In Datagrid.Selected.Rows
            selectedEntities.Add(r.ListObject)
            customEntityIDList.Add(CType(r.ListObject, CustomSubEntity).ID)
        Next

        ' The `DirectCast` requires the table's manager to be a `CustomEntityManager(Of
        ' CustomSubEntity)`; any other manager type raises `InvalidCastException`.
        Dim collection As CustomEntityList(Of CustomSubEntity) = DirectCast(PrimaryTable.Manager, CustomEntityManager(Of CustomSubEntity)).GetCustomEntitiesByID(Nothing, customEntityIDList.ToArray())
        replaceForm.Entities = collection

        replaceForm.ShowDialog()
        replaceForm.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the selected rows to the clipboard as text, not as objects. For two rows on Projects
    ''' this gives "PrimaryTable:Projects|ID:&lt;guid1&gt;|ID:&lt;guid2&gt;". A display name
    ''' containing "|" or ":" would not parse back to the same name.
    ''' </summary>
    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        Dim result As String = "PrimaryTable:" & PrimaryTable.DisplayName
        For Each row As UltraGridRow In Datagrid.Selected.Rows
            Dim customEntity As CustomSubEntity = row.ListObject
            result += "|ID:" & customEntity.ID.ToString()
        Next

        Clipboard.SetText(result)
    End Sub

    ''' <summary>
    ''' Recreates each record named on the clipboard as a new record of the same table, then saves
    ''' it. Records are copied one at a time.
    ''' </summary>
    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        Dim clipboardText As String = Clipboard.GetText
        Dim idList As New ArrayList
        Dim entityType As String
        Try
            Try
                Dim mySplit As String() = clipboardText.Split("|")
                entityType = mySplit(0).Split(":")(1)
                For i As Integer = 1 To mySplit.Length - 1
                    idList.Add(mySplit(i).Split(":")(1))
                Next
            Catch
                ' Malformed clipboard text ends the paste silently. Because this Return sits
                ' inside the outer Try, the Finally block still refreshes the grid.
                Return
            End Try

            ' Text copied from another table is ignored without any message.
            If PrimaryTable.DisplayName = entityType Then
                Dim count As Integer = idList.Count
                Dim currentNumber As Integer = 0
                For Each id As String In idList
                    currentNumber += 1
                    ' An ID that no longer resolves to a record is skipped.
                    Dim entity As CustomSubEntity = PrimaryTable.Item(id)
                    If Not entity Is Nothing Then
                        ' `CreateRecord(False)` supplies the new, empty record that receives the
                        ' copied values.
                        Dim newEntity As CustomSubEntity = Me.CreateRecord(False)
                        For Each f As Field In PrimaryTable.FieldDescriptors
                            ' Read-only fields and related-entity fields are left as the new
                            ' record has them. Lookup fields fall into the empty branch, so they
                            ' are not copied either.
                            If Not f.IsReadOnly AndAlso Not f.IsRelatedEntityField Then
                                If f.IsLookupField Then
                                Else
                                    f.SetValue(newEntity, f.GetValue(entity))
                                End If
                            End If
                        Next
                        ' Each copy is saved as soon as its fields are set. An exception on a
                        ' later ID stops the loop, but the copies already saved are kept and then
                        ' shown by the refresh.
                        newEntity.Update()
                    End If
                Next
            End If
        Catch ex As Exception
            Log.WriteToLog("There was a problem creating the records", ex, Log.DiagnosticLevel.ErrorLog)
        Finally
            Me.UpdateGrid()
        End Try
    End Sub

    ''' <summary>
    ''' Runs for each exported data cell and clears all four borders of that worksheet cell.
    ''' </summary>
    Private Sub UltraGridExcelExporter1_CellExported(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.ExcelExport.CellExportedEventArgs) Handles UltraGridExcelExporter1.CellExported
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.BottomBorderStyle = Infragistics.Excel.CellBorderLineStyle.None
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.TopBorderStyle = Infragistics.Excel.CellBorderLineStyle.None
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.LeftBorderStyle = Infragistics.Excel.CellBorderLineStyle.None
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.RightBorderStyle = Infragistics.Excel.CellBorderLineStyle.None
    End Sub

    ''' <summary>
    ''' Gives each exported header cell a light blue fill and clears its top, left and right
    ''' borders. The bottom border keeps the exporter's format.
    ''' </summary>
    Private Sub UltraGridExcelExporter1_HeaderCellExported(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.ExcelExport.HeaderCellExportedEventArgs) Handles UltraGridExcelExporter1.HeaderCellExported
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.FillPatternBackgroundColor = Color.LightBlue
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.TopBorderStyle = Infragistics.Excel.CellBorderLineStyle.None
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.LeftBorderStyle = Infragistics.Excel.CellBorderLineStyle.None
        e.CurrentWorksheet.Rows(e.CurrentRowIndex).Cells(e.CurrentColumnIndex).CellFormat.RightBorderStyle = Infragistics.Excel.CellBorderLineStyle.None
    End Sub

#End Region

End Class
