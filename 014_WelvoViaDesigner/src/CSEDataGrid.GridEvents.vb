' Handles the mouse, keyboard and button events of a grid user control that lists custom
' sub-entity records. Filter, sort and summary changes made in the grid are copied back into the
' relationship or custom table and its GridColumn settings, so the layout can be stored. Typing
' while a column is sorted builds a type-ahead string that selects the first matching row, and a
' background thread clears that string after about three idle seconds; objSearchLock guards the
' string, the countdown and the running flag, which the UI thread and that thread share. The
' buttons create linked records, delete the selected rows or choose columns, and each one finishes
' by calling UpdateGrid.
Imports System.Threading
Imports System.ComponentModel
Imports Act.Framework.Searches
Imports System.Data
Imports Act.Framework.CustomEntities
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities

Partial Public Class CSEDataGrid
  Inherits System.Windows.Forms.UserControl

  '==================================================================================================
  ' Variables 
  '==================================================================================================
#Region " Variables "
  ''' <summary>
  ''' Taken by both the UI thread and the countdown thread before they touch SearchString,
  ''' SearchStringResetTime or bSearchResetRunning.
  ''' </summary>
  Private ReadOnly objSearchLock As New Object()
  ''' <summary>
  ''' True while a ResetSearchString thread is counting down, so SearchForRow starts at most one
  ''' such thread at a time; it is set and cleared only under objSearchLock.
  ''' </summary>
  Private bSearchResetRunning As Boolean = False

#End Region

  '==================================================================================================
  ' Controls
  '==================================================================================================
#Region " Controls "

#End Region

  '==================================================================================================
  ' Events
  '==================================================================================================
#Region " Events "

#End Region

  '==================================================================================================
  ' Grid Events 
  '==================================================================================================
