Imports System.IO
Imports Act.Framework.Activities
Imports Act.Framework.MutableEntities
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' The ACT! views and the ACT! view actions, with the dashboard open inside the ACT! program: the Contact
''' Details panel shows ACT!'s contact detail view for the contact chosen in a list panel, in the
''' layout chosen in its properties, and saves changes; go-to actions switch ACT! to the records,
''' double-clicking an activity edits it in ACT!'s activity dialog, clearing it clears it in ACT!.
''' </summary>
Public Class ACTViewTests

    ''' <summary>A panel of the component in the style, in a new row of the dashboard, refreshed.</summary>
    Private Shared Function AddPanel(ByVal Dash As Dashboard, ByVal Component As IDataComponent, ByVal Style As BaseDisplayStyle) As BasePanel
        ' Single throws unless the dashboard holds exactly one grid; AddStrip appends a row, so
        ' the new panel goes into row NumStrips - 1, column 0, below any panels added before.
        Dim Grid As DashboardGrid = Dash.Controls.OfType(Of DashboardGrid).Single
        Grid.AddStrip()
        ' The panel class comes from the plug-in controller by the component's PanelType, so the
        ' component decides which kind of panel shows it.
        Dim Panel As BasePanel = PanelFactory.CreateNewPanel(WelvoVia.Globals.PluginController.GetPanelType(Component.PanelType))
        Panel.Component = Component
        Panel.DisplayStyle = Style
        Grid.CellPanel(Grid.NumStrips - 1, 0) = Panel
        ' BeginRefreshData only starts the refresh; the wait polls until Refreshing clears, and
        ' the assert fails if WaitFor gives up first, so callers get a panel that already holds
        ' data.
        Panel.BeginRefreshData(True)
        Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
        Return Panel
    End Function

    ''' <summary>Maria's and the administrator's open calls and meetings about a renewal or a review, by regarding.</summary>
    Private Shared Function Activities(ByRef Component As ActivityInfo) As Activity()
        ' Component is ByRef so the caller gets the same ActivityInfo back and can run its
        ' right-click and double-click actions on the rows; Regardings lists two terms separated
        ' by a semicolon.
        Component = New ActivityInfo With {.UserNames = {"Maria Lopez", "Admin User"}, .Types = {"Call", "Meeting"}, .Status = "UnCleared", .Regardings = "renewal;review"}
        Dim Regarding As Act.Framework.ComponentModel.DBFieldDescriptor = ACTGlobals.ACTApp.Activities.GetFieldDescriptor("Regarding")
        ' Sorting by the Regarding text keeps the indexes the same from call to call: "Integration
        ' review" sorts before "Renewal terms", so Rows(0) is the review and Rows(1) the renewal.
        Return Component.Components.Cast(Of Activity).OrderBy(Function(a) CStr(Regarding.GetValue(a))).ToArray
    End Function

    ''' <summary>Runs a right-click action on the records as a list does.</summary>
    Private Shared Sub RightClick(ByVal Component As IDataComponent, ByVal Action As String, ByVal ParamArray Records() As Object)
        ' The actions offered depend on the records passed; Single throws if no action, or more
        ' than one, has this name.
        Dim a As RightClickAction = Component.RightClickActions(Records).Single(Function(r) r.Name = Action)
        ' Each record is wrapped as a ListViewItem with the record in its Tag, the same shape a
        ' list's selection has, and the action itself is passed as the sender.
        a.Handler.Invoke(a, New RightClickAction.RightClickActionEventArgs(Action, Records.Select(Function(r) New ListViewItem With {.Tag = r}).ToList))
    End Sub

    <Fact>
    Public Sub TheContactDetailsPanelShowsTheContactChosenInAListInItsLayoutAndSavesIt()
        Using Run As New ActProgramRun
            ' The layout file is written before Start; its two lines match the two fields, contact
            ' and title, that the details view is expected to show further down.
            Directory.CreateDirectory(Path.Combine(Run.Folder, "Demo-database files", "Layouts"))
            File.WriteAllLines(Path.Combine(Run.Folder, "Demo-database files", "Layouts", "Contact Short.lay"), {"Contact", "Title"})
            Run.Start("Admin", "admin")
            Dim Dash As Dashboard = Run.OpenDashboard()
            Dim List As New ACTUltraListControl, Details As New ContactDetails
            ' The list panel lists the contacts of the group with this ID, and its selection
            ' drives the details panel added next.
            AddPanel(Dash, New ContactByGroupInfo With {.GroupID = "30000000-0000-0000-0000-000000000001"}, List)
            Dim DetailsPanel As BasePanel = AddPanel(Dash, New ContactDetailsInfo, Details)

            ' The layout is chosen in the style's properties, which take it when they close.
            Dim Properties As Control = Details.PropertiesControl
            ' The properties control needs a shown form to create its controls; it is removed
            ' again before the Using block ends, because disposing a form also disposes the
            ' controls it still holds.
            Using f As New Form
                f.Controls.Add(Properties)
                f.Show()
                Dim Layouts As ListBox = CType(Properties.Controls.Find("lstLayouts", True).Single, ListBox)
                ' The list shows the built-in "Contact" layout together with the file written
                ' above, named without its .lay extension.
                Assert.Equal({"Contact", "Contact Short"}, Layouts.Items.Cast(Of String).ToArray)
                Layouts.SelectedItem = "Contact Short"
                f.Controls.Remove(Properties)
            End Using
            Assert.Equal("Contact Short", Details.LayoutName)

            ' Selecting the row at Priya Patel's position in the list's Contact column is what
            ' sends her record to the details panel; if the name is missing, IndexOf gives -1 and
            ' Rows(-1) throws.
            Dim Rows As DataGridView = List.Controls.OfType(Of Infragistics.Win.UltraWinGrid.UltraGrid).Single.Controls.OfType(Of DataGridView).Single
            Rows.Rows(Array.IndexOf(DemoDashboard.Column(List, "Contact"), "Priya Patel")).Selected = True
            ' The text boxes of the picklist controls under PanelDetail are taken in control
            ' order, so Fields(0) is the contact and Fields(1) the title.
            Dim Fields As TextBox() = Details.Controls.Find("PanelDetail", True).Single.Controls.OfType(Of Act.UI.PickList.NuPicklistControl).Select(Function(f) f.TextBox).ToArray
            Assert.Equal({"Priya Patel", "Director"}, Fields.Select(Function(t) t.Text))
            Assert.False(Details.Controls.Find("Tabs", True).Cast(Of TabControl).Single.TabPages.ContainsKey("activitiesTab"))

            Fields(1).Text = "Managing Director"
            ' The Save header button's handler is called directly, with the Save control as
            ' sender, just as a click on it would call it.
            DetailsPanel.HeaderButtons("Save").Invoke(DetailsPanel.Controls.Find("Save", True).Single, EventArgs.Empty)
            ' Reading the contact back from ACT! by its ID checks that the new title reached the
            ' database, not only the text box.
            Dim Priya As Act.Framework.Contacts.Contact = ACTGlobals.ACTApp.Contacts.GetContactsByID(Nothing, New Guid("10000000-0000-0000-0000-000000000003")).Single
            Assert.Equal("Managing Director", Priya("Title", FieldNameType.Display))
        End Using
    End Sub

    <Fact>
    Public Sub GoToActionsSwitchACTToTheRecordsOfTheChosenRows()
        Using Run As New ActProgramRun
            Run.Start("Admin", "admin")
            Run.OpenDashboard()
            Dim Component As ActivityInfo = Nothing
            Dim Rows As Activity() = Activities(Component)

            ' "Renewal terms" is Laura Chen's, of Northwind Traders; "Integration review" James Owens's, of Summit Software.
            RightClick(Component, "Go To Contact", Rows(1))
            Assert.Equal("Act.UI.IContactDetailView", Run.App.CurrentViewName)
            Assert.Equal("Laura Chen", Run.Field("TBL_CONTACT.FULLNAME"))

            ' With both rows passed, the two contacts open in ACT!'s list view instead of the
            ' detail view; their order there is not fixed, so the names are sorted before they are
            ' compared.
            RightClick(Component, "Go To Contact", Rows)
            Assert.Equal("Act.UI.IContactListView", Run.App.CurrentViewName)
            Dim List As DataGridView = CType(Run.App.CurrentView, Control).Controls.OfType(Of DataGridView).Single
            Assert.Equal({"James Owens", "Laura Chen"}, List.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("TBL_CONTACT.FULLNAME").Value)).OrderBy(Function(s) s))

            ' Rows(0) is "Integration review", James Owens's activity, so his company, Summit
            ' Software, is the one shown.
            RightClick(Component, "Go To Company", Rows(0))
            Assert.Equal("Act.UI.ICompanyDetailView", Run.App.CurrentViewName)
            Assert.Equal("Summit Software", Run.Field("TBL_COMPANY.NAME"))

            Dim Opportunities As New OpportunityInfo With {.UserNames = {"Maria Lopez"}, .Process = "Standard Sales", .ShowOpen = True, .ShowWon = True, .ShowLost = True, .DateFrom = "20-Year Span"}
            Dim Opportunity As Act.Framework.Opportunities.Opportunity = Opportunities.Components.Cast(Of Act.Framework.Opportunities.Opportunity).First
            ' Assert.Same checks that ACT!'s current opportunity is this very object, not just an
            ' equal copy.
            Opportunities.DoubleClickAction(Opportunity)
            Assert.Equal("Act.UI.IOpportunityDetailView", Run.App.CurrentViewName)
            Assert.Same(Opportunity, Run.App.ApplicationState.CurrentOpportunity)
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickingAnActivityEditsItInACTsActivityDialogAndClearingClearsIt()
        Using Run As New ActProgramRun
            Run.Start("Admin", "admin")
            ' This test never opens the dashboard, so the edition that OpenDashboard would set is
            ' set here directly.
            DemoDashboard.SetEdition("Manager")
            Dim Component As ActivityInfo = Nothing
            Dim Renewal As Activity = Activities(Component)(1)
            ' The driver's callback sees every form that opens; it acts only on the Edit Activity
            ' dialog, and setting DialogResult to OK closes that modal dialog, which lets
            ' DoubleClickAction return.
            Using d As New DialogDriver(Sub(f)
                                            If f.Text <> "Edit Activity" Then Return
                                            f.Controls.Find("txtRegarding", True).Single.Text = "Review the renewal terms"
                                            f.DialogResult = DialogResult.OK
                                        End Sub)
                Component.DoubleClickAction(Renewal)
            End Using
            Dim Regarding As Act.Framework.ComponentModel.DBFieldDescriptor = ACTGlobals.ACTApp.Activities.GetFieldDescriptor("Regarding")
            ' The activities are queried again: "Review the renewal terms" still sorts after
            ' "Integration review", so the edited activity stays at index 1.
            Assert.Equal({"Integration review", "Review the renewal terms"}, Activities(Component).Select(Function(a) CStr(Regarding.GetValue(a))))

            ' Clearing it in ACT! takes it out of the open activities.
            RightClick(Component, "Clear Activity", Activities(Component)(1))
            Assert.Equal({"Integration review"}, Activities(Component).Select(Function(a) CStr(Regarding.GetValue(a))))
        End Using
    End Sub

End Class
