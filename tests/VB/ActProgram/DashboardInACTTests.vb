Imports System.IO
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' Inside the ACT! program the dashboard's plug-in adds the View menu item, the toolbar button
''' and the nav-bar button; each opens the dashboard as an ACT! view with the side panel (tips, trial
''' days) beside it, the first time with the Getting Started wizard. Logoff saves the dashboard once
''' it was opened, and the next start opens it again.
''' </summary>
Public Class DashboardInACTTests

    <Fact>
    Public Sub TheMenuToolbarAndNavBarOpenTheDashboardAsAViewWithTheSidePanel()
        Using Run As New ActProgramRun
            Run.Start("Admin", "admin")
            Dim Menu As Act.UI.Core.CommandBarControl = Run.App.Explorer.CommandBarCollection("Connected Menus").ControlCollection(ActProgramRun.DashCommand)
            Assert.Equal("WelvoVia Dash", Menu.Text)
            Run.OpenDashboard(Sub() Run.App.ExecuteCommand(Menu.Command))
            Assert.True(Run.WizardShown)
            Dim Side As LeftNavControl = ACTGlobals.DashboardForm.Controls.OfType(Of LeftNavControl).Single
            Assert.True(Side.Visible)
            Dim Tips As New DataSet
            Tips.ReadXml(Path.Combine(AppContext.BaseDirectory, "TipsTricks.xml"))
            Assert.Contains(Side.Controls.Find("lblName", True).Single.Text, Tips.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))))
            Assert.True(Side.Controls.Find("pnlTrial", True).Single.Visible)

            ' The toolbar of the view shown (ACT!'s contact detail view) holds the dashboard's button.
            Run.App.UIContactManager.ShowDetailView()
            Dim ToolbarButton As Act.UI.Core.CommandBarControl = Run.App.CurrentView.GetCommandBarCollection()(0).ControlCollection(ActProgramRun.DashCommand)
            Assert.Equal("Dash", ToolbarButton.Text)
            Run.OpenDashboard(Sub() Run.App.ExecuteCommand(ToolbarButton.Command))

            Run.App.UICompanyManager.ShowListView()
            Assert.True(DialogDriver.WaitFor(Function() Run.App.Controls.Find("btnDashboard", True).Length = 1))
            Run.OpenDashboard(Sub() CType(Run.App.Controls.Find("btnDashboard", True)(0), Button).PerformClick())
            Assert.Single(ACTGlobals.DashboardForm.Controls.OfType(Of LeftNavControl))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingACTSavesTheDashboardAndTheNextStartOpensIt()
        Using Run As New ActProgramRun
            Run.Start("Maria", "manager")
            Dim Dash As Dashboard = Run.OpenDashboard()
            Dash.Title = "Sales"
            Dash.Controls.OfType(Of DashboardGrid).Single.AddStrip()
            Dim Strips As Integer = Dash.Controls.OfType(Of DashboardGrid).Single.NumStrips
            Run.App.Close()
            Assert.True(File.Exists(Path.Combine(Run.Saves, "Sales.xml")))

            Run.Start("Maria", "manager")
            Dash = Run.OpenDashboard()
            Assert.False(Run.WizardShown)
            Assert.Equal("Sales", Dash.Title)
            Assert.Equal(Strips, Dash.Controls.OfType(Of DashboardGrid).Single.NumStrips)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingACTBeforeTheDashboardWasOpenedSavesNothing()
        Using Run As New ActProgramRun
            Run.Start("Maria", "manager")
            Run.App.Close()
            Assert.False(Directory.Exists(Run.Saves))
            Assert.False(File.Exists(Globals.GlobalSettingsPath))
        End Using
    End Sub

End Class
