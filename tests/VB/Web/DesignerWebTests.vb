Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The Designer for the web (004 + 006) through its pages, requests sent to the web host
''' stand-in on 127.0.0.1 as a browser sends them (a page that a script opens in a window is opened
''' as the next request).
''' </summary>
Public Class DesignerWebTests
    Implements IClassFixture(Of WebSite)

    ''' <summary>
    ''' One WebSite is shared by every test of this class. Each test that adds projects uses names
    ''' of its own, so the other tests' rows don't change its results.
    ''' </summary>
    Private ReadOnly Site As WebSite
    ''' <summary>
    ''' This is the Projects list filtered through the Project Owner relationship.
    ''' TheCurrentContactsProjectsAreListed shows it lists only the current contact's projects.
    ''' </summary>
    Private Const List As String = "designer/default.aspx?Table=Projects&Relationship=Project%20Owner"

    Public Sub New(ByVal Site As WebSite)
        Me.Site = Site
    End Sub

    ''' <summary>
    ''' This builds a one-entry dictionary of form values that Click or Post sets over the page's
    ''' own inputs.
    ''' </summary>
    Private Shared Function Fields(ByVal Name As String, ByVal Value As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{Name, Value}}
    End Function

    ''' <summary>Double-clicks the list's row that shows Project and opens the record form it asks for.</summary>
    Private Function OpenForm(ByVal b As Browser, ByVal Project As String) As String
        ' Opening the list first gives DoubleClick a page to find the row in. The double-click's
        ' answer carries the script that opens the form, and that form is then loaded in the same
        ' session.
        b.Open(List)
        b.DoubleClick(Project)
        Return b.Open(b.Opened)
    End Function

    <Fact>
    Public Sub TheCurrentContactsProjectsAreListed()
        Dim html As String = New Browser(Site).Open(List)
        Assert.Contains("Harbor Remodel", html)
        Assert.Contains("Dock Lights", html)
        ' Trade Show Booth belongs to David Miller, not the current contact, so it must be left
        ' out.
        Assert.DoesNotContain("Trade Show Booth", html)
        ' The title shows the table name as given, its markup characters too.
        Assert.Matches("<title>\s*R&amp;D\s*</title>", New Browser(Site).Open("designer/default.aspx?Table=R%26D"))
    End Sub

    <Fact>
    Public Sub TheCurrentGroupsMeetingsAreListed()
        Dim html As String = New Browser(Site).Open("designer/default.aspx?Table=Meetings&Relationship=Meeting%20Group")
        Assert.Contains("<td>Key Accounts Review</td>", html)
        ' Only the meeting of the current group, Key Accounts, is listed.
        Assert.DoesNotContain("Trade Show Leads Review", html)
    End Sub

    <Fact>
    Public Sub EachGridOfAMeetingsFormOpensTheRecordsOfItsOwnTable()
        Dim b As New Browser(Site)
        b.Open("designer/default.aspx?Table=Meetings&Relationship=Meeting%20Group")
        b.DoubleClick("Key Accounts Review")
        b.Open(b.Opened)
        Assert.Contains("<td>Key Accounts Budget</td>", b.Html)
        Assert.Contains("<td>Key Accounts Agreed</td>", b.Html)
        ' The first grid is the agenda's, sorted too.
        Dim grid As String = b.InputName("grdData$sel").Replace("$sel", "")
        Assert.Contains("<td>Key Accounts Budget</td>", b.Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", grid}, {"__EVENTARGUMENT", "sort:1"}}))
        b.DoubleClick("Key Accounts Budget")
        ' A row of the agenda grid opens a form for the Agenda table itself, not for Meetings.
        Assert.StartsWith("designer/SubEntityForm.aspx?Table=Agenda&", b.Opened)
    End Sub

    <Fact>
    Public Sub AProjectAddedInTheFormIsTheCurrentContactsAndIsListed()
        Dim b As New Browser(Site)
        b.Open(List)
        b.Click("imgAdd")
        b.Open(b.Opened)
        ' The field's input is found by its label. A successful OK answers with a script that
        ' closes the window.
        b.Click("OK", Fields(b.FieldInput("Project Name"), "Lighthouse Paint"))
        Assert.Contains("window.close()", b.Html)
        Assert.Contains("Lighthouse Paint", New Browser(Site).Open(List))
        ' The form named no contact, yet the new project is tied to Laura Chen, the current
        ' contact.
        Assert.Equal({"Laura Chen"}, Site.ProjectContacts(Site.ProjectIDs("Lighthouse Paint").Single))
    End Sub

    <Fact>
    Public Sub ARowAddedInTheListOfTheWholeTableIsSaved()
        Dim b As New Browser(Site)
        ' Without a Relationship the list shows the whole table, other contacts' projects
        ' included.
        Assert.Contains("Trade Show Booth", b.Open("designer/default.aspx?Table=Projects"))
        b.Click("imgAdd")
        b.Open(b.Opened)
        b.Click("OK", Fields(b.FieldInput("Project Name"), "Garden Path"))
        Assert.Single(Site.ProjectIDs("Garden Path"))
    End Sub

    <Fact>
    Public Sub AProjectEditedInTheFormIsSaved()
        Site.AddProject("Boat Ramp", "Laura Chen")
        Dim b As New Browser(Site)
        OpenForm(b, "Boat Ramp")
        ' The form shows the record's current name as the value of the Project Name input.
        Assert.Contains("value=""Boat Ramp"" name=""" & b.FieldInput("Project Name") & """", b.Html)
        b.Click("OK", Fields(b.FieldInput("Project Name"), "Boat Ramp Repair"))
        Assert.Single(Site.ProjectIDs("Boat Ramp Repair"))
        Assert.Empty(Site.ProjectIDs("Boat Ramp"))
    End Sub

    <Fact>
    Public Sub ARequiredFieldLeftEmptyShowsTheMessageAndSavesNothing()
        Site.AddProject("Fence", "Laura Chen")
        Dim b As New Browser(Site)
        OpenForm(b, "Fence")
        b.Click("OK", Fields(b.FieldInput("Project Name"), ""))
        Assert.Contains("A required field is not filled in: Project Name", b.Html)
        Assert.DoesNotContain("window.close()", b.Html)
        ' The failed save leaves the original row in place, still under its old name.
        Assert.Single(Site.ProjectIDs("Fence"))
    End Sub

    <Fact>
    Public Sub TheSelectedProjectsAreKeptAtNoAndDeletedAtYesAndTheDialogCloses()
        Site.AddProject("Old Shed", "Laura Chen")
        Site.AddProject("Old Barn", "Laura Chen")
        Dim b As New Browser(Site)
        b.Open(List)
        ' Both rows ticked (the browser posts the two check boxes' values).
        b.Click("imgDelete", Fields(b.InputName("grdData$sel"), b.Row("Old Shed") & "," & b.Row("Old Barn")))
        Assert.Equal("designer/DeleteRecord.aspx", b.Opened)
        b.Open(b.Opened)
        b.Click("No")
        Assert.Contains("window.close()", b.Html)
        Assert.Single(Site.ProjectIDs("Old Shed"))
        ' The dialog is reopened straight from its address, and Yes deletes both rows. This means
        ' the selection posted earlier is still held by the session.
        b.Open("designer/DeleteRecord.aspx")
        b.Click("Yes")
        Assert.Contains("window.close()", b.Html)
        Assert.Empty(Site.ProjectIDs("Old Shed"))
        Assert.Empty(Site.ProjectIDs("Old Barn"))
        Assert.DoesNotContain("Old ", b.Open(List))
    End Sub

    <Fact>
    Public Sub ChangedColumnsShowInTheListAtTheNextRequestAndInANewSession()
        ' Its own site: the columns are saved to the personal settings, which a new session loads.
        Using own As New WebSite
            Dim b As New Browser(own)
            b.Open(List)
            b.Click("imgChangeColumns")
            b.Open(b.Opened)
            ' The default columns aren't fixed here, so the test reads whether Budget is already
            ' selected. It then moves Budget the other way, and the header must show the opposite.
            Dim listed As Boolean = Regex.IsMatch(b.Html, "lstSelectedFields""[^>]*>(?:(?!</select>).)*>Budget<", RegexOptions.Singleline)
            Dim budget As String = Regex.Match(b.Html, "<option value=""([^""]*)"">Budget<").Groups(1).Value
            If listed Then
                b.Click("btnMoveLeft", Fields(b.InputName("lstSelectedFields"), budget))
            Else
                b.Click("btnMoveRight", Fields(b.InputName("lstAllFields"), budget))
            End If
            ' "Project Owner.Phone" is a field of the related contact, added through the
            ' relationship.
            b.Click("btnMoveRight", Fields(b.InputName("lstAllFields"), "Project Owner.Phone"))
            b.Click("btnOK")
            Assert.Contains("window.close()", b.Html)
            Dim header As String = Regex.Match(b.Open(List), "<table id=""[^""]*grdData"">.*?</tr>", RegexOptions.Singleline).Value
            Assert.Equal(Not listed, header.Contains(">Budget<"))
            Assert.Contains(">Project Name<", header)
            ' The personal file contains CUST_BUDGET exactly when Budget was added to the columns.
            Assert.Equal(Not listed, File.ReadAllText(own.PersonalFile).Contains("CUST_BUDGET"))
            ' A new session reads the columns back, the related contact's Phone too.
            Assert.Contains("<td>617-555-0101</td>", New Browser(own).Open(List))
        End Using
    End Sub

    <Fact>
    Public Sub TheContactSearchButtonOpensThePickerAndThePickedContactShowsOnTheFormAndInTheList()
        Dim id As Guid = Site.AddProject("Roof", "Laura Chen")
        Dim b As New Browser(Site)
        OpenForm(b, "Roof")
        Dim form As String = b.Url
        b.Click("Contact")
        Assert.Equal("designer/default.aspx?ShowType=Contacts", b.Opened)
        b.Open(b.Opened)
        Assert.Contains("Enter a search", b.Html)
        ' Searching with "David%" must list David Miller and leave out Laura Chen.
        b.Click("btnSearch", Fields(b.InputName("txtSearchText"), "David%"))
        Assert.Contains("David Miller", b.Html)
        Assert.DoesNotContain("Laura Chen", b.Html)
        ' Sorted, the picker keeps its search box.
        Dim sort As Dictionary(Of String, String) = Fields("__EVENTTARGET", b.InputName("grdData$sel").Replace("$sel", ""))
        sort("__EVENTARGUMENT") = "sort:1"
        ' The sort post-back must return the picker with its search box still there.
        Assert.Contains("txtSearchText", b.Post(sort))
        b.DoubleClick("David Miller")
        Assert.Contains("window.close()", b.Html)
        ' The form reopened from its saved address shows the picked contact in a read-only input.
        Assert.Contains("value=""David Miller"" readonly", b.Open(form))
        Assert.Equal({"David Miller"}, Site.ProjectContacts(id))
        ' Roof and David Miller must appear in the same row of the list of the whole table.
        Assert.Matches("<td>Roof</td>(?:(?!</tr>).)*<td>David Miller</td>", b.Open("designer/default.aspx?Table=Projects"))
    End Sub

End Class
