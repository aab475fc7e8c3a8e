Imports Infragistics.Win.UltraWinExplorerBar
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' The dashboard program started alone with /f /u /p logs on to ACT!, and its Panel
''' Wizard offers the ACT! components and display styles, also while the program stays locked.
''' </summary>
Public Class StandaloneTests
    Implements IClassFixture(Of DemoDashboard)

    ''' <summary>
    ''' Kept for its Pad path and for logging on again with Start.
    ''' </summary>
    Private ReadOnly Demo As DemoDashboard

    Public Sub New(ByVal Demo As DemoDashboard)
        Me.Demo = Demo
    End Sub

    <Fact>
    Public Sub StartWithADatabaseLogsOnAndTheWizardOffersTheACTComponentsAndStyles()
        Dim Window As Form = Nothing
        Dim Offered As New List(Of String)
        Dim Styles As String()
        ' Clears the cached plugin controller through its private static field, and the ACT!
        ' connection, so that Driver.Main builds both again as a program started alone does.
        GetType(WelvoVia.Globals).GetField("_PluginController", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        ACTGlobals.SetACTApp(Nothing)
        Dim Wizard As PanelWizard
        ' The handler cancels any Activate dialog, accepts the activity list preferences with OK
        ' and closes the main window as soon as it appears, keeping it so the test can show it
        ' again after Main returns.
        Using d As New DialogDriver(Sub(f)
                                        If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel
                                        If TypeOf f Is ActivityListPreferences Then f.DialogResult = DialogResult.OK
                                        If f.Text = "WelvoVia Dash" Then
                                            Window = f
                                            f.Close()
                                        End If
                                    End Sub)
            ' The database file, user and password are each given as one argument, glued to their
            ' switch with no space.
            Driver.Main(New String() {"/f" & Demo.Pad, "/uMaria", "/pmanager"})
            Assert.Equal("Maria Lopez", ACTGlobals.ACTApp.CurrentUser.DisplayName)
            ' Started alone, the edition reads "None"; the test sets it back to Manager at its end
            ' for the other tests.
            Assert.Equal("None", WelvoVia.Globals.Edition)

            ' The Panel Wizard of the window's first cell, as the cell's title button opens it.
            Window.Show()
            Dim Grid As DashboardGrid = Window.Controls.OfType(Of Dashboard).Single.Controls.OfType(Of DashboardGrid).Single
            ' A blank panel stands in the first cell; the wizard replaces it, as the ACTPanel
            ' found in Wizard.Panel afterwards shows.
            Grid.CellPanel(0, 0) = New BlankPanel
            Wizard = New PanelWizard With {.Panel = Grid.CellPanel(0, 0)}
            Wizard.Show(Window)
            Dim NextButton As Button = CType(Wizard.Controls.Find("btnNext", True)(0), Button)
            ' The first Next leads to the page that lists the components by group.
            NextButton.PerformClick()
            Dim List As UltraExplorerBar = CType(Wizard.Controls.Find("lstComponents", True)(0), UltraExplorerBar)
            For Each g As UltraExplorerBarGroup In List.Groups
                ' Each offered component is recorded as "group/item" so its group is checked as
                ' well as its name.
                Offered.AddRange(g.Items.Cast(Of UltraExplorerBarItem).Select(Function(i) g.Text & "/" & i.Text))
            Next
            ' Picking the first Activity item and pressing Next shows the display styles that
            ' component allows.
            List.ActiveItem = List.Groups("Activity").Items(0)
            NextButton.PerformClick()
            Styles = Wizard.Controls.Find("pnlDisplayTypes", True)(0).Controls.Cast(Of Control).Select(Function(c) c.Text).OrderBy(Function(s) s).ToArray
            Wizard.Close()
            Window.Close()
        End Using

        ' Both lists are sorted, so the order in which groups and items appear is not checked.
        Assert.Equal({"Activity/Activity", "Admin/Synchronization", "Company/Company", "Company/Company Query", "Contact/Contact Query", "Contact/Contacts By Group",
                      "Group/Group Query", "Notes/History/History", "Notes/History/Note", "Opportunity/Opportunity", "Opportunity/Opportunity Query", "Opportunity/Product",
                      "Solution/Custom Sub Entity"}, Offered.OrderBy(Function(s) s).ToArray)
        Assert.IsType(Of ACTPanel)(Wizard.Panel)
        Assert.IsType(Of ActivityInfo)(Wizard.Panel.Component)
        Assert.Equal({"Graph", "KPI", "List"}, Styles)
        DemoDashboard.SetEdition("Manager")
    End Sub

    <Fact>
    Public Sub AWrongPasswordShowsACTsRefusalAndOffersNoComponent()
        Using d As New DialogDriver()
            Demo.Start("Admin", "wrong")
            ' The refusal text from ACT! is the only message shown.
            Assert.Equal({"The user name or password is incorrect for the database Demo."}, d.Messages)
        End Using
        Assert.Null(ACTGlobals.ACTApp)
        ' With no ACT! connection, no component type the plugin controller knows reports
        ' IsAllowed.
        Assert.DoesNotContain(WelvoVia.Globals.PluginController.GetComponentTypes.Cast(Of Type), Function(t) CType(Activator.CreateInstance(t), IDataComponent).IsAllowed)
        ' Logs on again so the other tests of the class find the demo connection.
        Demo.Start("Admin", "admin")
    End Sub

End Class
