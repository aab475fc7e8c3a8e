Imports System.IO
Imports System.Reflection
Imports Act.Framework.Activities
Imports Act.Framework.Histories
Imports Act.Framework.Opportunities
Imports Infragistics.Win.UltraWinGrid
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' The right-click actions of the ACT! components, run from the list of a panel on a
''' dashboard on the rows the user selected, change the demo records as their names say (read back
''' through ACT!), the mass update dialog only on the selected records.
''' </summary>
Public Class ActionTests
    Implements IClassFixture(Of DemoDashboard)

    ''' <summary>
    ''' The three user display names that most components here are given as their user filter, so
    ''' rows of every demo user are listed.
    ''' </summary>
    Private Shared ReadOnly Everyone As String() = {"Admin User", "Maria Lopez", "Sam Carter"}

    ''' <summary>
    ''' Taking the fixture as a parameter makes xUnit build one shared DemoDashboard before the
    ''' first test of this class and keep it for all of them; the constructor needs nothing else
    ''' from it.
    ''' </summary>
    Public Sub New(ByVal Demo As DemoDashboard)
    End Sub

    ''' <summary>The component in the style, in the panel of a dashboard in its window, refreshed.</summary>
    Public Shared Function OnDashboard(ByVal Component As IDataComponent, ByVal Style As BaseDisplayStyle) As BasePanel
        ' The host form gives the dashboard a real size, so the grid can lay out its cells and the
        ' list can show rows.
        Dim Host As New Form With {.Width = 1000, .Height = 600}
        Dim Dash As New Dashboard With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Dash)
        ' The dashboard starts empty: the settings file (and the last dashboard it names) is set aside meanwhile.
        Dim Settings As String = If(File.Exists(WelvoVia.Globals.GlobalSettingsPath), File.ReadAllText(WelvoVia.Globals.GlobalSettingsPath), Nothing)
        ' Deleting the settings file means the dashboard names no last dashboard and opens empty,
        ' so cell (0, 0) is free for the panel built below.
        File.Delete(WelvoVia.Globals.GlobalSettingsPath)
        Try
            ' If showing the host opens the activation form, this driver cancels it when its timer
            ' fires during that form's message loop. The driver is disposed once Show returns, so
            ' it answers no later window.
            Using d As New DialogDriver(Sub(f) If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel)
                Host.Show()
            End Using
        Finally
            ' The settings text is written back only if a file existed before; otherwise the
            ' deletion stands.
            If Settings IsNot Nothing Then File.WriteAllText(WelvoVia.Globals.GlobalSettingsPath, Settings)
        End Try
        ' The activation form was cancelled, so the edition comes from the fixture's call instead.
        ' It is set before the panel is built.
        DemoDashboard.SetEdition("Manager")
        Dim Cells As DashboardGrid = Dash.Controls.OfType(Of DashboardGrid).Single
        ' An empty dashboard has no cells; one strip is added so that CellPanel(0, 0) exists.
        Cells.AddStrip()
        ' The component's PanelType is mapped to a panel type by the plugin controller, and the
        ' factory builds that panel.
        Dim Panel As BasePanel = PanelFactory.CreateNewPanel(WelvoVia.Globals.PluginController.GetPanelType(Component.PanelType))
        Panel.Component = Component
        Panel.DisplayStyle = Style
        Cells.CellPanel(0, 0) = Panel
        ' The refresh runs apart from this call; WaitFor pumps messages until Refreshing turns
        ' false, so the list holds its rows on return. The assertion fails after WaitFor's default
        ' 30 seconds.
        Panel.BeginRefreshData(True)
        Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
        Return Panel
    End Function

    ''' <summary>
    ''' Returns the display style rather than the panel, because RightClick works on the list
    ''' control and finds the panel by walking up its parents.
    ''' </summary>
    Private Shared Function List(ByVal Component As IDataComponent) As ACTUltraListControl
        Dim Style As New ACTUltraListControl
        OnDashboard(Component, Style)
        Return Style
    End Function

    ''' <summary>
    ''' Selects the rows whose cell in the column holds one of the texts, right-clicks the list and,
    ''' unless Action is Nothing, picks the action from its menu; returns the actions offered. The
    ''' panel refreshes after the action as it does for the user.
    ''' </summary>
    Public Shared Function RightClick(ByVal Style As UltraList, ByVal Caption As String, ByVal Action As String, ByVal ParamArray Texts() As String) As String()
        ' The rows are selected on the DataGridView inside the UltraGrid. Grid row r is taken to
        ' be view row r.Index.
        Dim Grid As UltraGrid = Style.Controls.OfType(Of UltraGrid).Single
        Dim View As DataGridView = Grid.Controls.OfType(Of DataGridView).Single
        ' The column is matched by exact header caption; First throws if no column has that
        ' caption.
        Dim Col As UltraGridColumn = Grid.DisplayLayout.Bands(0).Columns.Cast(Of UltraGridColumn).First(Function(c) c.Header.Caption = Caption)
        View.ClearSelection()
        For Each r As UltraGridRow In Grid.Rows
            ' A row is selected when its cell text equals any of the texts exactly. Duplicate
            ' texts select every matching row, and a text that matches nothing selects nothing.
            If Texts.Contains(r.Cells(Col).Text) Then View.Rows(r.Index).Selected = True
        Next
        ' OnMouseClick is protected, so it is called by reflection. A right-button click at (5, 5)
        ' raises the view's MouseClick, which makes the list fill its context menu for the current
        ' selection.
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(View, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        ' The menu is read from UltraList's non-public ContextMenu1 property. Its item texts are
        ' taken before it is closed, so no popup stays open while the action runs.
        Dim Menu As ContextMenuStrip = CType(GetType(UltraList).GetProperty("ContextMenu1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Style), ContextMenuStrip)
        Dim Offered As String() = Menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray
        Menu.Close()
        If Action IsNot Nothing Then
            Dim Panel As Control = Style
            ' Style must sit inside a BasePanel. That panel is needed because its Refreshing flag,
            ' not the list's, shows when the refresh after the action has finished.
            Do Until TypeOf Panel Is BasePanel
                Panel = Panel.Parent
            Loop
            ' The action runs on this thread. Any dialog or message box it opens must be answered
            ' by a DialogDriver the caller has already started, or the test blocks.
            Menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = Action).PerformClick()
            Assert.True(DialogDriver.WaitFor(Function() Not CType(Panel, BasePanel).Refreshing))
        End If
        Return Offered
    End Function

    ''' <summary>
    ''' Searches all nested controls and takes the first match; no match throws, and a control of
    ''' another type fails the cast.
    ''' </summary>
    Public Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Answers the mass update dialog: picks the field (by display name, unless the action chose it), sets the rest, presses OK.</summary>
    Private Shared Function Fields(ByVal Field As String, ByVal SetUp As Action(Of Form)) As Action(Of Form)
        ' The driver passes every new form, but only the mass update dialog is answered here; any
        ' other form is left as it is.
        Return Sub(f)
                   If Not TypeOf f Is UpdateFields Then Exit Sub
                   Dim l As ListBox = Find(Of ListBox)(f, "lstFields")
                   ' With Field Nothing, the list keeps whatever field the action preselected.
                   ' Otherwise the field is matched by display name, and First throws if it is
                   ' missing.
                   If Field IsNot Nothing Then l.SelectedItem = l.Items.Cast(Of Act.Framework.ComponentModel.DBFieldDescriptor).First(Function(d) d.DisplayName = Field)
                   SetUp(f)
                   ' OK is pressed after SetUp, so the dialog's own checks run on the values SetUp
                   ' entered.
                   Find(Of Button)(f, "btnOK").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Sets a relative change counted in days; for example, an amount of "3" moves a date three
    ''' days later.
    ''' </summary>
    Private Shared Sub Relative(ByVal f As Form, ByVal Amount As String)
        Find(Of RadioButton)(f, "optRelative").Checked = True
        Find(Of RadioButton)(f, "optDay").Checked = True
        Find(Of TextBox)(f, "txtAmount").Text = Amount
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when no item matches, and that index clears the selection. Any
    ''' control other than a ComboBox or ListBox fails the cast.
    ''' </summary>
    Private Shared Sub Choose(ByVal f As Form, ByVal Name As String, ByVal Item As String)
        Dim c As ListControl = Find(Of ListControl)(f, Name)
        If TypeOf c Is ComboBox Then
            CType(c, ComboBox).SelectedIndex = CType(c, ComboBox).FindStringExact(Item)
        Else
            CType(c, ListBox).SelectedIndex = CType(c, ListBox).FindStringExact(Item)
        End If
    End Sub

    ''' <summary>
    ''' Looks only at activities from one year before today to one year after. It matches by the
    ''' Regarding field descriptor and returns Nothing when none matches, which the delete test
    ''' checks.
    ''' </summary>
    Private Shared Function Activity(ByVal Regarding As String) As Activity
        Dim Field As Act.Framework.ComponentModel.DBFieldDescriptor = ACTGlobals.ACTApp.Activities.GetFieldDescriptor("Regarding")
        Return ACTGlobals.ACTApp.Activities.GetActivityList(Nothing, Nothing, Today.AddYears(-1), Today.AddYears(1)).FirstOrDefault(Function(a) CStr(Field.GetValue(a)) = Regarding)
    End Function

    Private Shared Function Regardings() As String()
        ' Every history's Regarding, sorted, so comparisons do not depend on the order the
        ' database returns them in.
        Return ACTGlobals.ACTApp.Histories.GetHistories(Nothing, Nothing, Act.Framework.ComponentModel.AggregationType.None, Nothing, False).Cast(Of History).Select(Function(h) h.Regarding).OrderBy(Function(s) s).ToArray
    End Function

    Private Shared Function Opportunity(ByVal Name As String) As Opportunity
        Dim Field As Act.Framework.ComponentModel.DBFieldDescriptor = ACTGlobals.ACTApp.Opportunities.GetFieldDescriptor("Name")
        ' Matches by the Name field descriptor; First throws if no opportunity has that name.
        Return ACTGlobals.ACTApp.Opportunities.GetOpportunities(Nothing).Cast(Of Opportunity).First(Function(o) CStr(Field.GetValue(o)) = Name)
    End Function

    Private Shared Function AllOpportunities() As OpportunityInfo
        ' All three users, every status, within the last 60 days, so each demo opportunity the
        ' tests act on is listed.
        Return New OpportunityInfo With {.UserNames = Everyone, .Process = "Standard Sales", .ShowOpen = True, .ShowWon = True, .ShowLost = True, .DateFrom = "Last 60 Days"}
    End Function

    ''' <summary>
    ''' One case per component. Caption names the column whose cell text picks the row, and that
    ''' column is also read back after the delete.
    ''' </summary>
    <Theory>
    <InlineData("Note", "Regarding", "Delete Note", "Interested in the seafood range")>
    <InlineData("History", "Regarding", "Delete History", "Send price list")>
    <InlineData("Opportunity", "Contact", "Delete Opportunity", "Emma Schultz")>
    <InlineData("Company", "Company", "Delete Company", "Blue Harbor Foods")>
    <InlineData("Custom Sub Entity", "Subject (Service Call)", "Delete Service Call", "Cold room alarm")>
    Public Sub ADeleteActionRemovesTheChosenRecordsOnceConfirmed(ByVal Name As String, ByVal Caption As String, ByVal Action As String, ByVal Row As String)
        Dim Component As IDataComponent
        Select Case Name
            Case "Note" : Component = New NoteInfo With {.UserNames = Everyone}
            Case "History" : Component = New HistoryInfo With {.UserNames = Everyone, .Types = {"Call Completed", "Meeting Held", "To-do Done", "E-mail Sent"}, .DateFrom = "Last 90 Days"}
            Case "Opportunity" : Component = AllOpportunities()
            Case "Company" : Component = New CompanyInfo
            Case Else : Component = New CustomSubEntityInfo With {.SubEntityName = "Service Call", .UserNames = Everyone}
        End Select
        Dim Style As ACTUltraListControl = List(Component)
        ' The column texts before the action, kept to compare with the texts after the refresh.
        Dim Before As String() = DemoDashboard.Column(Style, Caption)
        Assert.Contains(Row, Before)
        ' Yes confirms the delete prompt. A single recorded message shows one confirmation covers
        ' the whole selection.
        Using Answer As New DialogDriver With {.Answer = DialogResult.Yes}
            RightClick(Style, Caption, Action, Row)
            Assert.Single(Answer.Messages)
        End Using
        ' Removes every entry equal to Row, duplicates included. Both sides are sorted, so only
        ' the set of remaining texts matters, not the list's order.
        Assert.Equal(Before.Where(Function(s) s <> Row).OrderBy(Function(s) s), DemoDashboard.Column(Style, Caption).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub RescheduleMovesOnlyTheChosenActivityAndKeepsItsLength()
        ' The renewal activity is not selected; it is kept to prove it does not move.
        Dim Demo As Activity = Activity("Product demo"), Renewal As Activity = Activity("Renewal terms")
        Dim Style As ACTUltraListControl = List(New ActivityInfo With {.UserNames = Everyone})
        Dim Chosen As String = Nothing
        ' With no field passed, Chosen records the field the Reschedule action preselected, and
        ' Relative then moves it three days.
        Using d As New DialogDriver(Fields(Nothing, Sub(f)
                                                        Chosen = CType(Find(Of ListBox)(f, "lstFields").SelectedItem, Act.Framework.ComponentModel.DBFieldDescriptor).DisplayName
                                                        Relative(f, "3")
                                                    End Sub))
            ' The row is picked by its Details text, while the activity is read back by its
            ' Regarding.
            RightClick(Style, "Details", "Reschedule Activity", "Show the reporting module")
        End Using
        Assert.Equal("Date", Chosen)
        Dim Moved As Activity = Activity("Product demo")
        ' Worked example: a start of day D at 10:00 becomes day D+3 at 10:00. The next line checks
        ' that the two-hour length is kept.
        Assert.Equal(Demo.StartTime.AddDays(3), Moved.StartTime)
        Assert.Equal(TimeSpan.FromHours(2), Moved.EndTime - Moved.StartTime)
        Assert.Equal(Renewal.StartTime, Activity("Renewal terms").StartTime)
    End Sub

    <Fact>
    Public Sub AnEmptyAmountShowsItsMessageAndKeepsTheDialogOpen()
        ' The start time before the action, to show that a failed OK changes nothing.
        Dim Start As Date = Activity("Integration review").StartTime
        Dim Style As ACTUltraListControl = List(New ActivityInfo With {.UserNames = Everyone})
        Dim StillOpen As Boolean, Closed As Boolean, Messages As String() = Nothing
        Using d As New DialogDriver(Sub(f)
                                        If Not TypeOf f Is UpdateFields Then Exit Sub
                                        AddHandler f.FormClosed, Sub() Closed = True
                                        Relative(f, "")
                                        ' The message box opens inside this handler: a driver of its own answers it.
                                        Using Inner As New DialogDriver
                                            Find(Of Button)(f, "btnOK").PerformClick()
                                            Messages = Inner.Messages.ToArray
                                        End Using
                                        ' Read after the message box is closed: if OK had closed
                                        ' the dialog, FormClosed would already have set Closed.
                                        ' Cancel then closes the dialog so the action can end.
                                        StillOpen = Not Closed
                                        Find(Of Button)(f, "btnCancel").PerformClick()
                                    End Sub)
            RightClick(Style, "Details", "Reschedule Activity", "Review the API integration plan")
        End Using
        Assert.Equal({"There is an invalid value in the Amount field."}, Messages)
        Assert.True(StillOpen)
        Assert.Equal(Start, Activity("Integration review").StartTime)
    End Sub

    <Fact>
    Public Sub AFixedDateReplacesTheDayAndKeepsTheTimeOfDay()
        Dim Before As Activity = Activity("Integration review")
        ' Worked example: a start of 14:30 becomes the date 40 days from today at 14:30, with the
        ' end moved by the same amount.
        Dim Day As Date = Today.AddDays(40)
        Dim Style As ACTUltraListControl = List(New ActivityInfo With {.UserNames = Everyone})
        Using d As New DialogDriver(Fields("Date", Sub(f)
                                                       Find(Of RadioButton)(f, "optFixedDate").Checked = True
                                                       Find(Of MonthCalendar)(f, "Calendar").SetDate(Day)
                                                   End Sub))
            RightClick(Style, "Details", "Update Fields", "Review the API integration plan")
        End Using
        Dim After As Activity = Activity("Integration review")
        Assert.Equal(Day + Before.StartTime.TimeOfDay, After.StartTime)
        Assert.Equal(Before.EndTime - Before.StartTime, After.EndTime - After.StartTime)
    End Sub

    <Fact>
    Public Sub ThePriorityIsChosenFromTheActivityPriorities()
        Dim Style As ACTUltraListControl = List(New ActivityInfo With {.UserNames = Everyone})
        Dim Offered As String() = Nothing
        Using d As New DialogDriver(Fields("Priority", Sub(f)
                                                           ' The priorities are read from the combo before one
                                                           ' is chosen, so the order the dialog offers them in
                                                           ' is checked too.
                                                           Offered = Find(Of ComboBox)(f, "txtCharText").Items.Cast(Of ActivityPriority).Select(Function(p) p.Name).ToArray
                                                           Choose(f, "txtCharText", "Low")
                                                       End Sub))
            ' The row is picked by its Details text; the priority is read back from the activity
            ' with Regarding "Renewal terms".
            RightClick(Style, "Details", "Update Fields", "Two-year renewal with a store discount")
        End Using
        Assert.Equal({"Low", "Medium", "High"}, Offered)
        Assert.Equal("Low", Activity("Renewal terms").Priority.Name)
    End Sub

    <Fact>
    Public Sub TextIsAddedToAndRemovedFromTheSelectedRecordsOnly()
        ' One history list serves all three updates, and each RightClick waits for the refresh
        ' before the next update selects rows.
        Dim Style As ACTUltraListControl = List(New HistoryInfo With {.UserNames = Everyone, .Types = {"Call Completed", "Meeting Held", "E-mail Sent"}, .DateFrom = "Last 90 Days"})
        ' Update Fields on the Regarding of the rows: the option chosen and the text typed.
        Dim Update = Sub(Choice As String, Text As String, Rows As String())
                         Using d As New DialogDriver(Fields("Regarding", Sub(f)
                                                                             Find(Of RadioButton)(f, Choice).Checked = True
                                                                             Find(Of ComboBox)(f, "txtCharText").Text = Text
                                                                         End Sub))
                             RightClick(Style, "Regarding", "Update Fields", Rows)
                         End Using
                     End Sub
        ' Worked example: "Delivery schedule" becomes "Delivery schedule (sent)", while the
        ' unselected "Quarterly review" stays as it is.
        Update("optCharAdd", " (sent)", {"Delivery schedule", "Licence quote"})
        Assert.Equal({"Delivery schedule (sent)", "Licence quote (sent)", "Quarterly review"}, Regardings.Where(Function(r) r <> "Send price list"))
        ' The suffix is removed only from the selected row; the other row that has it keeps it.
        Update("optCharRemove", " (sent)", {"Licence quote (sent)"})
        Assert.Equal({"Delivery schedule (sent)", "Licence quote", "Quarterly review"}, Regardings.Where(Function(r) r <> "Send price list"))
        ' Remove with no text typed removes nothing.
        Update("optCharRemove", "", {"Delivery schedule (sent)"})
        ' The history named "Send price list" is left out of every comparison, so only the three
        ' rows these updates select or skip are checked.
        Assert.Equal({"Delivery schedule (sent)", "Licence quote", "Quarterly review"}, Regardings.Where(Function(r) r <> "Send price list"))
    End Sub

    ''' <summary>Record manager, stage and status: from an opportunity list, an opportunity query and a product list.</summary>
    <Theory>
    <InlineData("Opportunity", "Contact", "Laura Chen", "Update Record Manager", "Sam Carter", "Northwind store rollout")>
    <InlineData("Opportunity Query", "Contact", "Laura Chen", "Update Stage", "Standard Sales - Close", "Northwind store rollout")>
    <InlineData("Product", "Contact", "Priya Patel", "Update Status", "Lost", "Summit licences")>
    Public Sub TheOpportunityUpdatesChangeTheChosenOpportunity(ByVal Name As String, ByVal Caption As String, ByVal Row As String, ByVal Action As String, ByVal Value As String, ByVal Opp As String)
        ' Caption is "Contact" in every case, so the row is picked by the contact's name, while
        ' Opp names the opportunity that is read back.
        Dim Component As IDataComponent
        Select Case Name
            Case "Opportunity" : Component = AllOpportunities()
            Case "Product" : Component = New ProductInfo With {.UserNames = Everyone, .Process = "Standard Sales", .ShowOpen = True, .ShowWon = True, .ShowLost = True, .DateFrom = "Last 60 Days"}
            ' A saved opportunity query whose single condition keeps opportunities whose name
            ' contains the given text.
            Case Else : Component = ComponentTests.Saved(New OpportunityQueryInfo, "OpportunityQuery", ComponentTests.Line("OPPORTUNITY", "Opportunity Name", Act.Framework.Lookups.OperatorEnum.Contains, "Northwind"))
        End Select
        Dim Style As ACTUltraListControl = List(Component)
        ' The record manager is picked from the user list; a stage or status is picked from the
        ' text combo. The action presets the field.
        Using d As New DialogDriver(Fields(Nothing, Sub(f) Choose(f, If(Action = "Update Record Manager", "lstUsers", "txtCharText"), Value)))
            RightClick(Style, Caption, Action, Row)
        End Using
        Dim Changed As Opportunity = Opportunity(Opp)
        Select Case Action
            Case "Update Record Manager" : Assert.Equal(Value, Changed.ManagerName)
            ' The stage is compared as "process - stage", the same form as the value chosen in the
            ' combo.
            Case "Update Stage" : Assert.Equal(Value, Changed.Stage.Process.Name & " - " & Changed.Stage.Name)
            Case Else : Assert.Equal(OpportunityStatus.Lost, Changed.Status)
        End Select
    End Sub

    <Fact>
    Public Sub EmailHistoryWritesTheHistoriesIntoAnOutlookMail()
        ' A new folder named by a GUID written as 32 hex digits, so no earlier run's files can be
        ' found there.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "actmail-" & Guid.NewGuid.ToString("N"))
        ' The mail is written into this folder, where the test reads it back. Finally clears the
        ' variable and deletes the folder even when an assertion fails.
        Environment.SetEnvironmentVariable("OUTLOOK_MAIL_DIR", Folder)
        Try
            Dim Quote As History = ACTGlobals.ACTApp.Histories.GetHistories(Nothing, Nothing, Act.Framework.ComponentModel.AggregationType.None, Nothing, False).Cast(Of History).First(Function(h) h.Details = "Quote for 50 seats")
            Dim Style As ACTUltraListControl = List(New HistoryInfo With {.UserNames = Everyone, .Types = {"E-mail Sent"}, .DateFrom = "Last 90 Days"})
            ' Only e-mail histories are listed; the row is picked by its Record Manager text.
            RightClick(Style, "Record Manager", "Email History", "Maria Lopez")
            ' Single requires exactly one mail file to be written.
            Dim Mail As String = File.ReadAllText(Directory.GetFiles(Folder).Single)
            Assert.Contains("Subject: ACT! Dashboard History", Mail)
            ' Each history goes into the mail as its formatted start date, " - ", and its
            ' Regarding, then its details on the next line.
            Assert.Contains(WelvoVia.Globals.GetFormattedDateString(Quote.StartTime) & " - " & Quote.Regarding & vbCrLf & "Quote for 50 seats", Mail)
        Finally
            Environment.SetEnvironmentVariable("OUTLOOK_MAIL_DIR", Nothing)
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        End Try
    End Sub

    ''' <summary>Without ACT!'s window (the dashboard alone) the actions that drive it are not offered and a double-click does nothing.</summary>
    <Theory>
    <InlineData("Activity", "Details", "Reschedule Activity|Update Fields")>
    <InlineData("Opportunity", "Contact", "Update Record Manager|Update Stage|Update Status|Delete Opportunity|Update Fields")>
    <InlineData("Custom Sub Entity", "Subject (Service Call)", "Delete Service Call")>
    <InlineData("User", "User Name", "")>
    Public Sub WithoutACTsWindowOnlyTheActionsOnTheDatabaseAreOffered(ByVal Name As String, ByVal Caption As String, ByVal Offered As String)
        Dim Component As IDataComponent
        Select Case Name
            Case "Activity" : Component = New ActivityInfo With {.UserNames = Everyone}
            Case "Opportunity" : Component = AllOpportunities()
            Case "Custom Sub Entity" : Component = New CustomSubEntityInfo With {.SubEntityName = "Service Call", .UserNames = Everyone}
            Case Else : Component = New UserInfo
        End Select
        Dim Style As ACTUltraListControl = List(Component)
        ' With no action, RightClick only opens and closes the menu and returns its texts. Joined
        ' with "|", a menu with no items gives "", as in the User case.
        Dim First As String = DemoDashboard.Column(Style, Caption).First
        Assert.Equal(Offered, String.Join("|", RightClick(Style, Caption, Nothing, First)))
        Dim View As DataGridView = Style.Controls.OfType(Of UltraGrid).Single.Controls.OfType(Of DataGridView).Single
        ' Nothing is asserted after the double-click; the test only requires that it completes
        ' without an exception.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(View, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Inside ACT! (its window stands in): the actions that need it.</summary>
    <Fact>
    Public Sub InsideACTActivitiesAreDeletedFollowUpsScheduledAndDeleteRightsChanged()
        ' The actions that need ACT!'s UI find this application object. Finally sets it back to
        ' Nothing so later tests run without it.
        ACTGlobals.SetACTUI(New Act.UI.ActApplication)
        Try
            ' A status of "Both" lists cleared activities too, which the delete below acts on.
            Dim Activities As ACTUltraListControl = List(New ActivityInfo With {.UserNames = Everyone, .Status = "Both"})
            Using Answer As New DialogDriver With {.Answer = DialogResult.Yes}
                ' Two cleared activities: each is uncleared, then deleted.
                RightClick(Activities, "Details", "Delete Activity", "Current price list as PDF", "Weekly deliveries from the harbor")
                ' One confirmation covers both selected activities.
                Assert.Single(Answer.Messages)
            End Using
            ' Both activities are read back by their Regarding; Nothing shows that each was
            ' deleted.
            Assert.Null(Activity("Send price list"))
            Assert.Null(Activity("Delivery schedule"))

            Dim Opportunities As ACTUltraListControl = List(AllOpportunities())
            ' The contact is fetched by its fixed ID, and the IDs of its activities are kept
            ' before the follow-up is made.
            Dim Priya As Act.Framework.Contacts.Contact = ACTGlobals.ACTApp.Contacts.GetContactsByID(Nothing, New Guid("10000000-0000-0000-0000-000000000003"))(0)
            Dim Before As Guid() = ACTGlobals.ACTApp.Activities.GetActivitiesForContact(Nothing, Nothing, Priya, FirstInstanceRestriction.NotSet).Select(Function(a) a.ID).ToArray
            RightClick(Opportunities, "Contact", "Create Follow Up", "Priya Patel")
            ' Single requires the follow-up to be the only activity whose ID was not there before.
            Dim FollowUp As Activity = ACTGlobals.ACTApp.Activities.GetActivitiesForContact(Nothing, Nothing, Priya, FirstInstanceRestriction.NotSet).Single(Function(a) Not Before.Contains(a.ID))
            Assert.Equal("Call", FollowUp.Type.Name)

            Dim Users As ACTUltraListControl = List(New UserInfo)
            ' Rows are matched by the text in the User Name column. Removing permission from two
            ' users and then adding it for one checks both directions.
            RightClick(Users, "User Name", "Remove Delete Permissions", "Admin", "Maria")
            RightClick(Users, "User Name", "Add Delete Permissions", "Sam")
            ' Users are read back by display name, each paired with its AllowDelete flag.
            Assert.Equal({"Admin User=False", "Maria Lopez=False", "Sam Carter=True"}, ACTGlobals.ACTApp.Users.Users.Select(Function(u) u.DisplayName & "=" & u.AllowDelete).ToArray)
        Finally
            ' Cleared here so the dashboard-only theory sees no ACT! window.
            ACTGlobals.SetACTUI(Nothing)
        End Try
    End Sub

End Class
