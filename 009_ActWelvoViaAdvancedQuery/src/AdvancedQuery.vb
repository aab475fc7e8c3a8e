' Runs a form for building a query on top of a chosen base query. Each grid row in QueryItems
' names a table, field, operator and value, and QueryEngine turns the list into plain text, SQL,
' or a saved .tlq file. Choosing a base query in cboQueries clears the rows and fills the table
' dropdown. Grid edit events then fill the field, operator and value dropdowns from the row's
' earlier cells. Preview commits grid edits, builds SQL and runs it on GetDataBackgroundWorker,
' which puts its data in the Results field. Its progress reports disable the form and show a
' progress window on a separate thread, driven by the shared _ShowUpdatingForm flag.
Imports Act.WelvoVia.QueryFramework
Imports System.ComponentModel
Imports System.Reflection
Imports Infragistics.Win.UltraWinGrid

Public Class AdvancedQuery
    ''' <summary>
    ''' Supplied once by the constructor and used for SQL building, execution, table lookup,
    ''' serialization and the base query list.
    ''' </summary>
    Private _QueryEngine As QueryEngine
    ''' <summary>
    ''' The list bound to grdQuery through QueryLineBindingSource; it is only cleared and refilled,
    ''' never replaced, so the binding stays attached.
    ''' </summary>
    Private _QueryItems As New QueryItemsList
    ''' <summary>
    ''' Written by the background worker's DoWork and read by RunWorkerCompleted on the UI thread;
    ''' btnPreview_Click clears it first, so it stays Nothing when a run fails.
    ''' </summary>
    Private Results As DataTable
    ''' <summary>
    ''' Polled every 100 ms by the progress-window thread; the window stays open while this is True.
    ''' </summary>
    Public _ShowUpdatingForm As Boolean = False
    
    Public Sub New(ByVal QueryEngine As QueryEngine)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _QueryEngine = QueryEngine
    End Sub

    ''' <summary>
    ''' Assigning copies the given list's base query and lines into the existing bound list rather
    ''' than replacing it.
    ''' </summary>
    Public Property QueryItems() As QueryItemsList
        Get
            Return _QueryItems
        End Get
        Set(ByVal value As QueryItemsList)
            ' The list is emptied even when the incoming list has no base query, so such an
            ' assignment leaves the grid empty.
            _QueryItems.Clear()
            If Not value.BaseQuery Is Nothing Then

                'Set the base query
                cboQueries.DataSource = Nothing
                ' DataSource is cleared first so the combo re-reads BaseQueries and shows any
                ' entries added since it was last bound.
                cboQueries.DataSource = QueryEngine.BaseQueries
                cboQueries.DisplayMember = "Name"
                cboQueries.SelectedItem = Nothing

                Dim QueryExists As Boolean = False
                ' Base queries are matched by Name, not by reference; if several share the name,
                ' the last one in the list is selected.
                For Each Q As BaseQuery In cboQueries.Items
                    If Q.Name = value.BaseQuery.Name Then
                        ' Selecting an item raises cboQueries_SelectedIndexChanged, which clears
                        ' QueryItems and rebuilds the table dropdown, so the lines must be added
                        ' after this selection and not before.
                        cboQueries.SelectedItem = Q
                        QueryExists = True
                    End If
                Next

                If Not QueryExists Then
                    ' A base query not yet known to the engine is added to its list so the combo
                    ' can show and select it.
                    QueryEngine.BaseQueries.Add(value.BaseQuery)
                    cboQueries.DataSource = Nothing
                    cboQueries.DataSource = QueryEngine.BaseQueries
                    cboQueries.DisplayMember = "Name"
                    cboQueries.SelectedItem = value.BaseQuery
                End If

                'Add all query lines
                Me.QueryItems.BaseQuery = value.BaseQuery
                ' The lines are added only after the combo selection, because that selection's
                ' handler empties the list.
                For Each Line As QueryItem In value
                    Me.QueryItems.Add(Line)
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property QueryEngine() As QueryEngine
        Get
            Return _QueryEngine
        End Get
    End Property

    Private Sub UpdatePlainText()
        ' Also runs for an empty list, so the text box always matches the current rows.
        txtQueryPlainText.Text = QueryEngine.BuildPlainTextFromQuery(Me.QueryItems)

        Dim g As Graphics = Me.CreateGraphics()
        ' Height is measured at the box's width with a 100-pixel cap, then padded by 8; for
        ' example, text measuring 45.3 high gives CInt(53.3) = 53, and the largest result is 108.
        Dim sizeString As SizeF = g.MeasureString(txtQueryPlainText.Text, txtQueryPlainText.Font, New SizeF(txtQueryPlainText.Width, 100), StringFormat.GenericDefault)
        g.Dispose()

        txtQueryPlainText.Height = CInt(sizeString.Height + 8)
    End Sub
#Region " UI Logic "

    Private Sub AdvancedQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Column positions are fixed before the grid gets its data source.
        SetQueryColumns()
        cboQueries.DataSource = QueryEngine.BaseQueries
        cboQueries.DisplayMember = "Name"
        cboFields.DisplayMember = "DisplayName"
        cboOperators.DisplayMember = "Name"
        cboNextOperation.Items.Add("AND")
        cboNextOperation.Items.Add("OR")

        QueryLineBindingSource.DataSource = QueryItems
        ' Sorted by Index once the list itself is bound: Mono's BindingSource refuses a sort on the
        ' designer's type placeholder.
        QueryLineBindingSource.Sort = "Index"
        UpdatePlainText()

        ' Holding Ctrl while the form loads shows the Show SQL and Edit Base Query buttons and
        ' hides the Info button.
        If ModifierKeys = Keys.Control Then
            btnInfo.Visible = False
            btnShowSQL.Visible = True
            btnEditBaseQuery.Visible = True
        Else
            btnInfo.Visible = True
            btnShowSQL.Visible = False
            btnEditBaseQuery.Visible = False
        End If
    End Sub

    Private Sub SetSort()
        grdQuery.DisplayLayout.Bands(0).SortedColumns.Clear()
        ' Sorts ascending on the band's first column (False means not descending), replacing any
        ' sort the user applied.
        grdQuery.DisplayLayout.Bands(0).SortedColumns.Add(grdQuery.DisplayLayout.Bands(0).Columns(0), False)
    End Sub

    Private Sub SetQueryColumns()
        ' These are display positions only; code elsewhere still reaches cells by their index in
        ' the column collection (for example Cells(1) and Cells(2)).
        grdQuery.DisplayLayout.Bands(0).Columns("LParenthesis").Header.VisiblePosition = 0
        grdQuery.DisplayLayout.Bands(0).Columns("Not").Header.VisiblePosition = 1
        grdQuery.DisplayLayout.Bands(0).Columns("Table").Header.VisiblePosition = 2
        grdQuery.DisplayLayout.Bands(0).Columns("Field").Header.VisiblePosition = 3
        grdQuery.DisplayLayout.Bands(0).Columns("Operator").Header.VisiblePosition = 4
        grdQuery.DisplayLayout.Bands(0).Columns("Value").Header.VisiblePosition = 5
        grdQuery.DisplayLayout.Bands(0).Columns("RParenthesis").Header.VisiblePosition = 6
        grdQuery.DisplayLayout.Bands(0).Columns("NextOperation").Header.VisiblePosition = 7
        grdQuery.DisplayLayout.Bands(0).Columns("SQL").Header.VisiblePosition = 8
    End Sub

    ''' <summary>
    ''' Turned on once a base query is loaded, either from the combo or from a file.
    ''' </summary>
    Public Sub ControlsEnabled(ByVal value As Boolean)
        btnPreview.Enabled = value
        btnSave.Enabled = value
        btnShowSQL.Enabled = value
        grdQuery.Enabled = value
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        ' Without a base query there is nothing to build SQL from, so the run stops with a status
        ' message.
        If QueryItems.BaseQuery Is Nothing Then
            lblStatus.Text = "You must load a base query first."
            Exit Sub
        End If

        grdResults.DataSource = Nothing
        Results = Nothing
        lblNumRecords.Text = 0
        Try
            ' Commits the cell being edited into QueryItems so the SQL reflects what is on screen.
            grdQuery.UpdateData()
            Dim SQL As String = ""
            ' Failures from BuildSQLFromQueryItems are shown as validation messages, and an empty
            ' string then marks the query as invalid.
            Try
                SQL = QueryEngine.BuildSQLFromQueryItems(QueryItems)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Validation")
                SQL = ""
            End Try

            If Not SQL = "" Then
                txtSQL.Text = SQL.ToString
                lblStatus.Text = "Retrieving data"
                AnimateTimer.Enabled = True
                ' BackgroundWorker raises an exception if it is still busy with an earlier run;
                ' the outer Catch shows that exception.
                GetDataBackgroundWorker.RunWorkerAsync(SQL.ToString)
            Else
                MsgBox("The query could not be run because it was invalid.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.ToString)
        End Try
    End Sub

    Private Sub grdQuery_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdQuery.AfterRowsDeleted
        UpdatePlainText()
    End Sub

    Private Sub grdQuery_AfterRowUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles grdQuery.AfterRowUpdate
        ' After a row edit the grid is re-sorted and the plain-text view rebuilt from the updated
        ' list.
        SetSort()
        UpdatePlainText()
    End Sub

    Private Sub cboQueries_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboQueries.DropDown
        ' Returns the description box to its collapsed height of 55 when the list opens.
        txtQueryDescription.Height = CInt(55)
        EnableDisableExpandDownArrow()
    End Sub

    Private Sub cboQueries_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboQueries.SelectedIndexChanged
        ' Choosing a base query discards every existing line and any shown results.
        QueryItems.Clear()
        grdResults.DataSource = Nothing
        lblNumRecords.Text = 0

        'Create tables
        cboTables.Items.Clear()
        cboTables.DisplayMember = "TableAlias"
        If Not cboQueries.SelectedItem Is Nothing Then
            QueryItems.BaseQuery = CType(cboQueries.SelectedItem, BaseQuery)
            txtQueryDescription.Text = QueryItems.BaseQuery.Description
            lblStatus.Text = "Loading Base Query"
            Dim Tables() As String = Nothing
            ' Tables come from the base query's declared entities when it has any; otherwise they
            ' are parsed out of its SQL.
            If QueryItems.BaseQuery.QueryEntities Is Nothing OrElse QueryItems.BaseQuery.QueryEntities.Length = 0 Then
                Tables = QueryTools.GetTablesFromQuery(QueryItems.BaseQuery.QuerySQL)
            Else
                Tables = QueryItems.BaseQuery.QueryEntities
            End If
            For Each TableName As String In Tables
                ' Entries containing an uppercase "AS" are treated as "table AS alias". For
                ' "CONTACT AS C", IndexOf gives 8, the base table is "CONTACT", and Substring(11)
                ' skips "AS" plus one space, giving alias "C".
                If TableName.Contains("AS") Then
                    Dim BaseTable As String = Trim(TableName.Substring(0, TableName.IndexOf("AS")))
                    Dim [Alias] As String = Trim(TableName.Substring(TableName.IndexOf("AS") + 3))
                    Dim BaseTableObject As Table = QueryEngine.TableController.GetTable(BaseTable)
                    ' Tables the controller cannot resolve are left out, as are tables with
                    ' exactly two fields.
                    If Not BaseTableObject Is Nothing AndAlso BaseTableObject.Fields.Count <> 2 Then
                        cboTables.Items.Add(New QueryTable() With {.Table = BaseTableObject, .TableAlias = [Alias]})
                    End If
                Else
                    TableName = Trim(TableName)
                    Dim BaseTableObject As Table = QueryEngine.TableController.GetTable(TableName)
                    If Not BaseTableObject Is Nothing AndAlso BaseTableObject.Fields.Count <> 2 Then
                        ' Without an alias, the trimmed table name doubles as the alias shown in
                        ' the dropdown.
                        cboTables.Items.Add(New QueryTable() With {.Table = BaseTableObject, .TableAlias = TableName})
                    End If
                End If
            Next
            lblStatus.Text = "Query Loaded"
            UpdatePlainText()
            ' Controls are enabled only when an item is actually selected; a cleared selection
            ' leaves them as they were.
            ControlsEnabled(True)
        End If
    End Sub

    Private Sub btnShowSQL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowSQL.Click
        ' The SQL panel and the SQL grid column are flipped together, so they stay in step only if
        ' they start in matching states.
        SplitContainer2.Panel2Collapsed = Not SplitContainer2.Panel2Collapsed
        grdQuery.DisplayLayout.Bands(0).Columns("SQL").Hidden = Not grdQuery.DisplayLayout.Bands(0).Columns("SQL").Hidden
    End Sub

    Private Sub grdQuery_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdQuery.BeforeEnterEditMode
        ' Each dropdown is refilled just before its cell is edited, based on values chosen in
        ' earlier cells of the same row.
        Select Case grdQuery.ActiveCell.Column.Header.Caption
            Case "Field"
                cboFields.Items.Clear()
                ' Cell 1 of the row holds the chosen QueryTable; if it is empty, the field list
                ' stays empty.
                Dim Table As QueryTable = CType(grdQuery.ActiveRow.Cells(1).Value, QueryTable)
                If Not Table Is Nothing Then
                    For Each Field As Field In Table.Table.Fields
                        ' Fields whose ActDataType is KeyID are never offered for selection.
                        If Field.ActDataType <> "KeyID" Then
                            cboFields.Items.Add(Field)
                        End If
                    Next
                End If
            Case "Operator"
                cboOperators.Items.Clear()
                Dim Field As Field = CType(grdQuery.ActiveRow.Cells(2).Value, Field)
                If Not Field Is Nothing Then
                    For Each Op As QueryOperator In QueryEngine.Operators
                        ' An operator is offered if it accepts either the field's physical type or
                        ' its Act type.
                        If Op.IsValidDataType(Field.PhysicalDataType) OrElse Op.IsValidDataType(Field.ActDataType) Then
                            cboOperators.Items.Add(Op, Op.Name)
                        End If
                    Next
                End If
            Case "Value"
                cboValues.Items.Clear()
                Dim Field As Field = CType(grdQuery.ActiveRow.Cells(2).Value, Field)
                If Not Field Is Nothing Then
                    ' Value suggestions depend on the field and, for date fields, also on the
                    ' operator in cell 3.
                    PopulateValueDropdown(Field)
                End If
        End Select
    End Sub

    Private Sub PopulateValueDropdown(ByVal Field As Field)
        Select Case Field.ActDataType
            Case "Date", "Date Time", "Time", "Datetime"
                ' For date fields values are offered only once the Operator cell holds a QueryOperator.
                Dim Op As QueryOperator = CType(grdQuery.ActiveRow.Cells(3).Value, QueryOperator)
                If Op Is Nothing Then Exit Sub
                ' The two range operators get named relative dates; the part-of-date operators get
                ' numeric ranges, and any other date operator gets no suggestions.
                If Op.Name = "On or Before" OrElse Op.Name = "On or After" Then
                    'Show predefined offset values
                    cboValues.Items.Add("Today")
                    cboValues.Items.Add("Yesterday")
                    cboValues.Items.Add("Tomorrow")

                    cboValues.Items.Add("Next 30 Days")
                    cboValues.Items.Add("Next 60 Days")
                    cboValues.Items.Add("Next 90 Days")
                    cboValues.Items.Add("Next 180 Days")

                    cboValues.Items.Add("Last 30 Days")
                    cboValues.Items.Add("Last 60 Days")
                    cboValues.Items.Add("Last 90 Days")
                    cboValues.Items.Add("Last 180 Days")

                    cboValues.Items.Add("Start of Week")
                    cboValues.Items.Add("End of Week")
                    cboValues.Items.Add("Start of Month")
                    cboValues.Items.Add("End of Month")
                    cboValues.Items.Add("Start of Quarter")
                    cboValues.Items.Add("End of Quarter")
                    cboValues.Items.Add("Start of Year")
                    cboValues.Items.Add("End of Year")
                Else
                    Select Case Op.Name
                        Case "Month Equals"
                            For i As Integer = 1 To 12
                                ' Months 1 to 12 and days 1 to 31; hours 0 to 23 and minutes 0 to
                                ' 59 below.
                                cboValues.Items.Add(i)
                            Next
                        Case "Day Equals"
                            For i As Integer = 1 To 31
                                cboValues.Items.Add(i)
                            Next
                        Case "Hour Equals"
                            For i As Integer = 0 To 23
                                cboValues.Items.Add(i)
                            Next
                        Case "Minute Equals"
                            For i As Integer = 0 To 59
                                cboValues.Items.Add(i)
                            Next
                    End Select
                End If

            'Check to see if the data type is a character field and if so try to determine a pick list
            'This should only work for strings that are character based.  It will not work for integer pick fields.
            Case "Character"

                'Check to see if this is the activity "Activity Type" field, since that is a special pick field but
                'not true pick list.  These values need to be loaded from the code.
                If Field.Table.DisplayName.ToLower = "activity" Then
                    ' The Activity Type and History Type suggestions come from the framework's
                    ' type lists rather than from a pick list.
                    If Field.DisplayName = "Activity Type" Then
                        Dim ActTypes() As Act.Framework.Activities.ActivityType = QueryEngine.TableController.ActFwk.Activities.GetActivityTypes()
                        For Each ActType As Act.Framework.Activities.ActivityType In ActTypes
                            cboValues.Items.Add(ActType.Name)
                        Next
                    End If
                End If

                If Field.Table.DisplayName.ToLower = "history" Then
                    If Field.DisplayName = "History Type" Then
                        Dim HisTypes() As Act.Framework.Histories.HistoryType = QueryEngine.TableController.ActFwk.Histories.GetHistoryTypes()
                        For Each HisType As Act.Framework.Histories.HistoryType In HisTypes
                            cboValues.Items.Add(HisType.Name)
                        Next
                    End If
                End If

                ' A pick list, when found, adds its values after any activity or history types, so
                ' both sources can appear in one list.
                Dim FD As Act.Framework.ComponentModel.DBFieldDescriptor = GetFieldDescriptor(Field)
                If Not FD Is Nothing Then
                    'Check pick lists
                    Dim PickList As Act.Framework.PickLists.PickList = QueryEngine.TableController.ActFwk.PickLists.GetPickList(FD)
                    If Not PickList Is Nothing Then
                        For Each item As Act.Framework.PickLists.PickListItem In PickList.Items
                            cboValues.Items.Add(item.Value)
                        Next
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Picks the field-descriptor source from the table's display name (case-insensitive), then
    ''' returns the first descriptor whose DisplayName equals the field's, or Nothing.
    ''' </summary>
    Private Function GetFieldDescriptor(ByVal Field As Field) As Act.Framework.ComponentModel.DBFieldDescriptor
        Dim FieldDescriptors() As Act.Framework.ComponentModel.DBFieldDescriptor = Nothing
        Select Case Field.Table.DisplayName.ToUpper
            Case "CONTACT"
                FieldDescriptors = QueryEngine.TableController.ActFwk.Contacts.GetFieldDescriptors()
            Case "COMPANY"
                FieldDescriptors = QueryEngine.TableController.ActFwk.Companies.GetFieldDescriptors()
            Case "GROUP"
                FieldDescriptors = QueryEngine.TableController.ActFwk.Groups.GetFieldDescriptors()
            Case "OPPORTUNITY"
                FieldDescriptors = QueryEngine.TableController.ActFwk.Opportunities.GetFieldDescriptors()
            Case "HISTORY"
                FieldDescriptors = QueryEngine.TableController.ActFwk.Histories.GetFieldDescriptors()
            Case "NOTE"
                FieldDescriptors = QueryEngine.TableController.ActFwk.Notes.GetFieldDescriptors()
            Case "ACTIVITY"
                FieldDescriptors = QueryEngine.TableController.ActFwk.Activities.GetFieldDescriptors()
            Case Else
                ' Any table name not listed above is looked up as a custom sub-entity by its
                ' display name.
                Dim mgrCust As Act.Framework.CustomEntities.CustomSubEntityManager(Of Act.Framework.CustomEntities.CustomSubEntity) = _
                    QueryEngine.TableController.ActFwk.CustomEntities.GetSubEntityManager(Of Act.Framework.CustomEntities.CustomSubEntity)(Field.Table.DisplayName)
                FieldDescriptors = mgrCust.GetFieldDescriptors()
        End Select

        If Not FieldDescriptors Is Nothing Then
            For Each FD As Act.Framework.ComponentModel.DBFieldDescriptor In FieldDescriptors
                If FD.DisplayName = Field.DisplayName Then
                    Return FD
                End If
            Next
        End If

        Return Nothing
    End Function

    Private Sub grdQuery_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdQuery.Error
        ' Known grid error texts are matched exactly, and each gets its own message; setting
        ' Cancel stops the grid showing its own error dialog.
        If e.ErrorText = "Unable to update the data value: Unable to convert from 'System.String' to 'WindowsApplication1.Field'" Then
            e.Cancel = True
            MsgBox("An invalid field was selected.  Please select a field from the dropdown.", MsgBoxStyle.Exclamation, "Validation")
        ElseIf e.ErrorText = "Unable to update the data value: Operator Not Valid" Then
            e.Cancel = True
            MsgBox("An invalid operator was selected.  Please select an operator from the dropdown.", MsgBoxStyle.Exclamation, "Validation")
        ElseIf e.ErrorText = "Unable to update the data value: This must be AND or OR" Then
            e.Cancel = True
            MsgBox("This must be AND or OR.", MsgBoxStyle.Exclamation, "Validation")
        ElseIf e.ErrorText = "Unable to update the data value: You must type one or more right parenthesis." Then
            e.Cancel = True
            MsgBox("You must type one or more right parenthesis.", MsgBoxStyle.Exclamation, "Validation")
        ElseIf e.ErrorText = "Unable to update the data value: You must type one or more left parenthesis." Then
            e.Cancel = True
            MsgBox("You must type one or more left parenthesis.", MsgBoxStyle.Exclamation, "Validation")
        ElseIf e.ErrorText.Contains("Unable to update the data value:") Then
            e.Cancel = True
            MsgBox("An invalid table was selected.  Please select a value from the dropdown.", MsgBoxStyle.Exclamation, "Validation")
        End If

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim sv As New SaveFileDialog
            sv.Filter = "(*.tlq)|*.tlq"
            sv.DefaultExt = "tlq"
            sv.AddExtension = True
            If sv.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Pending cell edits are committed before serializing so the file matches the
                ' grid.
                grdQuery.UpdateData()
                Dim serializedQuery As String = QueryEngine.SerializeQueryItems(Me.QueryItems)
                ' An empty serialization result creates no file at all.
                If Not String.IsNullOrEmpty(serializedQuery) Then
                    Dim sw As New IO.StreamWriter(sv.FileName)
                    sw.Write(serializedQuery)
                    sw.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Try
            Dim op As New OpenFileDialog
            op.DefaultExt = "tlq"
            op.Filter = "(*.tlq)|*.tlq"
            If op.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The current lines are cleared before the file is read, so a failed load leaves
                ' the grid empty.
                _QueryItems.Clear()
                Dim qi As QueryItemsList = Nothing
                Try
                    qi = QueryEngine.LoadQueryItemsFromFile(op.FileName)
                Catch ex As Exception
                    MsgBox("There was a problem loading the file.", MsgBoxStyle.Exclamation, "Loading")
                    Exit Sub
                End Try

                'Reset base queries
                cboQueries.DataSource = Nothing
                cboQueries.DataSource = QueryEngine.BaseQueries
                cboQueries.DisplayMember = "Name"

                ' Set before the loop because the loop compares against this base query's Name.
                _QueryItems.BaseQuery = qi.BaseQuery
                For Each item As BaseQuery In cboQueries.Items
                    If item.Name = _QueryItems.BaseQuery.Name Then
                        ' This selection raises cboQueries_SelectedIndexChanged, which clears the
                        ' list and replaces its BaseQuery with the combo item.
                        cboQueries.SelectedItem = item
                    End If
                Next

                ' The loaded base query is assigned again after that handler has run, and the
                ' loaded lines are added to the bound list afterwards.
                _QueryItems.BaseQuery = qi.BaseQuery
                For Each Line As QueryItem In qi
                    _QueryItems.Add(Line)
                Next
                ControlsEnabled(True)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub mnuMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveUp.Click
        ' Empty lines are removed first so the Index values used for the neighbour lookup belong
        ' to real lines.
        QueryItems.RemoveEmptyQueryItems()
        Try
            If Not grdQuery.ActiveRow Is Nothing AndAlso grdQuery.ActiveRow.Index > 0 Then
                Dim QI As QueryItem = CType(grdQuery.ActiveRow.ListObject, QueryItem)
                ' The neighbour is found by the item's Index value, not by grid position, and the
                ' swap happens only when both items are found.
                Dim NewQI As QueryItem = QueryItems.GetQueryItem(QI.Index - 1)
                If Not QI Is Nothing AndAlso Not NewQI Is Nothing Then
                    QueryItems.Swap(QI, NewQI)
                    SetSort()
                End If
                ' Re-applies the list's sort so the bound grid reflects the swapped positions.
                QueryItems.ApplySort(Nothing, ListSortDirection.Ascending)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub mnuMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveDown.Click
        QueryItems.RemoveEmptyQueryItems()
        Try
            If Not grdQuery.ActiveRow Is Nothing AndAlso grdQuery.ActiveRow.Index < grdQuery.Rows.Count Then
                Dim QI As QueryItem = CType(grdQuery.ActiveRow.ListObject, QueryItem)
                ' Same as moving up, but with the line whose Index is one higher.
                Dim NewQI As QueryItem = QueryItems.GetQueryItem(QI.Index + 1)
                If Not QI Is Nothing AndAlso Not NewQI Is Nothing Then
                    QueryItems.Swap(QI, NewQI)
                    SetSort()
                End If
                QueryItems.ApplySort(Nothing, ListSortDirection.Ascending)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub mnuDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteRow.Click
        ' True asks the grid to show its delete prompt; grdQuery_AfterRowsDeleted then rebuilds
        ' the plain text.
        grdQuery.DeleteSelectedRows(True)
    End Sub

#End Region

#Region " Background Worker to Produce Query Results "

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles GetDataBackgroundWorker.DoWork
        ' Progress 1 signals the start and 100 the end; ProgressChanged turns these into disabling
        ' the form and showing the progress window.
        GetDataBackgroundWorker.ReportProgress(1)
        Try
            Dim SQL As String = CStr(e.Argument)
            ' Every exception is caught here, so RunWorkerCompleted always runs, and on failure
            ' Results keeps the Nothing that btnPreview_Click set.
            Results = QueryEngine.ExecuteSQL(SQL)
        Catch ex As UndefinedColumnNameException
            ' Defaults to No; maintenance runs only when the user confirms.
            If MsgBox("The query was unable to run.  You may need to perform maintenance in order for this query to run correctly.  You should be sure to make a recent backup of your database before running this maintenance.  Do you want to continue?  (Click No if you do not have a recent backup)", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Question") = MsgBoxResult.Yes Then
                Try
                    QueryEngine.FixKnownCustomTableIssues()
                    QueryEngine.RebuildOLEDBObjects()
                    MsgBox("The maintenance has finished.  You will need to restart ACT! before attempting the query again.", MsgBoxStyle.Information)
                Catch oEx As Exception
                    MsgBox(oEx.Message)
                End Try
            End If
        Catch ex As Exception
            ' Timeouts are recognised only by this exact message text; any other error shows its
            ' message.
            If ex.Message = "Timeout expired" Then
                MsgBox("There query took too long to complete.  Try reindexing your database or increasing your database timeout values.  Contact your ACT! administrator for more assistance.", MsgBoxStyle.Exclamation)
            Else
                MsgBox("There was an error executing the statement.  " & ex.Message, MsgBoxStyle.Critical, "Execution")
            End If
        End Try
        ' Sent after both success and failure, so the form is always re-enabled and the progress
        ' window told to close.
        GetDataBackgroundWorker.ReportProgress(100)
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles GetDataBackgroundWorker.ProgressChanged
        ' ProgressChanged runs on the UI thread, so it can enable or disable the form directly.
        If (e.ProgressPercentage = 1) Then
            Me.Enabled = False
            ShowUpdatingForm = True
        Else
            Me.Enabled = True
            ShowUpdatingForm = False
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles GetDataBackgroundWorker.RunWorkerCompleted
        If Not Results Is Nothing Then
            grdResults.DataSource = Results
            ' The first result column is hidden whenever the result has any columns.
            If grdResults.DisplayLayout.Bands(0).Columns.Count > 0 Then
                grdResults.DisplayLayout.Bands(0).Columns(0).Hidden = True
            End If
            lblNumRecords.Text = Results.Rows.Count
        End If

        lblStatus.Text = "Complete"
        ' Stops the animation and puts back the still image in place of the last animation frame.
        picAnimation.Image = My.Resources.Network64
        AnimateTimer.Enabled = False
    End Sub
#End Region

#Region " Progress Form "

    ''' <summary>
    ''' Shorthand for the indexed property below with an empty display text.
    ''' </summary>
    Public Property ShowUpdatingForm() As Boolean
        Get
            Return ShowUpdatingForm("")
        End Get
        Set(ByVal value As Boolean)
            ShowUpdatingForm("") = value
        End Set
    End Property

    Public Property ShowUpdatingForm(ByVal DisplayText As String) As Boolean
        Get
            Return _ShowUpdatingForm
        End Get
        Set(ByVal value As Boolean)
            ' The flag is set before any thread starts, so the new thread's loop sees True;
            ' setting False only clears the flag, and the running thread closes its window on its
            ' next poll.
            _ShowUpdatingForm = value
            If value Then
                Dim oThread As New System.Threading.Thread(AddressOf tShowUpdatingForm)
                ' The progress window runs on its own thread, so it keeps updating while this form
                ' is disabled.
                oThread.Start(DisplayText)
            End If
        End Set
    End Property

    Private Sub tShowUpdatingForm(ByVal DisplayText As String)
        Dim frmProgress As New Updating(Me)
        frmProgress.StartPosition = FormStartPosition.Manual
        ' Centred over this form: with Left 100 and Width 800, a 300-wide window gets Left 100 +
        ' 400 - 150 = 350.
        frmProgress.Left = CInt(Me.Left + (Me.Width / 2) - (frmProgress.Width / 2))
        frmProgress.Top = CInt(Me.Top + (Me.Height / 2) - (frmProgress.Height / 2))
        frmProgress.DisplayText = DisplayText
        frmProgress.TopMost = True
        frmProgress.Show()

        ' Pumps this thread's messages every 100 ms until the flag is cleared, so closing waits up
        ' to about 100 ms.
        Do
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
        Loop While ShowUpdatingForm
        ' Windows destroys the window when its thread ends; Mono leaves it on screen unless closed.
        frmProgress.Close()
        frmProgress.Dispose()
    End Sub

#End Region

    Private Sub btnEditBaseQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditBaseQuery.Click
        Dim eb As New EditBaseQuery
        ' The editor gets the list's current base query object, which may be Nothing if none is
        ' loaded.
        eb.BaseQuery = QueryItems.BaseQuery
        eb.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Animation frame counter; it starts at 0, so the first tick shows frame 1.
    ''' </summary>
    Private curSearchImage As Integer
    Private Sub AnimateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimateTimer.Tick
        curSearchImage += 1
        ' Cycles 1 to 6: the step after 6 reaches 7 and resets to 1.
        If curSearchImage >= 7 Then
            curSearchImage = 1
        End If
        Select Case curSearchImage
            Case 1
                picAnimation.Image = My.Resources.Network64_1
                Exit Select
            Case 2
                picAnimation.Image = My.Resources.Network64_2
                Exit Select
            Case 3
                picAnimation.Image = My.Resources.Network64_3
                Exit Select
            Case 4
                picAnimation.Image = My.Resources.Network64_4
                Exit Select
            Case 5
                ' Frame 5 reuses the second image.
                picAnimation.Image = My.Resources.Network64_2
                Exit Select
            Case 6
                picAnimation.Image = My.Resources.Network64_5
                Exit Select
        End Select
    End Sub

    Private Sub btnPreview2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview2.Click
        ' Runs the same preview logic as the main Preview button.
        btnPreview_Click(Nothing, Nothing)
    End Sub

    Private Sub btnShowQueryDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Toggles between heights 66 and 113; any other height goes to 66.
        If Panel1.Height = 66 Then
            Panel1.Height = 113
        Else
            Panel1.Height = 66
        End If
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim frmAbout As New AboutBox(QueryEngine)
        ' The About box is given the assembly that contains this form.
        frmAbout.AppEntryAssembly = System.Reflection.Assembly.GetAssembly(Me.GetType)
        frmAbout.ShowDialog(Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        'Ensure the query is valid
        If Not QueryItems.IsQueryValid Then
            MsgBox("Your query is invalid.  You must fix your query before attempting to click OK.")
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub


    Private Sub txtQueryDescription_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQueryDescription.MouseEnter
        ' Expands to 83 only when the text does not fit; the arrow is refreshed either way.
        If IsQueryDescriptionExpandable() Then
            txtQueryDescription.Height = CInt(83)
        End If
        EnableDisableExpandDownArrow()
    End Sub

    Private Sub txtQueryDescription_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQueryDescription.MouseLeave
        ' Each mouse-leave starts its own one-shot 10-second timer that collapses the box back to
        ' 55.
        Dim tmrQueryDescriptionFade As New Timer
        tmrQueryDescriptionFade.Interval = 10000
        AddHandler tmrQueryDescriptionFade.Tick, AddressOf tmrQueryDescriptionFade_Tick
        tmrQueryDescriptionFade.Enabled = True
    End Sub

    Private Sub tmrQueryDescriptionFade_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The ticking timer is taken from sender, so each timer stops, unhooks and disposes only
        ' itself.
        Dim tmrQueryDescriptionFade As Timer = CType(sender, Timer)
        tmrQueryDescriptionFade.Enabled = False
        RemoveHandler tmrQueryDescriptionFade.Tick, AddressOf tmrQueryDescriptionFade_Tick
        tmrQueryDescriptionFade.Dispose()
        tmrQueryDescriptionFade = Nothing
        txtQueryDescription.Height = CInt(55)

        EnableDisableExpandDownArrow()
    End Sub

    Private Sub txtQueryDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQueryDescription.TextChanged
        EnableDisableExpandDownArrow()
    End Sub

    Private Sub EnableDisableExpandDownArrow()
        picExpandDownArrow.Visible = IsQueryDescriptionExpandable()
    End Sub

    Private Function IsQueryDescriptionExpandable() As Boolean

        Dim g As Graphics = Me.CreateGraphics()
        ' Determine the size of the description text
        Dim sizeString As SizeF = g.MeasureString(txtQueryDescription.Text, txtQueryDescription.Font, New SizeF(txtQueryDescription.Width, 1000))
        g.Dispose()

        ' Expandable when the text is more than 10 pixels taller than the box. For example, text
        ' 70 high in a 55-high box gives 70 > 65, so True; once the box is expanded to 83, the
        ' text must exceed 93.
        If sizeString.Height > (txtQueryDescription.Height + 10) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
