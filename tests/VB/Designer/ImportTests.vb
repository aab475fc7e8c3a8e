Imports System.IO
Imports Act.Framework.CustomEntities
Imports WelvoVia.Designer
Imports Infragistics.Win.UltraWinGrid
Imports FieldType = WelvoVia.Designer.MetaDataManager.FieldDataTypes

''' <summary>
''' File > WelvoVia Designer Import (the ImportData wizard and ImportHelper) behind the licence
''' check: a CSV file's rows become records of the Projects table linked to the contacts they match.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Six data rows under a header, each ending with vbLf: the third quotes its project name
    ''' because the name holds a comma, and the last row's e-mail belongs to no contact, so five
    ''' rows import and one is reported.
    ''' </summary>
    Private Const Csv As String = "Project Name,Budget,Email" & vbLf &
        "Harbor Website,1200,laura@northwind.example" & vbLf &
        "Warehouse Audit,800,david@northwind.example" & vbLf &
        """Cloud Migration, Phase 1"",5000,priya@summit.example" & vbLf &
        "Menu Redesign,300,emma@blueharbor.example" & vbLf &
        "Partner Portal,2500,sofia@rossi.example" & vbLf &
        "Lost Project,100,nobody@nowhere.example" & vbLf

    ''' <summary>
    ''' Makes the Projects table (linked to contacts; Project Name, Budget, a Status pick list and an Owner ID
    ''' relationship to Contact) through the Designer's own API, as Define Custom Tables does.
    ''' </summary>
    Friend Shared Function MakeProjects(ByVal s As DesignerSession) As CustomTable
        ' The contact detail view the ACT! program shows after logon (the Designer adds its tabs there).
        s.App.UIContactManager.ShowDetailView()
        ' The concrete MetaDataManager exposes CTM and ActFwk, which the steps below use.
        Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
        ' The table is created as a child of Contact, which is what lets its records link to
        ' contacts.
        Dim t As CustomTable = mm.CTM.CreateNewTable("Projects", "Projects", ParentEntity.Contact)
        ' Project Name and Budget are both Character fields, so budgets are stored as text.
        For Each f As KeyValuePair(Of String, FieldType) In {New KeyValuePair(Of String, FieldType)("Project Name", FieldType.Character), New KeyValuePair(Of String, FieldType)("Budget", FieldType.Character)}
            ' The Designer's type enum is converted through its integer value, so each member must
            ' carry the same number as in the framework's enum.
            Dim fd As Act.Framework.Database.FieldDescriptor = t.AddField(f.Key, f.Key, f.Key, CType(CInt(f.Value), Act.Framework.Database.FieldDataType), False)
            ' Each field is saved to the database before it is added to the table's list.
            mm.ActFwk.Fields.Save(fd)
            t.AddFieldToList(fd)
        Next
        ' A Status field with the pick list "Project Status", as the field wizard makes it.
        Dim status As Act.Framework.Database.FieldDescriptor = t.AddField("Status", "Status", "Status", Act.Framework.Database.FieldDataType.Character, False)
        ' The pick list is created, given Open and Closed, and then written back with
        ' UpdatePickList.
        Dim list As Act.Framework.PickLists.PickList = mm.ActFwk.PickLists.CreatePickList(Act.Framework.PickLists.PickListType.Value, "Project Status")
        list.Items.Add(New Act.Framework.PickLists.PickListItem("Open"))
        list.Items.Add(New Act.Framework.PickLists.PickListItem("Closed"))
        mm.ActFwk.PickLists.UpdatePickList(list)
        ' The length and the pick list are set on the descriptor before it is saved.
        mm.CTM.SetMaxLength(status, 20)
        mm.CTM.AssignPicklist(status, "Project Status", True, False, True, False)
        mm.ActFwk.Fields.Save(status)
        t.AddFieldToList(status)
        ' Adds the Owner ID relationship from Projects to Contact.
        mm.CreateNewRelationship("Project Owner", MetaDataManager.EntityTypes.Contact, "Contact", "Projects", "Owner ID", "Contact", "")
        Return t
    End Function

    ''' <summary>
    ''' The wizard run through its pages as a user fills them: the CSV file, then either the map file
    ''' LoadMap or Projects matched on e-mail with the columns mapped by name (saved to SaveMap if
    ''' given), all records or the first FirstN, skipping or updating duplicates. Returns the import log window's lines.
    ''' </summary>
    Private Shared Function RunWizard(ByVal s As DesignerSession, ByVal CsvFile As String, ByVal Skip As Boolean, Optional ByVal LoadMap As String = Nothing, Optional ByVal SaveMap As String = Nothing, Optional ByVal FirstN As Integer = 0) As List(Of String)
        ' Handlers are keyed by form name, and the forms that open are listed in Shown, which is
        ' checked after the run.
        Dim d As New DesignerDialogs
        Dim log As ListBox = Nothing
        ' Keeps the log's list box so its lines can be read once the import has finished.
        d.Add("ImportLog", Sub(f) log = CType(f.Controls.Find("lstLog", True).Single, ListBox))
        ' The save-file dialog (Mono's): the file name box and Save.
        d.Add("DialogForm", Sub(f)
                                ' The plain ComboBox, with derived types excluded, whose text
                                ' doesn't begin with "(" is the file name box, and SaveMap is
                                ' typed there.
                                f.Controls.OfType(Of ComboBox).Single(Function(c) c.GetType Is GetType(ComboBox) AndAlso Not c.Text.StartsWith("(")).Text = SaveMap
                                f.Controls.OfType(Of Button).Single(Function(b) b.Text = "Save").PerformClick()
                            End Sub)
        d.Add("ImportData", Sub(w)
                                ' One Next button drives every page; its first click leaves the
                                ' opening page.
                                Dim nxt As Button = DesignerDialogs.Find(Of Button)(w, "btnNext")
                                nxt.PerformClick()
                                DesignerDialogs.Find(Of RadioButton)(w, "optCSV").Checked = True
                                DesignerDialogs.Find(Of TextBox)(w, "txtSourceFile").Text = CsvFile
                                nxt.PerformClick()
                                ' With a map file, the two pages after this one are passed with
                                ' Next unchanged, because the loaded map brings the match rule and
                                ' the field mapping.
                                If LoadMap IsNot Nothing Then
                                    DesignerDialogs.Find(Of RadioButton)(w, "optLoadDataMap").Checked = True
                                    DesignerDialogs.Find(Of TextBox)(w, "txtDataMapPath").Text = LoadMap
                                    nxt.PerformClick()
                                    nxt.PerformClick()
                                Else
                                    Dim entities As ComboBox = DesignerDialogs.Find(Of ComboBox)(w, "cboEntities")
                                    ' Single fails the test unless exactly one table is listed as
                                    ' Projects.
                                    entities.SelectedItem = entities.Items.Cast(Of CustomTable).Single(Function(t) t.DisplayName = "Projects")
                                    DesignerDialogs.Find(Of RadioButton)(w, "optCreateNewDataMap").Checked = True
                                    nxt.PerformClick()
                                    ' Adding a contact match puts one row in the match grid, and
                                    ' that row's DataMapItem is filled in below.
                                    DesignerDialogs.Find(Of Button)(w, "btnAddContactMatch").PerformClick()
                                    Dim match As ImportHelper.DataMapItem = CType(DesignerDialogs.Find(Of UltraGrid)(w, "GridContactMatch").Rows(0).ListObject, ImportHelper.DataMapItem)
                                    match.SourceField = "Email"
                                    ' The field as the list shows it.
                                    match.ACTField = CType(DesignerDialogs.Find(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(w, "cboMatchContactFields").Items.Cast(Of Infragistics.Win.ValueListItem).Single(Function(i) i.DisplayText = "E-mail").DataValue, ComponentModel.PropertyDescriptor)
                                    nxt.PerformClick()
                                    Dim fields As List(Of Object) = DesignerDialogs.Find(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(w, "cboMapFieldDescriptors").Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DataValue).ToList
                                    For Each r As UltraGridRow In DesignerDialogs.Find(Of UltraGrid)(w, "gridMap").Rows
                                        Dim item As ImportHelper.DataMapItem = CType(r.ListObject, ImportHelper.DataMapItem)
                                        ' Each CSV column is mapped to the offered field whose
                                        ' display name equals its header, for example Project Name
                                        ' and Budget; FirstOrDefault leaves ACTField as Nothing
                                        ' for a header that no field carries.
                                        item.ACTField = CType(fields.FirstOrDefault(Function(p) CType(p, ComponentModel.PropertyDescriptor).DisplayName = item.SourceField), ComponentModel.PropertyDescriptor)
                                        ' Duplicates are detected on Project Name alone.
                                        item.DupeCheck = item.SourceField = "Project Name"
                                    Next
                                End If
                                ' This Next reaches the options page, where the map is saved and
                                ' the record count and duplicate handling are chosen.
                                nxt.PerformClick()
                                ' Saving opens the save-file dialog handled above, before the
                                ' import starts.
                                If SaveMap IsNot Nothing Then DesignerDialogs.Find(Of Button)(w, "btnSaveMap").PerformClick()
                                If FirstN > 0 Then
                                    DesignerDialogs.Find(Of RadioButton)(w, "optImportFirstXXRecords").Checked = True
                                    ' For example, FirstN = 2 imports only the first two data rows
                                    ' of the CSV.
                                    DesignerDialogs.Find(Of NumericUpDown)(w, "txtNumRecordsToImport").Value = FirstN
                                Else
                                    DesignerDialogs.Find(Of RadioButton)(w, "optImportAll").Checked = True
                                End If
                                ' Skip true skips duplicates; false updates them.
                                DesignerDialogs.Find(Of RadioButton)(w, If(Skip, "optSkip", "optUpdate")).Checked = True
                                ' The last Next starts the import, after which the log window
                                ' opens.
                                nxt.PerformClick()
                            End Sub)
        d.RunMenu(s, "File/DesignerImport")
        ' Forms in the order they opened, with the welcome window ignored: the save-file dialog
        ' comes between the wizard and the log only when a map is saved.
        Assert.Equal(If(SaveMap Is Nothing, {"ImportData", "ImportLog"}, {"ImportData", "DialogForm", "ImportLog"}), d.Shown.Where(Function(n) n <> "WelcomeWindow"))
        ' The ImportLog handler set log, and the assert above has confirmed that form opened.
        Dim lines As List(Of String) = log.Items.Cast(Of String).ToList
        ' The log window stays up after the wizard closes, until the user closes it.
        log.FindForm.Close()
        Return lines
    End Function

    ''' <summary>
    ''' Opens the import wizard, passes its first page, runs Steps on it (Next given) and returns the
    ''' page it then shows; the wizard is then closed.
    ''' </summary>
    Private Shared Function PageAfter(ByVal s As DesignerSession, ByVal Steps As Action(Of Form, Button)) As String
        Dim page As String = ""
        Dim d As New DesignerDialogs
        d.Add("ImportData", Sub(w)
                                Dim nxt As Button = DesignerDialogs.Find(Of Button)(w, "btnNext")
                                nxt.PerformClick()
                                ' Steps drives the pages from the second one on, given the wizard
                                ' and its Next button.
                                Steps(w, nxt)
                                ' The selected tab's caption is read before the wizard closes, and
                                ' it is what the callers compare.
                                page = DesignerDialogs.Find(Of Infragistics.Win.UltraWinTabControl.UltraTabControl)(w, "tabMain").SelectedTab.Text
                                DesignerDialogs.Find(Of Button)(w, "btnClose").PerformClick()
                            End Sub)
        d.RunMenu(s, "File/DesignerImport")
        Return page
    End Function

    ''' <summary>The import's log file on the desktop.</summary>
    Private Shared Function LogFile() As String
        ' The tests read this file after each import for its totals and its per-row messages.
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "ACTDesignerImport.txt")
    End Function

    ''' <summary>A session behind the licence check with the Projects table, and the CSV file written in its folder.</summary>
    Private Shared Function ProjectsSession(ByRef CsvFile As String) As DesignerSession
        Dim s As New DesignerSession
        ' The third argument is the edition, which the last test changes to Express to take the
        ' import feature away.
        s.LogOn("Maria", "manager", "Standard")
        MakeProjects(s)
        ' The CSV sits in the session's folder, and the other-data-source test points its
        ' connection string at that folder.
        CsvFile = Path.Combine(s.Folder, "projects.csv")
        IO.File.WriteAllText(CsvFile, Csv)
        Return s
    End Function

    ''' <summary>
    ''' The first run imports five projects linked by e-mail; the second, with Skip, finds each one
    ''' as a duplicate by Project Name and adds none.
    ''' </summary>
    <Fact>
    Public Sub ACsvImportsIntoProjectsLinkedToTheMatchingContactsAndASecondImportSkipsTheDuplicates()
        Dim file As String = Nothing
        Using s As DesignerSession = ProjectsSession(file)
            RunWizard(s, file, True)
            Assert.Empty(s.Errors)
            Assert.Equal({"Import Complete."}, s.Messages)
            ' Each project is joined to its linked contact through TBL_RECORDLINK, so a project
            ' appears only if it is linked to a contact, and the rows are sorted by project name.
            Dim rows As DataTable = DesignerDialogs.Sql(s, "SELECT p.CUST_PROJECT_NAME, p.CUST_BUDGET, c.BUSINESS_EMAIL FROM TBL_CUST_PROJECTS p JOIN TBL_RECORDLINK l ON l.RECORDID = p.ID JOIN TBL_CONTACT c ON c.CONTACTID = l.LINKEDID ORDER BY p.CUST_PROJECT_NAME")
            ' Five rows, with the quoted name kept whole including its comma; the project whose
            ' e-mail no contact has is absent.
            Assert.Equal({"Cloud Migration, Phase 1|5000|priya@summit.example", "Harbor Website|1200|laura@northwind.example", "Menu Redesign|300|emma@blueharbor.example",
                          "Partner Portal|2500|sofia@rossi.example", "Warehouse Audit|800|david@northwind.example"},
                         rows.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
            Dim first As String = IO.File.ReadAllText(LogFile())
            Assert.Contains("New records: 5", first)
            ' The row whose e-mail no contact has.
            Assert.Contains("No matching records found for this row.", first)
            ' The unmatched row is counted once.
            Assert.Contains("No main entity found: 1", first)

            RunWizard(s, file, True)
            ' Still five rows after the second run.
            Assert.Equal(5, DesignerDialogs.Sql(s, "SELECT ID FROM TBL_CUST_PROJECTS").Rows.Count)
            Dim text As String = IO.File.ReadAllText(LogFile())
            Assert.Contains("Not importing this row because a duplicate was found.", text)
            Assert.Contains("New records: 0", text)
        End Using
    End Sub

    ''' <summary>
    ''' A map saved by the wizard holds the E-mail contact match; loaded on a file without Email, it
    ''' makes the import fail, and the missing column shows in the log.
    ''' </summary>
    <Fact>
    Public Sub AMapSavedByTheWizardLoadsAgainAndAColumnTheCsvLacksIsReportedInTheLog()
        Dim file As String = Nothing
        Using s As DesignerSession = ProjectsSession(file)
            Dim map As String = Path.Combine(s.Folder, "projects map.xml")
            RunWizard(s, file, True, SaveMap:=map)
            Assert.Contains("<ContactMatch><MatchItem ACTField=""E-mail""", IO.File.ReadAllText(map))

            ' The same map on a file without the Email column the contacts are matched on.
            IO.File.WriteAllText(file, "Project Name,Budget" & vbLf & "Harbor Website,1200" & vbLf)
            ' The loaded map in update mode: the match reads Email, which the rewritten file
            ' lacks.
            Dim log As List(Of String) = RunWizard(s, file, False, LoadMap:=map)
            Assert.Contains(log, Function(l) l.Contains("There was an unexpected error importing data. System.ArgumentException: Column 'Email' does not belong to table"))
            ' The failed import adds no project to the five from the first run.
            Assert.Equal(5, DesignerDialogs.Sql(s, "SELECT ID FROM TBL_CUST_PROJECTS").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TheFirstRowsOnlyAreImportedAndUpdatingDuplicatesWritesTheChangedValues()
        Dim file As String = Nothing
        Using s As DesignerSession = ProjectsSession(file)
            ' In update mode with FirstN 2, only the first two rows, Harbor Website and Warehouse
            ' Audit, are imported.
            RunWizard(s, file, False, FirstN:=2)
            Assert.Equal({"Harbor Website", "Warehouse Audit"}, DesignerDialogs.Sql(s, "SELECT CUST_PROJECT_NAME FROM TBL_CUST_PROJECTS ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))

            ' Only the Harbor Website budget changes, from 1200 to 1500.
            IO.File.WriteAllText(file, Csv.Replace("Harbor Website,1200", "Harbor Website,1500"))
            ' A full run in update mode over all six rows.
            RunWizard(s, file, False)
            ' Both sides are sorted, and each string begins with a different digit, so the
            ' database's ORDER BY and OrderBy put them in the same order.
            Assert.Equal({"1500|Harbor Website", "5000|Cloud Migration, Phase 1", "800|Warehouse Audit", "300|Menu Redesign", "2500|Partner Portal"}.OrderBy(Function(x) x),
                         DesignerDialogs.Sql(s, "SELECT CUST_BUDGET || '|' || CUST_PROJECT_NAME FROM TBL_CUST_PROJECTS ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            Dim text As String = IO.File.ReadAllText(LogFile())
            ' Trace: Harbor Website exists with a changed budget (updated 1), Warehouse Audit
            ' exists unchanged (no fields changed 1), the next three rows are new (3), and the
            ' last row matches no contact.
            For Each line As String In {"New records: 3", "Updated records: 1", "No fields changed: 1"}
                Assert.Contains(line, text)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' With a table picked but no match rule made, Next on the match page shows a message and the
    ''' wizard stays on that page.
    ''' </summary>
    <Fact>
    Public Sub TheWizardStaysOnTheMatchPageUntilAMatchRuleIsMade()
        Dim file As String = Nothing
        Using s As DesignerSession = ProjectsSession(file)
            Dim page As String = PageAfter(s, Sub(w, nxt)
                                                  DesignerDialogs.Find(Of RadioButton)(w, "optCSV").Checked = True
                                                  DesignerDialogs.Find(Of TextBox)(w, "txtSourceFile").Text = file
                                                  nxt.PerformClick()
                                                  Dim entities As ComboBox = DesignerDialogs.Find(Of ComboBox)(w, "cboEntities")
                                                  entities.SelectedItem = entities.Items.Cast(Of CustomTable).Single(Function(t) t.DisplayName = "Projects")
                                                  ' The first Next opens the match page; the second
                                                  ' tries to leave it without any rule.
                                                  nxt.PerformClick()
                                                  nxt.PerformClick()
                                              End Sub)
            ' Exactly one message, so the refusal is shown a single time.
            Assert.Equal({"You must create match rules"}, s.Messages)
            Assert.Equal("Match", page)
        End Using
    End Sub

    <Fact>
    Public Sub AnotherDataSourceShowsTheCodesMessageAndTheWizardStaysOnItsPage()
        Dim file As String = Nothing
        Using s As DesignerSession = ProjectsSession(file)
            ' The CSV file is read first and the user goes back: its rows are not taken for the other source's.
            Dim page As String = PageAfter(s, Sub(w, nxt)
                                                  DesignerDialogs.Find(Of RadioButton)(w, "optCSV").Checked = True
                                                  DesignerDialogs.Find(Of TextBox)(w, "txtSourceFile").Text = file
                                                  nxt.PerformClick()
                                                  DesignerDialogs.Find(Of Button)(w, "btnPrevious").PerformClick()
                                                  DesignerDialogs.Find(Of RadioButton)(w, "optOtherDataSource").Checked = True
                                                  ' The connection string points the Jet provider at
                                                  ' the session's folder, so the select reads
                                                  ' projects.csv as a table.
                                                  DesignerDialogs.Find(Of TextBox)(w, "txtConnectionString").Text = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & s.Folder
                                                  DesignerDialogs.Find(Of TextBox)(w, "txtSelectStatement").Text = "SELECT * FROM [projects.csv]"
                                                  nxt.PerformClick()
                                              End Sub)
            ' Mono has no OLE DB: the wizard makes no OleDb object there (its finalizer would end the program).
            Assert.Equal({"Invalid data source or select statement.  Operation is not supported on this platform."}, s.Messages)
            ' After the error the wizard is still on the data source page.
            Assert.Equal("DataSource", page)
        End Using
    End Sub

    ''' <summary>
    ''' In the Express edition, Import and Migrate each open only the feature-not-available form,
    ''' which the handler closes.
    ''' </summary>
    <Fact>
    Public Sub WithoutTheImportingFeatureImportAndMigrateSayTheFeatureIsNotAvailable()
        Using s As New DesignerSession
            s.LogOn("Maria", "manager", "Express")
            For Each menu As String In {"File/DesignerImport", "File/DesignerMigrate"}
                ' A new DesignerDialogs for each menu, so Shown holds only the forms of that
                ' menu's run.
                Dim d As New DesignerDialogs
                d.Add("TaldaTroLiteFeatureNotAvailable", Sub(f) f.Close())
                d.RunMenu(s, menu)
                Assert.Equal({"TaldaTroLiteFeatureNotAvailable"}, d.Shown.Where(Function(n) n <> "WelcomeWindow"))
            Next
        End Using
    End Sub

End Class
