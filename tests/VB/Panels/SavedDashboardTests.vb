Imports System.IO
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' A dashboard saved with ACT Panels opens again, in another dashboard, with
''' the same components, filters, date field, list columns, graph category and KPIs, and refreshes
''' to the same demo records.
''' </summary>
Public Class SavedDashboardTests
    Implements IClassFixture(Of DemoDashboard), IDisposable

    ' Opening and saving name the file in the user's settings; they are put back after each test.
    Private ReadOnly Settings As String = If(File.Exists(WelvoVia.Globals.GlobalSettingsPath), File.ReadAllText(WelvoVia.Globals.GlobalSettingsPath), Nothing)
    ''' <summary>
    ''' A fresh file name for each test instance: a GUID in "N" format gives 32 hex digits with no
    ''' hyphens, so repeated or parallel runs never write the same file, and Dispose deletes it
    ''' afterwards.
    ''' </summary>
    Private ReadOnly Saved As String = Path.Combine(Path.GetTempPath(), "actpanels-" & Guid.NewGuid.ToString("N") & ".xml")

    ''' <summary>
    ''' The fixture argument is not kept, but asking for it makes xUnit set up the demo dashboard
    ''' once for the class before any test here runs.
    ''' </summary>
    Public Sub New(ByVal Demo As DemoDashboard)
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test, so Settings is read just before each test and put
    ''' back by this method just after it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' When no settings file existed before the test, Settings is Nothing and the file the test
        ' created is deleted; otherwise the earlier text is written back in full.
        If Settings Is Nothing Then File.Delete(WelvoVia.Globals.GlobalSettingsPath) Else File.WriteAllText(WelvoVia.Globals.GlobalSettingsPath, Settings)
        File.Delete(Saved)
    End Sub

    ''' <summary>
    ''' Single throws when the dashboard holds no DashboardGrid among its direct controls, or holds
    ''' more than one.
    ''' </summary>
    Private Shared Function GridOf(ByVal Dash As Dashboard) As DashboardGrid
        Return Dash.Controls.OfType(Of DashboardGrid).Single
    End Function

    ''' <summary>
    ''' The display name must match exactly, case included; First throws InvalidOperationException
    ''' when no field of the component has it.
    ''' </summary>
    Private Shared Function Field(ByVal Component As IDataComponent, ByVal DisplayName As String) As IField
        Return Component.Fields.Cast(Of IField).First(Function(f) f.DisplayName = DisplayName)
    End Function

    ''' <summary>
    ''' The panel class comes from the plugin controller's mapping of the component's PanelType; the
    ''' component is attached before the display style, as the program does when it builds a panel.
    ''' </summary>
    Private Shared Function NewPanel(ByVal Component As IDataComponent, ByVal Style As BaseDisplayStyle) As BasePanel
        Dim Panel As BasePanel = PanelFactory.CreateNewPanel(WelvoVia.Globals.PluginController.GetPanelType(Component.PanelType))
        Panel.Component = Component
        Panel.DisplayStyle = Style
        Return Panel
    End Function

    <Fact>
    Public Sub ASavedDashboardWithACTPanelsOpensWithTheSameComponentsFiltersAndStyles()
        ' The histories on their end date, chosen in the component's preferences as the user does.
        Dim History As New HistoryInfo With {.UserNames = {"Maria Lopez", "Sam Carter"}, .Types = {"Call Completed", "E-mail Sent"}, .DateFrom = "Last 30 Days"}
        ' Showing the form creates its controls, so Controls.Find can reach the combo box and the
        ' OK button; the Using block disposes the form afterwards.
        Using Prefs As Form = History.PropertiesForm
            Prefs.Show()
            Dim Dates As ComboBox = CType(Prefs.Controls.Find("cboDateField", True)(0), ComboBox)
            ' FindIndex gives -1 when no field is named "End Date"; SelectedIndex -1 selects
            ' nothing, and the assertion below then fails.
            Dates.SelectedIndex = Dates.Items.Cast(Of ACTField).ToList.FindIndex(Function(i) i.DisplayName = "End Date")
            ' Clicking OK copies the choices on the form into the component; DateField is checked
            ' only after this.
            CType(Prefs.Controls.Find("btnOK", True)(0), Button).PerformClick()
        End Using
        Assert.Equal("End Date", History.DateField.DisplayName)

        Dim Group As New ContactByGroupInfo With {.GroupID = "30000000-0000-0000-0000-000000000001"}
        Dim List As New ACTUltraListControl
        ' The column order and widths set here are saved with the dashboard; the restored list
        ' must give back "Contact" then "City".
        List.Columns = New ArrayList From {New ListColumn(Field(Group, "Contact"), 120), New ListColumn(Field(Group, "City"), 80)}

        Dim Opportunities As New OpportunityInfo With {.UserNames = {"Admin User", "Maria Lopez", "Sam Carter"}, .Process = "Standard Sales", .ShowOpen = True, .ShowWon = True, .ShowLost = True, .DateFrom = "Last 60 Days"}
        Dim Graph As New ACTGraphControl
        Graph.CategoryField = Field(Opportunities, "Stage")

        Dim Activities As New ActivityInfo With {.UserNames = {"Admin User", "Maria Lopez", "Sam Carter"}}
        Dim KPI As New ACTUltraKPI
        ' Where keeps the order in which Activities.KPIs lists them, and the restored KPI style is
        ' expected to hold "# Call" then "# Meeting" in that order.
        KPI.KPIs = Activities.KPIs.Where(Function(i) i.Name = "# Call" OrElse i.Name = "# Meeting").ToList

        Dim First As New Dashboard
        Dim Grid As DashboardGrid = GridOf(First)
        ' A new dashboard starts with one strip, so three AddStrip calls give rows 0 to 3 for the
        ' four panels below; the restored grid is checked for 4 strips.
        Grid.AddStrip()
        Grid.AddStrip()
        Grid.AddStrip()
        Grid.CellPanel(0, 0) = NewPanel(History, New ACTUltraListControl)
        Grid.CellPanel(1, 0) = NewPanel(Group, List)
        Grid.CellPanel(2, 0) = NewPanel(Opportunities, Graph)
        Grid.CellPanel(3, 0) = NewPanel(Activities, KPI)
        ' Only the file is passed on: everything the second dashboard shows must come from what
        ' SaveDashboard writes.
        First.SaveDashboard(Saved)

        Dim Second As Dashboard = Reopen(Saved)
        Dim Restored As DashboardGrid = GridOf(Second)
        Assert.Equal(4, Restored.NumStrips)
        ' Panels refresh in the background; WaitFor polls until no panel reports Refreshing and
        ' returns False if that never happens, which fails the test.
        Restored.RefreshAllPanels()
        Assert.True(DialogDriver.WaitFor(Function() Restored.GetAllPanels.All(Function(p) Not p.Refreshing)))
        Dim Panels As BasePanel() = Enumerable.Range(0, 4).Select(Function(i) Restored.CellPanel(i, 0)).ToArray
        ' A restored cell must hold an ACTPanel and not some other BasePanel before its component
        ' and style are checked.
        Assert.All(Panels, Sub(p) Assert.IsType(Of ACTPanel)(p))

        Dim H As HistoryInfo = Assert.IsType(Of HistoryInfo)(Panels(0).Component)
        Assert.Equal("End Date", H.DateField.DisplayName)
        Assert.Equal({"Maria Lopez", "Sam Carter"}, H.UserNames)
        Assert.Equal({"Call Completed", "E-mail Sent"}, H.Types)
        Assert.Equal("Last 30 Days", H.DateFrom(False))
        ' The Regarding values are sorted and joined with "|", so the order of the list's rows
        ' does not matter; only histories with the chosen users, types and end date show.
        Assert.Equal("Delivery schedule|Licence quote", String.Join("|", DemoDashboard.Column(Assert.IsType(Of ACTUltraListControl)(Panels(0).DisplayStyle), "Regarding").OrderBy(Function(s) s)))

        Dim G As ContactByGroupInfo = Assert.IsType(Of ContactByGroupInfo)(Panels(1).Component)
        Assert.Equal("30000000-0000-0000-0000-000000000001", G.GroupID)
        Dim L As ACTUltraListControl = Assert.IsType(Of ACTUltraListControl)(Panels(1).DisplayStyle)
        Assert.Equal({"Contact", "City"}, L.Columns.Cast(Of ListColumn).Select(Function(c) c.Field.DisplayName).ToArray)
        ' Sorting makes the check independent of row order; the members of the group are listed
        ' with the Contact and City columns that were saved.
        Assert.Equal({"Laura Chen", "Priya Patel"}, DemoDashboard.Column(L, "Contact").OrderBy(Function(s) s).ToArray)

        Dim O As OpportunityInfo = Assert.IsType(Of OpportunityInfo)(Panels(2).Component)
        Assert.Equal("Standard Sales", O.Process)
        Assert.True(O.ShowLost)
        Dim Chart As ACTGraphControl = Assert.IsType(Of ACTGraphControl)(Panels(2).DisplayStyle)
        Assert.Equal("Stage", Chart.CategoryField.DisplayName)
        ' Series gives "category=count" pairs joined by "|"; with the category restored as Stage,
        ' each stage holds one opportunity.
        Assert.Equal("Close=1|Present=1|Propose=1", DemoDashboard.Series(Chart))

        Assert.IsType(Of ActivityInfo)(Panels(3).Component)
        Dim K As ACTUltraKPI = Assert.IsType(Of ACTUltraKPI)(Panels(3).DisplayStyle)
        Assert.Equal({"# Call", "# Meeting"}, K.KPIs.Select(Function(i) i.Name).ToArray)
        ' The same text a fresh KPI style over these users gives in StyleTests, so the restored
        ' KPIs count exactly as before the save.
        Assert.Equal("Admin User 0 1; Maria Lopez 1 1; Sam Carter 0 0", DemoDashboard.KPITable(K))
        ' Closes the host form made by Reopen, which also disposes the second dashboard.
        Second.FindForm.Close()
    End Sub

    ''' <summary>
    ''' An Opportunity panel's component saved with no process (its Opportunity element is then
    ''' empty) is read back, written indented as a saved dashboard is, and lists the opportunities
    ''' of every process. It is read on a thread of its own, so that a read that never ends fails
    ''' the test instead of hanging the run.
    ''' </summary>
    <Fact>
    Public Sub AnOpportunityComponentSavedWithoutAProcessIsReadBackAndListsEveryProcess()
        ' Indent=True writes whitespace between elements, as a saved dashboard holds, so
        ' Deserialize must cope with whitespace around the empty Opportunity element.
        Dim sw As New StringWriter
        Using xw As Xml.XmlWriter = Xml.XmlWriter.Create(sw, New Xml.XmlWriterSettings With {.Indent = True})
            Dim NoProcess As New OpportunityInfo With {.UserNames = {"Admin User", "Maria Lopez", "Sam Carter"}, .ShowOpen = True, .ShowWon = True, .ShowLost = True, .DateFrom = "Last 60 Days"}
            NoProcess.Serialize(xw)
        End Using
        Dim Restored As New OpportunityInfo
        Dim Reader As Xml.XmlReader = Xml.XmlReader.Create(New StringReader(sw.ToString))
        ' MoveToContent skips the XML declaration and whitespace, so Deserialize starts on the
        ' component's root element.
        Reader.MoveToContent()
        ' Wait returns False when Deserialize has not returned within 30 seconds; the assertion
        ' then fails, and the task is left running rather than blocking the test.
        Assert.True(Task.Run(Sub() Restored.Deserialize(Reader)).Wait(TimeSpan.FromSeconds(30)))
        Dim List As New ACTUltraListControl
        DemoDashboard.Show(Restored, List)
        ' With no process saved, the list holds the stages of opportunities from every process,
        ' sorted here so row order does not matter.
        Assert.Equal("Close|Present|Propose", String.Join("|", DemoDashboard.Column(List, "Stage").OrderBy(Function(s) s)))
    End Sub

    ''' <summary>A second dashboard, in its window as the program shows it, opens the saved file.</summary>
    Private Shared Function Reopen(ByVal Saved As String) As Dashboard
        ' A fixed-size host form that the docked dashboard fills, as in the program's own window,
        ' so panels are laid out at a real size when the file opens.
        Dim Host As New Form With {.Width = 1000, .Height = 900}
        Dim Second As New Dashboard With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Second)
        ' Any Activate dialog raised while opening is cancelled at once; every other message box
        ' is only recorded in d.Messages.
        Using d As New DialogDriver(Sub(f) If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel)
            Host.Show()
            ' The edition is set to Manager after the window is shown and before the file opens;
            ' StandaloneTests also puts Manager back after it changes the edition.
            DemoDashboard.SetEdition("Manager")
            Second.OpenDashboard(Saved)
            ' Opening the saved file must raise no message box at all.
            Assert.Empty(d.Messages)
        End Using
        Return Second
    End Function

    ''' <summary>
    ''' Custom Sub Entity panels' field and date filters, set in their Data Properties in the
    ''' dashboard started alone, come back with the saved dashboard: the same rows, and the Data
    ''' Properties show them again; also on a second custom table, read after the first.
    ''' </summary>
    <Fact>
    Public Sub ACustomSubEntityPanelsFiltersComeBackWithItsSavedDashboard()
        ' The service calls are filtered by user, by a date range and, through SetFilter, by
        ' Status = Open on their date field.
        Dim Calls As New CustomSubEntityInfo With {.UserNames = {"Maria Lopez", "Sam Carter"}, .DateFrom = "Last 30 Days"}
        SetFilter(Calls, "Service Call", "Status", "Open", True)
        Dim ACTApp As Act.Framework.ActFramework = ACTGlobals.ACTApp
        ' A second custom sub-entity table under Contact, so the filters of two custom tables must
        ' both survive the save and be read one after the other.
        ACTApp.CustomEntities.CreateCustomSubEntity("VPVisits", "VP Visits", Act.Framework.CustomEntities.ParentEntity.Contact, True)
        Dim Manager = ACTApp.CustomEntities.GetSubEntityManager(Of Act.Framework.CustomEntities.CustomSubEntity)(ACTApp.CustomEntities.GetCustomEntityDescriptor("VPVisits"))
        ' A first record saved with no field set; it must not pass the Record Manager filter, so
        ' only one row is expected for this table.
        Manager.CreateCustomEntity().Update()
        Dim Visit As Act.Framework.CustomEntities.CustomSubEntity = Manager.CreateCustomEntity()
        Visit.Fields("MANAGERUSERNAME", True) = "Maria Lopez"
        Visit.Update()
        Dim Visits As New CustomSubEntityInfo With {.UserNames = {"Admin User", "Maria Lopez"}}
        ' ByDate False leaves the date filter off for this table; only the field filter applies.
        SetFilter(Visits, "VP Visits", "Record Manager", "Maria Lopez", False)
        Dim First As New Dashboard
        GridOf(First).AddStrip()
        GridOf(First).AddStrip()
        GridOf(First).CellPanel(0, 0) = NewPanel(Calls, New ACTUltraListControl)
        GridOf(First).CellPanel(1, 0) = NewPanel(Visits, New ACTUltraListControl)
        First.SaveDashboard(Saved)

        ' Reopen raises the assertion on message boxes, so a custom table that fails to load also
        ' fails here.
        Dim Second As Dashboard = Reopen(Saved)
        Dim Restored As DashboardGrid = GridOf(Second)
        Restored.RefreshAllPanels()
        Assert.True(DialogDriver.WaitFor(Function() Restored.GetAllPanels.All(Function(p) Not p.Refreshing)))
        Dim C As CustomSubEntityInfo = Assert.IsType(Of CustomSubEntityInfo)(Restored.CellPanel(0, 0).Component)
        ' StartsWith leaves any text after the field name unchecked, whereas the list's column
        ' headers carry the table name in parentheses.
        Assert.StartsWith("Status", C.Field.DisplayName)
        Assert.StartsWith("Call Date", C.DateField.DisplayName)
        ' Only the open service calls of the chosen users within the date range remain, sorted so
        ' row order does not matter.
        Assert.Equal({"Cold room alarm", "Scanner driver update"}, DemoDashboard.Column(Assert.IsType(Of ACTUltraListControl)(Restored.CellPanel(0, 0).DisplayStyle), "Subject (Service Call)").OrderBy(Function(s) s).ToArray)
        Using Prefs As Form = C.PropertiesForm
            Prefs.Show()
            ' The Data Properties must show the saved filter again, not only apply it to the rows.
            Assert.Equal("Status = Open", FieldFilter(Prefs))
            Assert.Equal("Call Date", CType(ActionTests.Find(Of ComboBox)(Prefs, "cboDateField").SelectedItem, Act.Framework.ComponentModel.DBFieldDescriptor).DisplayName)
        End Using
        Dim V As CustomSubEntityInfo = Assert.IsType(Of CustomSubEntityInfo)(Restored.CellPanel(1, 0).Component)
        ' Of the two VP Visits records, only the one whose manager field was set passes the Record
        ' Manager filter.
        Assert.Equal({"Maria Lopez"}, DemoDashboard.Column(Assert.IsType(Of ACTUltraListControl)(Restored.CellPanel(1, 0).DisplayStyle), "Record Manager (VP Visits)"))
        Using Prefs As Form = V.PropertiesForm
            Prefs.Show()
            Assert.Equal("Record Manager = Maria Lopez", FieldFilter(Prefs))
        End Using
        Second.FindForm.Close()
    End Sub

    ''' <summary>Sets a Custom Sub Entity panel's table and field filter (and its date filter) in its Data Properties, as the user does.</summary>
    Private Shared Sub SetFilter(ByVal Info As CustomSubEntityInfo, ByVal Table As String, ByVal Column As String, ByVal Value As String, ByVal ByDate As Boolean)
        ' Each control is found by name; Single throws when the table or the column is not offered
        ' exactly once.
        Using Prefs As Form = Info.PropertiesForm
            Prefs.Show()
            Dim Tables As ComboBox = ActionTests.Find(Of ComboBox)(Prefs, "cboEntities")
            Tables.SelectedItem = Tables.Items.Cast(Of Act.Framework.CustomEntities.CustomEntityDescriptor).Single(Function(t) t.DisplayName = Table)
            ActionTests.Find(Of CheckBox)(Prefs, "chkFilterByDate").Checked = ByDate
            ActionTests.Find(Of CheckBox)(Prefs, "chkFilterByField").Checked = True
            Dim Columns As ComboBox = ActionTests.Find(Of ComboBox)(Prefs, "cboColumn")
            Columns.SelectedItem = Columns.Items.Cast(Of ACTField).Single(Function(f) f.DisplayName = Column)
            ' The operator is always "=" here; the value goes in as typed text, so it need not be
            ' one of the combo box's items.
            ActionTests.Find(Of ComboBox)(Prefs, "cboOperator").SelectedItem = "="
            ActionTests.Find(Of ComboBox)(Prefs, "cboValue").Text = Value
            ' Clicking OK copies the choices into Info, which is what gets saved with the
            ' dashboard.
            CType(Prefs.Controls.Find("btnOK", True)(0), Button).PerformClick()
        End Using
    End Sub

    ''' <summary>The field filter the Data Properties show: field, operator and value.</summary>
    Private Shared Function FieldFilter(ByVal Prefs As Form) As String
        ' Joins the field's display name, the operator and the value with single spaces, for
        ' example "Status = Open".
        Return CType(ActionTests.Find(Of ComboBox)(Prefs, "cboColumn").SelectedItem, ACTField).DisplayName & " " & ActionTests.Find(Of ComboBox)(Prefs, "cboOperator").SelectedItem & " " & ActionTests.Find(Of ComboBox)(Prefs, "cboValue").Text
    End Function

End Class
