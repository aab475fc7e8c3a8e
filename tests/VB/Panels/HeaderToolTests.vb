Imports WelvoVia
Imports WelvoVia.ACTPanels

''' <summary>
''' The tools in an ACT Panel's header (quick date range, users, group) change the component's
''' filter and refresh the panel with the records the new filter selects.
''' </summary>
Public Class HeaderToolTests
    Implements IClassFixture(Of DemoDashboard)

    ''' <summary>
    ''' Only requests the shared fixture; each test builds its own notes panel.
    ''' </summary>
    Public Sub New(ByVal Demo As DemoDashboard)
    End Sub

    ''' <summary>Maria's and Sam's notes in a list, shown from today on (none yet).</summary>
    Private Shared Function NotesPanel(ByRef Notes As NoteInfo, ByRef List As ACTUltraListControl) As BasePanel
        ' Notes and List are ByRef so the test can change the filter and read the grid afterwards.
        ' This date range selects no notes (asserted at the start of the first test), so any rows
        ' listed after a header tool runs come from the tool's change.
        Notes = New NoteInfo With {.UserNames = {"Maria Lopez", "Sam Carter"}, .DateFrom = "Today", .DateTo = "Next 30 Days"}
        List = New ACTUltraListControl
        Return DemoDashboard.Show(Notes, List)
    End Function

    Private Shared Function Regardings(ByVal List As ACTUltraListControl) As String
        ' Sorted and joined by "|"; an empty list gives "".
        Return String.Join("|", DemoDashboard.Column(List, "Regarding").OrderBy(Function(s) s))
    End Function

    ''' <summary>Clicks the header button as the user does: its handler runs with the button as sender.</summary>
    Private Shared Sub Click(ByVal Panel As BasePanel, ByVal Name As String)
        ' Find searches nested controls too, and Single requires exactly one control of that name
        ' in the panel.
        Dim Button As Control = Panel.Controls.Find(Name, True).Single
        ' The stored handler is called with the found control as sender, the same arguments a real
        ' click passes.
        Panel.HeaderButtons(Name).Invoke(Button, EventArgs.Empty)
    End Sub

    Private Shared Sub PressButton(ByVal f As Form, ByVal Name As String)
        CType(f.Controls.Find(Name, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub TheQuickDateRangeSetsTheDatesAndRefreshes()
        Dim Notes As NoteInfo = Nothing, List As ACTUltraListControl = Nothing
        Dim Panel As BasePanel = NotesPanel(Notes, List)
        Assert.Equal("", Regardings(List))
        Using d As New DialogDriver(Sub(f)
                                        If TypeOf f Is QuickDate Then
                                            PressButton(f, "btnLast30Days")
                                            f.Close()
                                        End If
                                    End Sub)
            Click(Panel, "QuickDate")
            ' The wait needs both parts: checking Refreshing alone could pass before the refresh
            ' set off by the date change begins.
            Assert.True(DialogDriver.WaitFor(Function() Notes.DateFrom(False) = "Last 30 Days" AndAlso Not Panel.Refreshing))
        End Using
        ' DateTo went from "Next 30 Days" to "Today", so the quick range replaces both ends, not
        ' only DateFrom.
        Assert.Equal("Today", Notes.DateTo(False))
        Assert.Equal("Interested in the seafood range|New office opens next quarter|Prefers calls in the morning", Regardings(List))
    End Sub

    <Fact>
    Public Sub TheQuickDatePopupClosesOnAClickOnAnotherControlNotWhenTheMouseMovesOverIt()
        Dim Notes As NoteInfo = Nothing, List As ACTUltraListControl = Nothing
        Dim Panel As BasePanel = NotesPanel(Notes, List)
        Click(Panel, "QuickDate")
        ' With no driver active, the popup stays open and is found among the open forms.
        Dim Popup As QuickDate = Application.OpenForms.OfType(Of QuickDate).Single
        ' The messages the program's message loop hands the popup: the mouse moving, then the left
        ' button going down, over the panel's list.
        Application.DoEvents()
        Popup.PreFilterMessage(Message.Create(List.Handle, 512, IntPtr.Zero, IntPtr.Zero))
        Assert.True(Popup.Visible)
        Popup.PreFilterMessage(Message.Create(List.Handle, 513, IntPtr.Zero, IntPtr.Zero))
        ' After the button-down message the popup is not merely hidden but disposed.
        Assert.True(Popup.IsDisposed)
    End Sub

    <Fact>
    Public Sub TheUserChoiceSetsWhoseRecordsAreShown()
        Dim Notes As NoteInfo = Nothing, List As ACTUltraListControl = Nothing
        Dim Panel As BasePanel = NotesPanel(Notes, List)
        ' Widened so the list has rows; this assignment does not refresh the panel, only the
        ' dialog's OK does.
        Notes.DateFrom = "Last 30 Days"
        Dim Offered As String() = Nothing
        Using d As New DialogDriver(Sub(f)
                                        If TypeOf f Is UserPreferences Then
                                            Dim Chosen As ListView = CType(f.Controls.Find("lstSelectedUsers", True)(0), ListView)
                                            ' Captured before any removal, so it records the users
                                            ' the dialog opened with.
                                            Offered = Chosen.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                                            For Each Item As ListViewItem In Chosen.Items
                                                Item.Selected = Item.Text = "Maria Lopez"
                                            Next
                                            ' Remove acts on the selected items, so only the one
                                            ' user selected in the loop above leaves the list.
                                            PressButton(f, "btnRemoveUser")
                                            PressButton(f, "btnOk")
                                        End If
                                    End Sub)
            Click(Panel, "SelectUser")
            Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
        End Using
        Assert.Equal({"Maria Lopez", "Sam Carter"}, Offered)
        Assert.Equal({"Sam Carter"}, Notes.UserNames)
        ' Of the three notes in the last 30 days, only one belongs to the remaining user.
        Assert.Equal("Interested in the seafood range", Regardings(List))
    End Sub

    <Fact>
    Public Sub TheGroupChoiceShowsTheRecordsOfTheGroupsContacts()
        Dim Notes As NoteInfo = Nothing, List As ACTUltraListControl = Nothing
        Dim Panel As BasePanel = NotesPanel(Notes, List)
        Notes.DateFrom = "Last 30 Days"
        Using d As New DialogDriver(Sub(f)
                                        If TypeOf f Is SelectGroup Then
                                            Dim Groups As ListBox = CType(f.Controls.Find("lstGroups", True)(0), ListBox)
                                            ' FindIndex gives -1 for a name not in the list, which
                                            ' would leave no group selected.
                                            Groups.SelectedIndex = Groups.Items.Cast(Of Object).ToList.FindIndex(Function(g) g.ToString = "Key Accounts")
                                            PressButton(f, "btnOK")
                                        End If
                                    End Sub)
            Click(Panel, "SelectGroup")
            Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
        End Using
        ' The group is stored by ID, not by the name shown in the dialog.
        Assert.Equal("30000000-0000-0000-0000-000000000001", Notes.GroupID)
        ' The user filter still applies, so only one note of the chosen group's contacts is
        ' listed.
        Assert.Equal("Prefers calls in the morning", Regardings(List))
    End Sub

End Class
