Imports System.IO
Imports Act.Framework.Notes
Imports Act.Framework.Opportunities
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' The Update DB Dates display, offered inside ACT! on a demo database, moves the dates of the
''' record kinds ticked by the days given.
''' </summary>
Public Class UpdateDBDatesTests
    Implements IClassFixture(Of DemoDashboard)

    Private ReadOnly Demo As DemoDashboard

    Public Sub New(ByVal Demo As DemoDashboard)
        Me.Demo = Demo
    End Sub

    ''' <summary>
    ''' Each of the three readers sorts its records by ID, so the dates before and after an update
    ''' are compared position by position, record by record.
    ''' </summary>
    Private Shared Function CloseDates() As Date()
        Return ACTGlobals.ACTApp.Opportunities.GetOpportunities(Nothing).Cast(Of Opportunity).OrderBy(Function(o) o.ID).Select(Function(o) o.EstimatedCloseDate).ToArray
    End Function

    Private Shared Function NoteDates() As Date()
        Return ACTGlobals.ACTApp.Notes.GetNotes(Nothing, ACTGlobals.GetAllContactsGroup, Act.Framework.ComponentModel.AggregationType.None, Nothing, False).Cast(Of Note).OrderBy(Function(n) n.ID).Select(Function(n) n.DisplayDate).ToArray
    End Function

    Private Shared Function HistoryDates() As Date()
        Return ACTGlobals.ACTApp.Histories.GetHistories(Nothing, Nothing, Act.Framework.ComponentModel.AggregationType.None, Nothing, False).Cast(Of Act.Framework.Histories.History).OrderBy(Function(h) h.ID).Select(Function(h) h.StartTime).ToArray
    End Function

    <Fact>
    Public Sub TheDatesOfTheTickedKindsMoveByTheDays()
        ' Sets the ACT! UI object as when the program runs inside ACT!; the Finally block clears
        ' it so later tests see the program as started alone.
        ACTGlobals.SetACTUI(New Act.UI.ActApplication)
        Try
            Dim Closes As Date() = CloseDates(), Notes As Date() = NoteDates(), Histories As Date() = HistoryDates()
            Dim Style As New UpdateDBDates
            Dim Panel As BasePanel = ActionTests.OnDashboard(New UpdateDBDatesInfo, Style)
            ' Both the component and the display style must allow themselves inside ACT!, or the
            ' panel would not be offered.
            Assert.True(Panel.Component.IsAllowed AndAlso Style.IsDisplayStyleAllowed(Panel))
            ' Unticking activities and histories leaves opportunities and notes ticked, so only
            ' their dates move.
            ActionTests.Find(Of CheckBox)(Style, "optActivities").Checked = False
            ActionTests.Find(Of CheckBox)(Style, "optHistories").Checked = False
            ActionTests.Find(Of TextBox)(Style, "txtDays").Text = "7"
            ActionTests.Find(Of Button)(Style, "btnUpdate").PerformClick()
            Assert.Equal("Done", ActionTests.Find(Of Label)(Style, "lblStatus").Text)
            ' Each estimated close date moved forward by exactly 7 days.
            Assert.Equal(Closes.Select(Function(d) d.AddDays(7)), CloseDates)
            Assert.Equal(Notes.Select(Function(d) d.AddDays(7)), NoteDates)
            ' The unticked histories keep their dates.
            Assert.Equal(Histories, HistoryDates)

            Using d As New DialogDriver
                ' Text that is not a number raises the message and changes nothing: the close
                ' dates stay 7 days on, not 14.
                ActionTests.Find(Of TextBox)(Style, "txtDays").Text = "a week"
                ActionTests.Find(Of Button)(Style, "btnUpdate").PerformClick()
                Assert.Equal({"Days must be a number"}, d.Messages)
            End Using
            Assert.Equal(Closes.Select(Function(d) d.AddDays(7)), CloseDates)
        Finally
            ACTGlobals.SetACTUI(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ItIsOfferedOnlyInsideACTOnADatabaseNamedDemo()
        Dim Component As New UpdateDBDatesInfo
        ' No ACT! UI is set, so the component is not allowed.
        Assert.False(Component.IsAllowed)
        ACTGlobals.SetACTUI(New Act.UI.ActApplication)
        Dim DemoApp As Act.Framework.ActFramework = ACTGlobals.ACTApp
        Dim Sales As String = Path.Combine(Demo.Folder, "Sales.pad")
        Try
            Assert.True(Component.IsAllowed)
            ' A second database file named Sales points to the same data file as Demo, so only the
            ' database's name differs.
            File.WriteAllText(Sales, "Name=Sales" & vbLf & "File=Demo.sqlite" & vbLf)
            Dim Other As New Act.Framework.ActFramework
            Other.LogOn(Sales, "Admin", "admin")
            ACTGlobals.SetACTApp(Other)
            ' The same data under a database named Sales is refused.
            Assert.False(Component.IsAllowed)
            Other.LogOff()
        Finally
            ' Restores the demo connection and clears the UI, even when an assertion above failed.
            ACTGlobals.SetACTApp(DemoApp)
            ACTGlobals.SetACTUI(Nothing)
            File.Delete(Sales)
        End Try
    End Sub

End Class
