' Drives a tabbed import wizard. Each tab change sets which tabs Previous and Next lead to, and
' fills that tab's combos and grids from Act metadata and from the source data already loaded into
' IH. The Match tab binds the contact, company, group and opportunity match lists. It also builds,
' at run time, one explorer-bar group per relationship of the chosen custom table, each with its
' own field combo and a grid bound to a list in IH.ParentMatch. The DataMap tab fills IH.DataMap
' with source columns and offers the table's writable fields. Import then wires IH events, shows a
' log window with a progress bar, writes a summary file and closes the dialog.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO

Imports WelvoVia.Designer.Controls

Imports Act.Data
Imports Act.Framework.ComponentModel
Imports Act.Framework.PersistenceMechanisms

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinExplorerBar.Over2003AnimationsProvider
Imports WelvoVia.Designer.BusinessLogic
Imports System.Text.RegularExpressions

#End Region

Partial Public Class ImportData
    Inherits BaseDialog
#Region " Helper Routines "

    ''' <summary>
    ''' Sets PreviousTab and NextTab for the named tab and fills that tab's controls, then derives
    ''' the button states from those two values. The names must match the tab keys exactly; an
    ''' unknown name leaves both tabs as they were but still refreshes the buttons.
    ''' </summary>
    Private Sub AfterTabChange(ByVal TabName As String)
        If TabName = "Start" Then
            PreviousTab = Nothing
            NextTab = tabMain.Tabs("DataSource")
        ElseIf TabName = "DataSource" Then
            PreviousTab = tabMain.Tabs("Start")
            NextTab = tabMain.Tabs("Entity")
        ElseIf TabName = "Entity" Then
            PreviousTab = tabMain.Tabs("DataSource")
            NextTab = tabMain.Tabs("Match")
            ' The entity list is built only while the combo is empty, so coming back to this tab
            ' keeps the user's earlier selection.
            If cboEntities.Items.Count = 0 Then
                cboEntities.Items.Clear()
                cboEntities.DisplayMember = "DisplayName"
                For Each CT As CustomTable In MetaDataManager.CTM.CustomTables
                    cboEntities.Items.Add(CT)
                Next
            End If
        ElseIf TabName = "Match" Then
            ' With PreviousTab set to Nothing, the block at the end of this method disables
            ' Previous, so the wizard offers no way back from Match to Entity.
            PreviousTab = Nothing
            NextTab = tabMain.Tabs("DataMap")

            'Populate the cboMatchSourceFields combo with the columns from the source file/database
            cboMatchSourceFields.Items.Clear()
            ' Source columns are read from the first table of IH.DataSet, so that DataSet must
            ' already hold at least one table before this tab is shown.
            For Each MC As DataColumn In IH.DataSet.Tables(0).Columns
                cboMatchSourceFields.Items.Add(MC.ColumnName)
            Next

            'Populate the cboMatchContactFields combo with the fields from the contact table
            cboMatchContactFields.Items.Clear()
            ' Date, DateTime, Time and YesNo fields are left out of the contact match choices; the
            ' company, group and opportunity blocks below apply the same filter.
            For Each CFD As DBFieldDescriptor In MetaDataManager.ActFwk.Contacts.GetFieldDescriptors
                If CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Date AndAlso _
                CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.DateTime AndAlso _
                CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Time AndAlso _
                CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.YesNo Then
                    cboMatchContactFields.Items.Add(CFD)
                End If
            Next

            ' The grid is bound straight to the IH.ContactMatch list; the Add button handlers
            ' append to that list and call DataBind to show the new row.
            GridContactMatch.DataSource = IH.ContactMatch
            GridContactMatch.DataBind()

            'Populate the cboMatchCompanyFields combo with the fields from the company table
            cboMatchCompanyFields.Items.Clear()
            For Each GFD As DBFieldDescriptor In MetaDataManager.ActFwk.Companies.GetFieldDescriptors
                If GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Date AndAlso _
                GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.DateTime AndAlso _
                GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Time AndAlso _
                GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.YesNo Then
                    cboMatchCompanyFields.Items.Add(GFD)
                End If
            Next

            gridCompanyMatch.DataSource = IH.CompanyMatch
            gridCompanyMatch.DataBind()

            'Populate the cboMatchGroupFields combo with the fields from the group table
            cboMatchGroupFields.Items.Clear()
            For Each GFD As DBFieldDescriptor In MetaDataManager.ActFwk.Groups.GetFieldDescriptors
                If GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Date AndAlso _
                GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.DateTime AndAlso _
                GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Time AndAlso _
                GFD.ACTFieldType <> MetaDataManager.FieldDataTypes.YesNo Then
                    cboMatchGroupFields.Items.Add(GFD)
                End If
            Next

            gridGroupMatch.DataSource = IH.GroupMatch
            gridGroupMatch.DataBind()

            'Populate the cboMatchOpportunityFields combo with the fields from the opportunity table
            cboMatchOpportunityFields.Items.Clear()
            For Each OFDs As DBFieldDescriptor In MetaDataManager.ActFwk.Opportunities.GetFieldDescriptors
                If OFDs.ACTFieldType <> MetaDataManager.FieldDataTypes.Date AndAlso _
                OFDs.ACTFieldType <> MetaDataManager.FieldDataTypes.DateTime AndAlso _
                OFDs.ACTFieldType <> MetaDataManager.FieldDataTypes.Time AndAlso _
                OFDs.ACTFieldType <> MetaDataManager.FieldDataTypes.YesNo Then
                    cboMatchOpportunityFields.Items.Add(OFDs)
                End If
            Next

            gridOpportunityMatch.DataSource = IH.OpportunityMatch
            gridOpportunityMatch.DataBind()

            'Add the parent tables into the match tab
            For Each R As Relationship In IH.CustomTable.Relationships

                ' Only relationships with a child field get a group. Each group is keyed by
                ' ChildTableFieldName and holds an Add button, a hidden combo of the parent
                ' table's fields and a grid of match rows.
                If Not R.ChildTableField Is Nothing Then
                    'Add a header for the parent table
                    If expParentMatching.Groups.Exists(R.ChildTableFieldName) Then

                        ' Any group left from an earlier visit is removed first, so revisiting the
                        ' tab replaces it rather than adding a second group under the same key.
                        Dim tmpRemoveGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = expParentMatching.Groups(R.ChildTableFieldName)
                        expParentMatching.Groups.Remove(tmpRemoveGroup)

                    End If

                    Dim g As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = expParentMatching.Groups.Add(R.ChildTableFieldName, R.ChildTableFieldName)
                    Dim p As New UltraWinExplorerBar.UltraExplorerBarContainerControl
                    g.Container = p

                    Me.expParentMatching.Controls.Add(p)

                    Dim btnAdd As New Button
                    btnAdd.Text = "Add"
                    p.Controls.Add(btnAdd)
                    ' The button's Tag is set to the grid further down, and the grid's Tag holds
                    ' the relationship; btnAddParentMatch_Click follows both to find the list to
                    ' extend.
                    AddHandler btnAdd.Click, AddressOf btnAddParentMatch_Click

                    'Add the select box and headers
                    Dim cbo As New Infragistics.Win.UltraWinEditors.UltraComboEditor
                    cbo.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
                    cbo.LimitToList = True
                    cbo.Size = New Size(144, 21)
                    cbo.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
                    cbo.SyncWithCurrencyManager = False
                    ' The combo is never shown on its own; it serves only as the editor for the
                    ' ACT! Field column below, so its items appear in that column's cells.
                    cbo.Visible = False

                    For Each CFD As Field In R.ParentTable.FieldDescriptors
                        ' Unlike the match combos above, this filter drops Memo instead of YesNo,
                        ' and it also skips related-entity fields.
                        If CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Date AndAlso _
                        CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.DateTime AndAlso _
                        CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Time AndAlso _
                        CFD.ACTFieldType <> MetaDataManager.FieldDataTypes.Memo Then
                            If CFD.IsRelatedEntityField = False Then
                                cbo.Items.Add(CFD.FieldDescriptor)
                            End If
                        End If
                    Next

                    ' The key is the parent table's display name, so if two relationships point to
                    ' the same parent table, the combo built for the later one replaces the
                    ' earlier one here.
                    If Not ParentMatchComboBox.ContainsKey(R.ParentTable.DisplayName) Then
                        ParentMatchComboBox.Add(R.ParentTable.DisplayName, cbo)
                    Else
                        ParentMatchComboBox(R.ParentTable.DisplayName) = cbo
                    End If

                    'Add the grid to show the items that can be matched
                    Dim grid As New Infragistics.Win.UltraWinGrid.UltraGrid
                    ' This first binding is replaced below by the IH.ParentMatch list once the
                    ' band layout has been added.
                    grid.DataSource = DataMapItemBindingSource1

                    ' The band must be named "DataMapItem" with these four column keys. ACT! Field
                    ' is placed first and the source field second; ACTFieldTable and DupeCheck
                    ' stay in the layout but are hidden.
                    Dim bnd As New Infragistics.Win.UltraWinGrid.UltraGridBand("DataMapItem", -1)

                    Dim col1 As New Infragistics.Win.UltraWinGrid.UltraGridColumn("SourceField")
                    Dim col2 As New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTField")
                    Dim col3 As New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldTable")
                    Dim col4 As New Infragistics.Win.UltraWinGrid.UltraGridColumn("DupeCheck")

                    ' The shared cboMatchSourceFields combo serves as the source-column editor in
                    ' every parent grid, so all of them offer the same column names.
                    col1.EditorControl = cboMatchSourceFields
                    col1.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True
                    col1.Header.Caption = "DataSource Field"
                    col1.Header.VisiblePosition = 1
                    col1.Width = 250
                    col2.EditorControl = cbo
                    col2.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True
                    col2.Header.Caption = "ACT! Field"
                    col2.Header.VisiblePosition = 0
                    col2.Width = 250
                    col3.Hidden = True
                    col4.Hidden = True
                    bnd.Columns.AddRange(New Object() {col1, col2, col3, col4})
                    grid.DisplayLayout.BandsSerializer.Add(bnd)
                    grid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True
                    grid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    grid.Location = New System.Drawing.Point(80, 0)
                    grid.Size = New System.Drawing.Size(522, 96)
                    grid.Tag = R

                    p.Controls.Add(grid)
                    btnAdd.Tag = grid

                    ' The list is created only when it is missing, so match rows entered on an
                    ' earlier visit survive the rebuild and the new grid is rebound to them.
                    If Not IH.ParentMatch.ContainsKey(R.ChildTableFieldName) Then
                        IH.ParentMatch.Add(R.ChildTableFieldName, New List(Of ImportHelper.DataMapItem))
                    End If

                    grid.DataSource = IH.ParentMatch(R.ChildTableFieldName)
                    g.Expanded = False
                End If

            Next

        ElseIf TabName = "DataMap" Then
            PreviousTab = tabMain.Tabs("Match")
            NextTab = tabMain.Tabs("Final")

            'Populate the DataMap, if it hasn't been auto-filled (if a DataMap was imported, the datamap is already set)
            If IH.DataMap.Count <> IH.DataSet.Tables(0).Columns.Count Then
                For Each DC As DataColumn In IH.DataSet.Tables(0).Columns
                    Dim IsInList As Boolean = False
                    For Each li As ImportHelper.DataMapItem In IH.DataMap
                        If li.SourceField = DC.ColumnName Then
                            IsInList = True
                            Exit For
                        End If
                    Next

                    If IsInList = False Then
                        Dim nDMI As New ImportHelper.DataMapItem
                        nDMI.SourceField = DC.ColumnName
                        nDMI.ACTField = Nothing
                        IH.DataMap.Add(nDMI)
                    End If
                Next
            End If

            cboMapFieldDescriptors.Items.Clear()
            ' The NonePropertyDescriptor entry comes first, which lets a source column be left
            ' unmapped.
            cboMapFieldDescriptors.Items.Add(New NonePropertyDescriptor)
            cboMapFieldDescriptors.DisplayMember = "DisplayName"
            For Each CTF As Field In IH.CustomTable.FieldDescriptors
                ' Only fields that are writable and are neither related-entity nor lookup fields
                ' of the selected custom table are offered as targets.
                If Not CTF.IsReadOnly AndAlso Not CTF.IsRelatedEntityField AndAlso Not CTF.IsLookupField Then
                    Dim IsItemInList As Boolean = False

                    For Each DMListName As String In IH.ParentMatch.Keys
                        For Each DMItem As ImportHelper.DataMapItem In IH.ParentMatch(DMListName)
                            If Not DMItem.ACTField Is Nothing Then
                                If DMItem.ACTField.DisplayName = CTF.DisplayName Then
                                End If
                            End If
                        Next
                    Next

                    If IsItemInList = False Then
                        cboMapFieldDescriptors.Items.Add(CTF)
                    End If
                End If
            Next

            gridMap.DataSource = IH.DataMap
            gridMap.DataBind()

            'Sort the map by column 0 (the connected fields).  After this sort is performed, the items added back to the datagrid will be sorted in order
            gridMap.DisplayLayout.Bands(0).SortedColumns.Add(gridMap.DisplayLayout.Bands(0).Columns(0), False)

        ElseIf TabName = "Final" Then
            PreviousTab = tabMain.Tabs("DataMap")
            NextTab = Nothing

        End If

        ' On the last tab, Next becomes Finish; on the first and Match tabs, Previous is disabled.
        If NextTab Is Nothing Then
            btnNext.Text = "Finish"
        Else
            btnNext.Text = "Next >>"
        End If

        If PreviousTab Is Nothing Then
            btnPrevious.Enabled = False
        Else
            btnPrevious.Enabled = True
        End If
    End Sub

#End Region

#Region " Imports "
    ''' <summary>
    ''' Maps a parent table's display name to the combo built for it in AfterTabChange; the value
    ''' lives in _ParentMatchDropdown.
    ''' </summary>
    Public Property ParentMatchComboBox As Hashtable
        Get
            Return _ParentMatchDropdown
        End Get
        Set(ByVal value As Hashtable)
            _ParentMatchDropdown = value
        End Set
    End Property

    ''' <summary>
    ''' Prompts only while the log window's ProgressBar is visible, which Import keeps true for the
    ''' length of the run. Answering No (the default button) cancels the close; Yes lets the window
    ''' close and sets IH.CancelImport.
    ''' </summary>
    Private Sub frmImportLog_Close(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Finds the bar by the control name "ProgressBar", so the sender must be a form with a
        ' control of exactly that name.
        If CType(sender, Form).Controls("ProgressBar").Visible Then
            If (MsgBox("Closing this window will cancel the import.  The current row will finish importing before the import is stopped.  Are you sure you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question) = MsgBoxResult.No) Then
                e.Cancel = True
            Else
                IH.CancelImport = True
            End If
        End If
    End Sub

#End Region

#Region " Import Routines "

    Private Sub Import()
        AddHandler IH.RecordImporting, AddressOf IH_RecordImporting
        AddHandler IH.LogRecorded, AddressOf IH_LogRecorded
        AddHandler IH.RecordImported, AddressOf IH_RecordImported

        ' Resetting the flag first keeps a cancel from an earlier run from stopping this one.
        IH.CancelImport = False

        Me.UltraExplorerBar5.Enabled = False
        Me.Panel1.Enabled = False
        frmImportLog = New ImportLog

        frmImportLog.ProgressBar.Visible = True
        AddHandler frmImportLog.FormClosing, AddressOf frmImportLog_Close

        If optImportFirstXXRecords.Checked Then
            ' With first-N chosen, the bar's maximum is the smaller of N and the row count. For
            ' example, asking for 100 rows from a 40-row source gives a maximum of 40, so the bar
            ' can reach its end.
            frmImportLog.ProgressBar.Maximum = Math.Min(txtNumRecordsToImport.Value, IH.DataSet.Tables(0).Rows.Count)
        Else
            frmImportLog.ProgressBar.Maximum = IH.DataSet.Tables(0).Rows.Count
        End If

        frmImportLog.Show(Me)

        ' NumToImport is 0 when Import all is chosen; otherwise it is the number in
        ' txtNumRecordsToImport.
        Dim NumToImport As Long = 0
        If optImportFirstXXRecords.Checked Then NumToImport = txtNumRecordsToImport.Value

        ' The summary goes to a fixed file name on the current user's desktop, and append is
        ' False, so each run overwrites the previous file.
        swLog = New StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\ACTDesignerImport.txt", False)

        IH.Import(NumToImport, optSkip.Checked)

        ' These counts are written only after IH.Import returns, then the file is closed.
        swLog.WriteLine("New records: " & NewRecords)
        swLog.WriteLine("Updated records: " & UpdatedRecords)
        swLog.WriteLine("No fields changed: " & NoFieldChanges)
        swLog.WriteLine("No main entity found: " & NoMainEntityFound)

        swLog.Close()

        UltraExplorerBar5.Enabled = True
        Panel1.Enabled = True
        ' Hiding the bar first means the log window's closing handler no longer prompts or cancels
        ' once the import has finished.
        Me.frmImportLog.ProgressBar.Visible = False

        RemoveHandler IH.RecordImporting, AddressOf IH_RecordImporting
        RemoveHandler IH.LogRecorded, AddressOf IH_LogRecorded

        Me.Close()
    End Sub

#End Region

#Region " Start Tab "


#End Region

#Region " DataSource Tab "

#End Region

#Region " Entity Selection "

#End Region

#Region " MatchFields "


#End Region

#Region " Start Tab "

    ''' <summary>
    ''' Starting with AfterTabChange("Start") sets the initial button states. The three
    ''' designer-made groups must exist under these exact keys in expParentMatching.
    ''' </summary>
    Private Sub ImportData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AfterTabChange("Start")
        expParentMatching.Groups("Company").Expanded = False
        expParentMatching.Groups("Group").Expanded = False
        expParentMatching.Groups("Opportunity").Expanded = False
    End Sub

    ''' <summary>
    ''' Handles the Add buttons created at run time. It walks from the button's Tag to the grid, and
    ''' from the grid's Tag to the relationship, whose ChildTableFieldName selects the list in
    ''' IH.ParentMatch. It appends an item with the parent table name in the hidden ACTFieldTable
    ''' column, then rebinds so the row appears.
    ''' </summary>
    Private Sub btnAddParentMatch_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim grid As UltraGrid = CType(CType(sender, Button).Tag, UltraGrid)

        Dim lst As List(Of ImportHelper.DataMapItem) = CType(IH.ParentMatch(CType(grid.Tag, Relationship).ChildTableFieldName), List(Of ImportHelper.DataMapItem))
        Dim tmpGridItem As New ImportHelper.DataMapItem
        tmpGridItem.ACTFieldTable = CType(grid.Tag, Relationship).ParentTableName

        lst.Add(tmpGridItem)

        grid.DataBind()
    End Sub

    ''' <summary>
    ''' Appends a blank match item to the contact list and rebinds the grid; the company, group and
    ''' opportunity handlers below follow the same pattern.
    ''' </summary>
    Private Sub btnAddContactMatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddContactMatch.Click
        IH.ContactMatch.Add(New ImportHelper.DataMapItem)
        GridContactMatch.DataBind()
    End Sub

    Private Sub btnAddCompanyMatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddCompanyMatch.Click
        IH.CompanyMatch.Add(New ImportHelper.DataMapItem)
        gridCompanyMatch.DataBind()
    End Sub

    Private Sub btnAddGroupMatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddGroupMatch.Click
        IH.GroupMatch.Add(New ImportHelper.DataMapItem)
        gridGroupMatch.DataBind()
    End Sub

    Private Sub btnAddOpportunityMatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddOpportunityMatch.Click
        IH.OpportunityMatch.Add(New ImportHelper.DataMapItem)
        gridOpportunityMatch.DataBind()
    End Sub


    Private Sub btnSaveMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMap.Click
        ' Saving is handed entirely to IH.Save, with no arguments from this form.
        IH.Save()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim ofd As New OpenFileDialog
        ' The filter admits only .csv files; the chosen path goes into txtSourceFile.
        ofd.Filter = "(*.csv)|*.csv"
        If ofd.ShowDialog = DialogResult.OK Then
            txtSourceFile.Text = ofd.FileName
        End If
    End Sub

    Private Sub btnChooseDataSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChooseDataSource.Click
        ' The connection dialog is loaded with the standard data sources, and the connection
        ' string is copied into the text box only when the user clicks OK.
        Dim ds As New Microsoft.Data.ConnectionUI.DataConnectionDialog
        Microsoft.Data.ConnectionUI.DataSource.AddStandardDataSources(ds)

        If Microsoft.Data.ConnectionUI.DataConnectionDialog.Show(ds) = DialogResult.OK Then
            txtConnectionString.Text = ds.ConnectionString
        End If
    End Sub

    Private Sub optImportFirstXXRecords_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImportFirstXXRecords.CheckedChanged
        ' The record count box is editable only while first-N is chosen; choosing Import all
        ' disables it again.
        txtNumRecordsToImport.Enabled = True
    End Sub

    Private Sub optImportAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImportAll.CheckedChanged
        txtNumRecordsToImport.Enabled = False
    End Sub

    Private Sub optCSV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCSV.CheckedChanged
        ' The CSV and other-source options turn on their own inputs and turn off the other
        ' option's, so only one kind of source can be edited at a time.
        btnBrowse.Enabled = True
        txtSourceFile.Enabled = True

        txtConnectionString.Enabled = False
        txtSelectStatement.Enabled = False
        btnChooseDataSource.Enabled = False
    End Sub

    Private Sub optOtherDataSource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOtherDataSource.CheckedChanged
        btnBrowse.Enabled = False
        txtSourceFile.Enabled = False

        txtConnectionString.Enabled = True
        txtSelectStatement.Enabled = True
        btnChooseDataSource.Enabled = True
    End Sub

#End Region

#Region " Entity Tab "

    Private Sub btnBrowseDataMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseDataMap.Click
        Dim ofd As New OpenFileDialog
        ' Accepts only .xml files as saved data maps.
        ofd.Filter = "(*.xml)|*.xml"
        If ofd.ShowDialog = DialogResult.OK Then
            txtDataMapPath.Text = ofd.FileName
        End If
    End Sub

    Private Sub optCreateNewDataMap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCreateNewDataMap.CheckedChanged
        txtDataMapPath.Enabled = False
        btnBrowseDataMap.Enabled = False
        lblDatamapWarning.Visible = False
        ' Any failure while looking up the SubEntity group is ignored, so the rest of the option
        ' change still takes effect.
        Try
            UltraExplorerBar2.Groups("SubEntity").Visible = True
        Catch
            'Expected.  No big deal
        End Try
    End Sub

    Private Sub optLoadDataMap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLoadDataMap.CheckedChanged
        txtDataMapPath.Enabled = True
        btnBrowseDataMap.Enabled = True

        ' Loading an existing map hides the sub-entity choices and shows the warning label. There
        ' is no Try here, so a missing SubEntity group would raise an error.
        UltraExplorerBar2.Groups("SubEntity").Visible = False
        lblDatamapWarning.Visible = True
    End Sub

    Private Sub cboEntity_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEntities.SelectedValueChanged
        ' The chosen custom table is stored in IH.CustomTable; the Match and DataMap tabs later
        ' read its Relationships and FieldDescriptors.
        IH.CustomTable = CType(cboEntities.SelectedItem, CustomTable)
    End Sub

#End Region

#Region " MatchFields Tab "

    Private Sub gridContactMatch_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles GridContactMatch.CellDataError
        ' An invalid cell entry brings up no error message, and the cell returns to its previous
        ' value; the other match grids and gridMap handle errors the same way.
        e.RaiseErrorEvent = False
        e.RestoreOriginalValue = True
    End Sub

    Private Sub gridCompanyMatch_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles gridCompanyMatch.CellDataError
        e.RaiseErrorEvent = False
        e.RestoreOriginalValue = True
    End Sub

    Private Sub gridGroupMatch_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles gridGroupMatch.CellDataError
        e.RaiseErrorEvent = False
        e.RestoreOriginalValue = True
    End Sub

    Private Sub gridOpportunityMatch_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles gridOpportunityMatch.CellDataError
        e.RaiseErrorEvent = False
        e.RestoreOriginalValue = True
    End Sub

#End Region

    Private Sub gridMap_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles gridMap.CellDataError
        ' As in the match grids, a bad value in the map grid is silently undone rather than
        ' reported.
        e.RaiseErrorEvent = False
        e.RestoreOriginalValue = True
    End Sub

End Class
