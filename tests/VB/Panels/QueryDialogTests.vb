Imports System.IO
Imports System.Reflection
Imports WelvoVia
Imports WelvoVia.ACTPanels

''' <summary>
''' The lookup dialog of the query components, opened from the panel's preferences button: the
''' lines built from ACT!'s entities, fields, operators and values, with parentheses and And/Or,
''' preview the records, and the panel lists them, also after the dashboard is saved and opened again.
''' </summary>
Public Class QueryDialogTests
    Implements IClassFixture(Of DemoDashboard)

    Public Sub New(ByVal Demo As DemoDashboard)
    End Sub

    ''' <summary>Clicks the panel's preferences button, as the user does.</summary>
    Private Shared Sub Preferences(ByVal Panel As BasePanel)
        ' OnClick is protected on Control, so reflection raises the picture box's Click as a mouse
        ' click would.
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Panel.Controls.Find("picPreferences", True)(0), New Object() {EventArgs.Empty})
    End Sub

    Private Shared Sub Choose(ByVal Box As ComboBox, ByVal Text As String)
        ' FindStringExact returns -1 for text not in the box, which clears the selection instead
        ' of failing.
        Box.SelectedIndex = Box.FindStringExact(Text)
    End Sub

    ''' <summary>Adds a line to the lookup as the user does: field, operator, value (typed or chosen), And/Or.</summary>
    Private Shared Sub AddLine(ByVal f As Form, ByVal Field As String, ByVal Op As String, ByVal Value As String, ByVal AndOr As String)
        Choose(ActionTests.Find(Of ComboBox)(f, "cboFields"), Field)
        Choose(ActionTests.Find(Of ComboBox)(f, "cboOperators"), Op)
        Dim Values As ComboBox = ActionTests.Find(Of ComboBox)(f, "cboValues")
        ' The value box is read after field and operator are chosen; if it offers items the value
        ' is picked from them (as "Last 30 Days" for Create Date), otherwise it is typed.
        If Values.Items.Count > 0 Then Choose(Values, Value) Else Values.Text = Value
        Choose(ActionTests.Find(Of ComboBox)(f, "cboAndOr"), AndOr)
        ActionTests.Find(Of Button)(f, "btnAdd").PerformClick()
    End Sub

    ''' <summary>Picks an item of the lines' context menu for the line at the index.</summary>
    Private Shared Sub LineMenu(ByVal f As Form, ByVal Index As Integer, ByVal Item As String)
        Dim Lines As ListView = ActionTests.Find(Of ListView)(f, "lstSelected")
        For Each i As ListViewItem In Lines.Items
            i.Selected = i.Index = Index
        Next
        ' The menu items are read from the form's private fields named "_" plus the item name; the
        ' chosen item acts on the line selected above.
        CType(f.GetType.GetField("_" & Item, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), MenuItem).PerformClick()
    End Sub

    Private Shared Function Texts(ByVal Items As ListView.ListViewItemCollection) As String()
        ' Empty sub-items are skipped, so a line without parentheses has no doubled spaces.
        Return Items.Cast(Of ListViewItem).Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).Where(Function(t) t <> ""))).ToArray
    End Function

    ''' <summary>The lines the panel's query dialog opens on; the dialog is then cancelled.</summary>
    Private Shared Function SavedLines(ByVal Panel As BasePanel) As String()
        Dim Lines As String() = Nothing
        Using d As New DialogDriver(Sub(f)
                                        If Not TypeOf f Is QueryDialog Then Exit Sub
                                        Lines = Texts(ActionTests.Find(Of ListView)(f, "lstSelected").Items)
                                        ' Setting DialogResult closes the modal dialog; Cancel
                                        ' keeps the component's saved lookup, as the last
                                        ' assertion of the invalid-query test relies on.
                                        f.DialogResult = DialogResult.Cancel
                                    End Sub)
            Preferences(Panel)
        End Using
        ' Stays Nothing if no query dialog opened.
        Return Lines
    End Function

    <Fact>
    Public Sub AQueryBuiltInTheDialogPreviewsAndListsTheSameRecordsAfterASaveAndReopen()
        ' The global settings file is captured so Finally can put it back, or delete it if it did
        ' not exist before.
        Dim Settings As String = If(File.Exists(WelvoVia.Globals.GlobalSettingsPath), File.ReadAllText(WelvoVia.Globals.GlobalSettingsPath), Nothing)
        Dim Saved As String = Path.Combine(Path.GetTempPath(), "actquery-" & Guid.NewGuid.ToString("N") & ".xml")
        Try
            Dim List As New ACTUltraListControl
            ' Here the panel must sit in a Dashboard, because the test later saves that dashboard
            ' and reopens it.
            Dim Panel As BasePanel = ActionTests.OnDashboard(New ContactQueryInfo, List)
            Dim Entity As String = Nothing, Preview As String() = Nothing, Found As String = Nothing
            ' (City = Boston Or City = Austin) And created in the last 30 days.
            Using d As New DialogDriver(Sub(f)
                                            If Not TypeOf f Is QueryDialog Then Exit Sub
                                            Entity = ActionTests.Find(Of ComboBox)(f, "cboComponents").Text
                                            AddLine(f, "City", "Equal To", "Boston", "And")
                                            AddLine(f, "City", "Equal To", "Austin", "Or")
                                            AddLine(f, "Create Date", "On Or After", "Last 30 Days", "And")
                                            ' A non-ASCII value, which must come back unchanged
                                            ' after the save and reopen.
                                            AddLine(f, "City", "Not Equal To", "Zürich", "And")
                                            LineMenu(f, 0, "mnuAddlp")
                                            ' Left parenthesis before the first line and right
                                            ' after the second give "(Boston Or Austin)".
                                            LineMenu(f, 1, "mnuAddrp")
                                            ActionTests.Find(Of Button)(f, "btnPreview").PerformClick()
                                            Preview = ActionTests.Find(Of ListView)(f, "lstPreview").Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(s) s).ToArray
                                            Found = ActionTests.Find(Of Label)(f, "lblRecordsFound").Text
                                            ActionTests.Find(Of Button)(f, "btnOK").PerformClick()
                                        End Sub)
                Preferences(Panel)
                Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
                ' No message box opened, so the dialog accepted the query.
                Assert.Empty(d.Messages)
            End Using
            Assert.Equal("Contact", Entity)
            Assert.Equal({"James Owens", "Priya Patel"}, Preview)
            Assert.Equal("Records Found: 2", Found)
            Assert.Equal(Preview, DemoDashboard.Column(List, "Contact").OrderBy(Function(s) s).ToArray)

            ' HostDashboard's parent must be a Dashboard, or the cast throws.
            CType(Panel.HostDashboard.Parent, Dashboard).SaveDashboard(Saved)
            Dim Again As New Dashboard With {.Dock = DockStyle.Fill}
            Dim Host As New Form With {.Width = 1000, .Height = 600}
            Host.Controls.Add(Again)
            ' Any Activate form shown while the host appears is cancelled, so opening goes on
            ' without user input.
            Using d As New DialogDriver(Sub(f) If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel)
                Host.Show()
                DemoDashboard.SetEdition("Manager")
                Again.OpenDashboard(Saved)
            End Using
            ' The panel of the single saved query sits at cell (0, 0) of the reopened grid.
            Dim Restored As BasePanel = Again.Controls.OfType(Of DashboardGrid).Single.CellPanel(0, 0)
            ' The reopened panel is refreshed explicitly before its list is read.
            Restored.BeginRefreshData(True)
            Assert.True(DialogDriver.WaitFor(Function() Not Restored.Refreshing))
            Assert.Equal(Preview, DemoDashboard.Column(Assert.IsType(Of ACTUltraListControl)(Restored.DisplayStyle), "Contact").OrderBy(Function(s) s).ToArray)

            ' Its preferences open on the same lines.
            Assert.Equal({"( Contact City EqualTo Boston Or", "Contact City EqualTo Austin ) And", "Contact Create Date OnOrAfter Last_30_Days And", "Contact City NotEqualTo Zürich None"}, SavedLines(Restored))
        Finally
            ' Runs even when an assertion fails, so later tests see the settings file as before.
            If Settings Is Nothing Then File.Delete(WelvoVia.Globals.GlobalSettingsPath) Else File.WriteAllText(WelvoVia.Globals.GlobalSettingsPath, Settings)
            File.Delete(Saved)
        End Try
    End Sub

    <Fact>
    Public Sub AnInvalidQueryShowsItsMessageAndTheDialogStaysOpen()
        Dim Panel As BasePanel = ActionTests.OnDashboard(New CompanyQueryInfo, New ACTUltraListControl)
        Dim StillOpen As Boolean, Closed As Boolean, Messages As String() = Nothing
        Using d As New DialogDriver(Sub(f)
                                        If Not TypeOf f Is QueryDialog Then Exit Sub
                                        ' Closed lets the handler tell whether OK closed the form.
                                        AddHandler f.FormClosed, Sub() Closed = True
                                        AddLine(f, "Industry", "Equal To", "Food", "And")
                                        ' Only a left parenthesis, so the parentheses cannot
                                        ' match.
                                        LineMenu(f, 0, "mnuAddlp")
                                        ' The message box opens inside this handler: a driver of its own answers it.
                                        Using Inner As New DialogDriver
                                            ActionTests.Find(Of Button)(f, "btnOK").PerformClick()
                                            ' Copied while the inner driver is still alive.
                                            Messages = Inner.Messages.ToArray
                                        End Using
                                        StillOpen = Not Closed
                                        ' Cancelling closes the dialog left open by the rejected
                                        ' OK, so Preferences returns.
                                        f.DialogResult = DialogResult.Cancel
                                    End Sub)
            Preferences(Panel)
        End Using
        Assert.Equal({"Your criteria is invalid: The parentheses do not match."}, Messages)
        Assert.True(StillOpen)
        ' Opened again after that cancel, the dialog shows the saved query (none), not the cancelled line.
        Assert.Empty(SavedLines(Panel))
    End Sub

End Class