#Region " Grid Events "
  ''' <summary>
  ''' Turns the band 0 filters into XML: a GridFilter root, one ColumnFilter per column that has
  ''' conditions (keyed by header caption), and one FilterCondition per condition. Columns without
  ''' conditions are left out, so clearing every filter stores an empty GridFilter element.
  ''' </summary>
  Private Sub DataGrid_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles _DataGrid.AfterRowFilterChanged
    Dim sXMLFilter As New System.Text.StringBuilder()
    Dim objWriter As New System.Xml.XmlTextWriter(New System.IO.StringWriter(sXMLFilter))
    objWriter.WriteStartElement("GridFilter")
    For Each objColFilter As Infragistics.Win.UltraWinGrid.ColumnFilter In Datagrid.DisplayLayout.Bands(0).ColumnFilters
      If objColFilter.FilterConditions.Count > 0 Then
        objWriter.WriteStartElement("ColumnFilter")
        objWriter.WriteAttributeString("Column", objColFilter.Column.Header.Caption)
        ' Operators are written as their integer enum values, so any code that reads the XML back
        ' must map them through the same enums.
        objWriter.WriteAttributeString("LogicalOperator", CInt(objColFilter.LogicalOperator))
        For Each objFilterCond As Infragistics.Win.UltraWinGrid.FilterCondition In objColFilter.FilterConditions
          objWriter.WriteStartElement("FilterCondition")
          If Not objFilterCond.CompareValue Is Nothing Then
            objWriter.WriteAttributeString("CompareValue", objFilterCond.CompareValue.ToString)
          Else
            objWriter.WriteAttributeString("CompareValue", CType(objFilterCond.CompareValue, String))
          End If
          objWriter.WriteAttributeString("ComparisonOperator", CInt(objFilterCond.ComparisionOperator))
          objWriter.WriteEndElement()
        Next
        objWriter.WriteEndElement()
      End If
    Next
    objWriter.WriteEndElement()
    ' Relationship wins when both targets are set; when neither is set the XML is built but stored
    ' nowhere, and the footer is still refreshed.
    If Not Me.Relationship Is Nothing Then
      Me.Relationship.GridFilter = sXMLFilter.ToString
    ElseIf Not Me.CustomTable Is Nothing Then
      Me.CustomTable.GridFilter = sXMLFilter.ToString
    End If
    SetFooterText()
  End Sub

  ''' <summary>
  ''' Merge and mail depend only on whether at least one row is selected; delete also needs
  ''' UserCanDelete, and when that is false this branch leaves btnDelete as it was.
  ''' </summary>
  Private Sub DataGrid_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles _DataGrid.AfterSelectChange
    If Datagrid.Selected.Rows.Count = 0 Then
      btnMergeToWord.Enabled = False
      btnSendMail.Enabled = False
      btnDelete.Enabled = False
    Else
      btnMergeToWord.Enabled = True
      btnSendMail.Enabled = True
      If MetadataManager.UserCanDelete Then
        btnDelete.Enabled = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Copies each band column's sort indicator onto the GridColumn whose Field.Name equals the band
  ''' column's property name, so the sort is kept with the column settings; columns without a Field
  ''' are skipped.
  ''' </summary>
  Private Sub DataGrid_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles _DataGrid.AfterSortChange
    If Not Columns Is Nothing Then
      For Each objColumn As GridColumn In Columns
        For Each objBandColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn In e.Band.Columns
          If Not objColumn.Field Is Nothing AndAlso objColumn.Field.Name = objBandColumn.PropertyDescriptor.Name Then
            objColumn.SortType = objBandColumn.SortIndicator
          End If
        Next
      Next
    End If
  End Sub

  ''' <summary>
  ''' Two passes: the first stores the summary type chosen in the dialog on the GridColumn with the
  ''' same field name; the second sets the display format of the edited column's summary according
  ''' to its field type.
  ''' </summary>
  Private Sub DataGrid_AfterSummaryDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSummaryDialogEventArgs) Handles _DataGrid.AfterSummaryDialog
    If Not Columns Is Nothing Then
      For Each objColumn As GridColumn In Columns
        If Not objColumn.Field Is Nothing AndAlso objColumn.Field.Name = e.Column.PropertyDescriptor.Name Then
          objColumn.SummaryType = GetSummaryType(e.Column)
        End If
      Next
    End If
    If Columns Is Nothing Then Exit Sub

    For Each objColumn As GridColumn In Columns
      If objColumn.Field Is e.Column.PropertyDescriptor Then
        If objColumn.SummaryType <> "" AndAlso objColumn.SummaryType <> "None" Then
          ' SummaryType holds pipe-separated entries; for example "A|-1" splits into "A" and "-1",
          ' and only "A" produces a format, because "-1" is skipped.
          Dim SummaryTypes() As String = objColumn.SummaryType.Split(New Char() {"|"c})
          Try
            For Each sType As String In SummaryTypes
              If sType <> "-1" Then
                Dim objSummary As Infragistics.Win.UltraWinGrid.SummarySettings = Nothing
                ' Keeps the last band 0 summary whose source column matches the edited column;
                ' every entry in SummaryTypes writes to that same summary, so the last entry other
                ' than "-1" decides its DisplayFormat.
                For Each sSummary As Infragistics.Win.UltraWinGrid.SummarySettings In Datagrid.DisplayLayout.Bands(0).Summaries
                  If sSummary.SourceColumn.Key = e.Column.Key Then
                    objSummary = sSummary
                  End If
                Next
                If Not objSummary Is Nothing Then
                  If objColumn.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Decimal Then
                    ' For a value of 1234.56 and type "A", Decimal shows "A = 1,234.56" and Number
                    ' (below) shows "A = 1,235".
                    objSummary.DisplayFormat = sType & " = {0:#,##0.00}"
                  ElseIf objColumn.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Number Then
                    objSummary.DisplayFormat = sType & " = {0:#,##0}"
                  ElseIf objColumn.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Currency Then
                    ' Currency takes its numeric format from GetCurrencyFormat for the field; any
                    ' other field type leaves DisplayFormat unchanged.
                    objSummary.DisplayFormat = sType & " = {0:" & GetCurrencyFormat(objColumn.Field) & "}"
                  End If
                End If
              End If
            Next
          Catch ex As Exception
            ' The Try wraps the whole loop, so one failure logs a warning and skips the remaining
            ' summary types for this column.
            Log.WriteToLog("", ex, Log.DiagnosticLevel.WarningLog, 0, False)
          End Try
        End If
      End If
    Next
  End Sub


  ''' <summary>
  ''' Opens the first selected row in a SubEntityForm unless a CellDoubleClick handler sets
  ''' DoNotOpen. The form comes from Screen, or else from the first screen of CustomTable. The list
  ''' handed to the form is fetched again by ID from CustomTable or PrimaryTable, or else
  ''' CustomEntityList is used as it stands; the selected row is then looked up in that list by ID.
  ''' </summary>
  Private Sub DataGrid_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles _DataGrid.DoubleClickRow
    If Datagrid.Selected.Rows.Count > 0 Then
      Dim ea As New CellDoubleClickEventArgs(0, 0)
      RaiseEvent CellDoubleClick(sender, ea)
      If Not ea.DoNotOpen Then
        Dim sf As SubEntityForm = Nothing
        If Screen Is Nothing Then
          If Not CustomTable Is Nothing AndAlso Me.CustomTable.Screens.Count > 0 Then
            sf = CustomTable.Screens(0).EntityForm
          End If
        Else
          sf = Screen.EntityForm
        End If
        If Not sf Is Nothing Then
          Dim objCEL As CustomEntityList(Of CustomSubEntity)
          If Not Me.CustomTable Is Nothing Then
            ' Only Selected.Rows(0) is used; any other selected rows are ignored.
            objCEL = Me.CustomTable.Manager.GetCustomEntitiesByID(Nothing, New Guid() {CType(Datagrid.Selected.Rows(0).ListObject, CustomSubEntity).ID})
            sf.SubEntityList = objCEL
          ElseIf Not PrimaryTable Is Nothing Then
            objCEL = PrimaryTable.Manager.GetCustomEntitiesByID(Nothing, New Guid() {CType(Datagrid.Selected.Rows(0).ListObject, CustomSubEntity).ID})
            sf.SubEntityList = objCEL
          Else
            objCEL = CustomEntityList
            sf.SubEntityList = objCEL
          End If
          Dim isSelected As CustomSubEntity = Datagrid.Selected.Rows(0).ListObject
          For Each csSub As CustomSubEntity In objCEL
            ' IDs are compared by their string forms, so the match depends only on the GUID values
            ' and not on whether the objects are the same.
            If isSelected.ID.ToString = csSub.ID.ToString Then
              sf.SubEntity = csSub
              ' The form opens modeless and is owned by this control, so this handler returns as
              ' soon as the form is shown.
              AddHandler sf.Closed, AddressOf SubEntityForm_Closed
              sf.Show(Me)
              Exit Sub
            End If
          Next
          ' Reached when the ID is not in objCEL, for example when the fetch by ID returns an
          ' empty list because the record is gone.
          MsgBox("The selected record could not be found.  It may have been deleted", MsgBoxStyle.Information, "Could not find record")
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Delete runs the same path as the delete button, including its confirmation, but only when
  ''' UserCanDelete. Backspace removes the last type-ahead character and searches again; with an
  ''' empty string it does nothing.
  ''' </summary>
  Private Sub DataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _DataGrid.KeyDown
    If e.KeyCode = Keys.Delete Then
      If MetadataManager.UserCanDelete Then btnDelete_Click(Nothing, Nothing)
    ElseIf e.KeyCode = Keys.Back Then
      ' SearchForRow takes objSearchLock again while this lock is held; SyncLock can be re-entered
      ' on the same thread, so this does not block.
      SyncLock objSearchLock
        If SearchString.Length > 0 Then
          SearchString = SearchString.Substring(0, SearchString.Length - 1)
          SearchForRow()
        End If
      End SyncLock
    End If
  End Sub

  ''' <summary>
  ''' Type-ahead runs only while band 0 has a sorted column, because SearchForRow matches against
  ''' the first sorted column. Only printable ASCII (32 to 126) counts, and it is upper-cased to
  ''' match the upper-cased cell text.
  ''' </summary>
  Private Sub DataGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _DataGrid.KeyPress
    If Datagrid.DisplayLayout.Bands(0).HasSortedColumns Then
      If Asc(e.KeyChar) >= 32 AndAlso Asc(e.KeyChar) <= 126 Then
        Dim sKeyChar As String = UCase(e.KeyChar)
        SyncLock objSearchLock
          SearchString &= sKeyChar
        End SyncLock
        SearchForRow()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Walks the filtered-in, non-group-by rows in grid order and selects the first whose value in
  ''' the first sorted column starts with SearchString. Every other row with a non-null value is
  ''' deselected, and rows with a null value keep their state. For example, "SM" against Smith then
  ''' Smythe selects Smith only. The idle countdown is then restarted.
  ''' </summary>
  Private Sub SearchForRow()
    ' Precondition: band 0 has at least one sorted column, which the KeyPress caller checks before
    ' adding a character.
    Dim objColumnSort As Infragistics.Win.UltraWinGrid.UltraGridColumn = Datagrid.DisplayLayout.Bands(0).SortedColumns.Item(0)
    Dim bFound As Boolean = False
    For Each objRow As Infragistics.Win.UltraWinGrid.UltraGridRow In Datagrid.Rows.GetFilteredInNonGroupByRows
      Dim sCheck As String = objRow.Cells(objColumnSort).Value
      If Not sCheck Is Nothing Then
        ' Once bFound is set, later matches fall into the Else branch and are deselected, so this
        ' search leaves at most one row selected.
        If Not bFound AndAlso sCheck.ToString.ToUpper.StartsWith(Me.SearchString) Then
          objRow.Selected = True
          Datagrid.ActiveRowScrollRegion.ScrollRowIntoView(objRow)
          bFound = True
        Else
          objRow.Selected = False
        End If
      End If
    Next
    SyncLock objSearchLock
      ' Counted down one step per second by ResetSearchString.
      Me.SearchStringResetTime = 3
      ' Only one countdown thread counts down at a time. A keystroke while it is counting just pushes
      ' SearchStringResetTime back to 3, so the search string clears about three idle seconds after
      ' the last key rather than after the first.
      If Not bSearchResetRunning Then
        bSearchResetRunning = True
        tResetSearchString = New Thread(AddressOf ResetSearchString)
        tResetSearchString.Start()
      End If
    End SyncLock
  End Sub

  ''' <summary>
  ''' Each pass takes the lock and either decrements SearchStringResetTime or, once it reaches zero,
  ''' clears the string and the running flag; the thread then sleeps one second outside the lock.
  ''' Starting from 3, passes see 3, 2, 1 and then 0, so the string clears about three seconds after
  ''' the last reset.
  ''' </summary>
  Private Sub ResetSearchString()
    Dim bContinue As Boolean = False
    Do
      SyncLock objSearchLock
        If Me.SearchStringResetTime > 0 Then
          Me.SearchStringResetTime -= 1
        Else
          ' The field is cleared directly: the property's Invoke would wait for the UI thread,
          ' which may itself be waiting for this lock.
          Me._SearchString = ""
          ' The flag is cleared in the same locked step as the string, so a keystroke that arrives
          ' afterwards starts a new thread instead of relying on this one, which is about to exit.
          bSearchResetRunning = False
          bContinue = True
        End If
      End SyncLock
      ' The sleep runs outside the lock, so keystrokes can take it in the meantime and push the
      ' counter back to 3.
      Thread.Sleep(1000) 'should make this thread "sleep" for 1 second
    Loop Until bContinue = True
  End Sub

  ''' <summary>
  ''' Treats the mouse leaving the grid like a loss of focus by calling that handler with Nothing
  ''' arguments.
  ''' </summary>
  Private Sub DataGrid_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DataGrid.MouseLeave
    DataGrid_LostFocus(Nothing, Nothing)
  End Sub

#End Region

  '==================================================================================================
  ' Buttons 
  '==================================================================================================
#Region " Buttons "
  ''' <summary>
  ''' Creates a row in PrimaryTable, links it, saves it, refreshes the grid and, if asked, opens it
  ''' modally. Returns the record, or Nothing when PrimaryTable is Nothing or when no link can be
  ''' made (after a message). For a Contact, Company or Group parent it attaches the current ACT
  ''' contact, company or group; for Opportunity it attaches nothing; for any other parent it copies
  ''' ParentRecord's links, or uses the current application state when there is no ParentRecord.
  ''' </summary>
  Private Function CreateRecord(ByVal ShowRecord As Boolean) As CustomSubEntity
    If Not PrimaryTable Is Nothing Then
      ' The parent is saved before the child is created and its links are read below.
      If Not ParentRecord Is Nothing Then ParentRecord.Update()
      Dim MyRecord As CustomSubEntity = PrimaryTable.CreateRow
      If ParentTableName = "Contact" Then
        MyRecord.SetContacts(MetadataManager.ActFwk.Contacts.GetContactAsContactList(MetadataManager.ActUI.ApplicationState.CurrentContact))
        ' An all-empty CompanyID means the contact has no company; the IDs are compared as
        ' strings.
        If PrimaryTable.AllowedLinkToCompany AndAlso MetadataManager.ActUI.ApplicationState.CurrentContact.CompanyID.ToString <> Guid.Empty.ToString Then
          MyRecord.SetCompanies(MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, New Guid() {MetadataManager.ActUI.ApplicationState.CurrentContact.CompanyID}))
        End If
      ElseIf ParentTableName = "Company" Then
        MyRecord.SetCompanies(MetadataManager.ActFwk.Companies.GetCompanyAsCompanyList(MetadataManager.ActUI.ApplicationState.CurrentCompany))
      ElseIf ParentTableName = "Group" Then
        MyRecord.SetGroups(MetadataManager.ActFwk.Groups.GetGroupAsGroupList(MetadataManager.ActUI.ApplicationState.CurrentGroup))
      ElseIf ParentTableName = "Opportunity" Then
      Else
        ' The parent is another custom record: its contact, company and group lists are copied
        ' onto the child for each link type the child table allows.
        Dim exCurrent As CustomSubEntity = ParentRecord
        If Not exCurrent Is Nothing Then
          Dim objContactList As ContactList = exCurrent.GetContacts(Nothing)
          Dim objCompanyList As CompanyList = exCurrent.GetCompanies(Nothing)
          Dim objGroupList As GroupList = exCurrent.GetGroups(Nothing)
          Dim bLinked As Boolean = False

          If PrimaryTable.AllowedLinkToContact AndAlso Not objContactList Is Nothing Then
            MyRecord.SetContacts(objContactList)
            bLinked = True
            ' When the parent has contacts but no companies, the first contact's company is
            ' attached instead, if it has one.
            If PrimaryTable.AllowedLinkToCompany AndAlso objCompanyList Is Nothing Then
              If objContactList(0).CompanyID.ToString <> Guid.Empty.ToString Then
                MyRecord.SetCompanies(MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, New Guid() {objContactList(0).CompanyID}))
              End If
            End If
          End If
          If PrimaryTable.AllowedLinkToCompany AndAlso Not objCompanyList Is Nothing Then
            MyRecord.SetCompanies(objCompanyList)
            bLinked = True
          End If
          If PrimaryTable.AllowedLinkToGroup AndAlso Not objGroupList Is Nothing Then
            MyRecord.SetGroups(objGroupList)
            bLinked = True
          End If
          ' Fallback when nothing could be copied. A parent with companies and a child that
          ' accepts contacts leads to a contact picked in LookupForm; a parent with contacts and a
          ' child that accepts companies leads to the first contact's company; anything else shows
          ' a message. On failure Nothing is returned before MyRecord is saved.
          If Not bLinked Then
            If Not objCompanyList Is Nothing AndAlso PrimaryTable.AllowedLinkToContact Then
              Dim frmLookup As New LookupForm(MetadataManager, ShowTypes.Contacts)
              frmLookup.ParentRecord = ParentRecord
              If frmLookup.ShowDialog() = Windows.Forms.DialogResult.OK Then
                MyRecord.SetContacts(MetadataManager.ActFwk.Contacts.GetContactAsContactList(frmLookup.SelectedItem))
              Else
                MsgBox("Cannot create linked record.  No contact selected.")
                Return Nothing
              End If
            ElseIf Not objContactList Is Nothing AndAlso PrimaryTable.AllowedLinkToCompany Then
              ' With an empty contact list nothing is attached and creation still goes ahead.
              If objContactList.Count > 0 Then
                Dim objContact As Contact = objContactList(0)
                If objContact.CompanyID.ToString <> Guid.Empty.ToString Then
                  MyRecord.SetCompanies(MetadataManager.ActFwk.Companies.GetCompanyAsCompanyList(MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, New Guid() {objContact.CompanyID})(0)))
                Else
                  MsgBox("Cannot create linked record.  This contact is not linked to a company.")
                  Return Nothing
                End If
              End If
            Else
              MsgBox("Cannot create linked record.  The parent record is not linked to a record that the child record can accept (ie: Parent record is linked to a company, but the child record cannot be linked to a company.")
              Return Nothing
            End If
          End If
          ' Writes the parent's ID as text into the relationship's child field, which ties the new
          ' row to its parent.
          If Not Relationship Is Nothing Then
            Relationship.ChildTableField.FieldDescriptor.SetValue(MyRecord, ParentRecord.ID.ToString)
          End If
        Else
          ' With no parent record, the current contact (plus its company), the current company and
          ' the current group are each attached where allowed. A current company replaces the
          ' companies set from the contact.
          Dim linked As Boolean = False
          If PrimaryTable.AllowedLinkToContact Then
            If Not MetadataManager.ActUI.ApplicationState.CurrentContact Is Nothing Then
              MyRecord.SetContacts(MetadataManager.ActFwk.Contacts.GetContactAsContactList(MetadataManager.ActUI.ApplicationState.CurrentContact))
              If PrimaryTable.AllowedLinkToCompany Then
                If MetadataManager.ActUI.ApplicationState.CurrentContact.CompanyID.ToString <> Guid.Empty.ToString Then
                  MyRecord.SetCompanies(MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, New Guid() {MetadataManager.ActUI.ApplicationState.CurrentContact.CompanyID}))
                End If
              End If
              linked = True
            End If
          End If

          If PrimaryTable.AllowedLinkToCompany Then
            If Not MetadataManager.ActUI.ApplicationState.CurrentCompany Is Nothing Then
              MyRecord.SetCompanies(MetadataManager.ActFwk.Companies.GetCompanyAsCompanyList(MetadataManager.ActUI.ApplicationState.CurrentCompany))
              linked = True
            End If
          End If

          If PrimaryTable.AllowedLinkToGroup Then
            If Not MetadataManager.ActUI.ApplicationState.CurrentGroup Is Nothing Then
              MyRecord.SetGroups(MetadataManager.ActFwk.Groups.GetGroupAsGroupList(MetadataManager.ActUI.ApplicationState.CurrentGroup))
              linked = True
            End If
          End If

          If Not linked Then
            MsgBox("There are no valid contact, company or groups that can be attached.", MsgBoxStyle.Information)
            Return Nothing
          End If
        End If
      End If
      ' Saving gives the record its ID, which is used below to fetch it again.
      MyRecord.Update()
      Dim sfid As Guid = MyRecord.ID
      UpdateGrid()
      If ShowRecord Then
        Dim sf As SubEntityForm
        If Screen Is Nothing Then
          ' Without a Screen, PrimaryTable's first screen is used, so the table must have at least
          ' one.
          sf = PrimaryTable.Screens(0).EntityForm
        Else
          sf = Screen.EntityForm
        End If
        ' The new record is fetched again by ID, and that list is kept in Globals.temp2 before it
        ' is handed to the form.
        Dim objCEL As CustomEntityList(Of CustomSubEntity) = PrimaryTable.Manager.GetCustomEntitiesByID(Nothing, New Guid() {sfid})
        Globals.temp2 = objCEL
        sf.SubEntityList = Globals.temp2
        sf.SubEntity = Globals.temp2(0)
        If Not sf.SubEntity Is Nothing Then
          AddHandler sf.Closed, AddressOf SubEntityForm_Closed
          ' Cancelling deletes the record that was just saved, so Add followed by Cancel leaves no
          ' row; the grid is refreshed either way, and the returned MyRecord still points to the
          ' deleted row.
          If sf.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            PrimaryTable.DeleteRow(sf.SubEntity)
          End If
          UpdateGrid()
        End If
      End If
      Return MyRecord
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' The record is created and opened; the return value is not used here.
  ''' </summary>
  Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
    CreateRecord(True)
  End Sub

  ''' <summary>
  ''' Deletes every selected row through PrimaryTable after one Yes/No confirmation, raises
  ''' BeforeGridUpdate with the Delete reason, and then refreshes.
  ''' </summary>
  Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
    If Datagrid.Selected.Rows.Count > 0 Then
      If MsgBox("Are you sure you want to delete the selected item(s)?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In Datagrid.Selected.Rows
          PrimaryTable.DeleteRow(row.ListObject)
        Next
        RaiseEvent BeforeGridUpdate(Me, New BeforeGridUpdateEventArgs(BeforeGridUpdateEventArgs.Reasons.Delete))
        Me.UpdateGrid()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Picks the column list and table by ShowType: the child or parent side of Relationship, or
  ''' CustomTable's columns for both ResultSet and CustomTable. On OK the column list is replaced
  ''' and the grid is rebuilt; Cancel changes nothing.
  ''' </summary>
  Private Sub btnSelectColumns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectColumns.Click
    Dim grdCols As System.Collections.Generic.List(Of GridColumn) = Nothing
    Dim tbl As CustomTable = Nothing
    Dim frmSelect As SelectColumns
    If ShowType = ShowTypes.ChildRecords Then
      grdCols = Me.Relationship.ChildGridColumns
      tbl = Me.Relationship.ChildTable
    ElseIf ShowType = ShowTypes.ParentRecords Then
      grdCols = Me.Relationship.ParentGridColumns
      tbl = Relationship.ParentTable
    ElseIf ShowType = ShowTypes.ResultSet Then
      grdCols = Me.CustomTable.GridColumns
      tbl = Me.CustomTable
    ElseIf ShowType = ShowTypes.CustomTable Then
      grdCols = Me.CustomTable.GridColumns
      tbl = Me.CustomTable
    End If
    frmSelect = New SelectColumns
    frmSelect.CustomTable = tbl
    frmSelect.SelectedFields = grdCols
    If frmSelect.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      ' The list is cleared and refilled in place rather than replaced, so the Relationship or
      ' CustomTable that owns it sees the new selection.
      grdCols.Clear()
      For Each Col As GridColumn In frmSelect.SelectedFields
        grdCols.Add(Col)
      Next
      UpdateGrid()
    End If
  End Sub

#End Region

End Class
