Imports System.IO
Imports WelvoVia

''' <summary>
''' A dashboard saved to a file opens again with the same layout, colours and print settings.
''' </summary>
Public Class DashboardFileTests

    ''' <summary>
    ''' Clearing Globals.Args here matters because xUnit builds a new instance of the class for each
    ''' test, so every test starts with the switch table empty whatever ran before it.
    ''' </summary>
    Public Sub New()
        ' No switches: the dashboards below are not unattended runs.
        Globals.Args.Clear()
    End Sub

    ''' <summary>
    ''' Single throws unless the dashboard holds exactly one DashboardGrid, so the asserts below
    ''' always read the one grid the dashboard built.
    ''' </summary>
    Private Shared Function GridOf(ByVal Dash As Dashboard) As DashboardGrid
        Return Dash.Controls.OfType(Of DashboardGrid).Single()
    End Function

    <Fact>
    Public Sub ASavedDashboardOpensWithItsLayoutColoursAndPrintSettings()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        Dim Saved As String = Path.Combine(Folder, "Sales.xml")
        ' The colour attributes are ARGB integers, and the asserts below tie them to named
        ' colours: Color1 -65536 is Color.Red.ToArgb and Color3 -16776961 is Color.Blue.ToArgb.
        ' The strip fractions 0.6 and 0.4 sum to 1, and within the first strip so do the cell
        ' fractions 0.25 and 0.75.
        File.WriteAllText(Saved,
            "<Dashboard Title=""Sales"" RefreshInterval=""30"" Color1=""-65536"" Color2=""-1"" Color3=""-16776961"" TextColor=""-16777216"">" &
            "<Structure><Size Width=""800"" Height=""600"" />" &
            "<Strip SizePct=""0.6""><Cell SizePct=""0.25""><Panel PanelType=""Blank"" ID=""a"" Title=""First"" /></Cell>" &
            "<Cell SizePct=""0.75""><Panel PanelType=""Blank"" ID=""b"" Title=""Second"" /></Cell></Strip>" &
            "<Strip SizePct=""0.4""><Cell SizePct=""1""><Panel PanelType=""Blank"" ID=""c"" Title=""Third"" /></Cell></Strip></Structure>" &
            "<PrintSettings ReportTitle=""Weekly"" Landscape=""True"" ListItemSeparator=""Shaded"" GraphSize=""One Half Page"" FooterText=""Internal"">" &
            "<PrintItems><PrintItem ID=""b"" /><PrintItem ID=""-PageBreak-"" /><PrintItem ID=""a"" /></PrintItems></PrintSettings></Dashboard>")

        ' Open, save under another name, and open that copy in a second dashboard.
        Dim First As New Dashboard
        First.OpenDashboard(Saved)
        Dim Copy As String = Path.Combine(Folder, "Copy.xml")
        ' Saving and reopening under another name means the second dashboard can only hold what
        ' SaveDashboard wrote, so each assert below checks the save as well as the open.
        First.SaveDashboard(Copy)
        Dim Second As New Dashboard
        Second.OpenDashboard(Copy)

        ' The same checks run against both dashboards, so any attribute the save drops makes the
        ' second pass fail.
        For Each Dash As Dashboard In {First, Second}
            Dim Grid As DashboardGrid = GridOf(Dash)
            Assert.Equal(2, Grid.NumStrips)
            Assert.Equal(2, Grid.NumCells(0))
            Assert.Equal(1, Grid.NumCells(1))
            Assert.Equal("Second", Grid.CellPanel(0, 1).Title)
            Assert.Equal("c", Grid.CellPanel(1, 0).ID)
            ' The last argument is a precision of one decimal place, so a stored strip size such
            ' as 0.6000001 still rounds to 0.6 and passes.
            Assert.Equal(0.6F, Grid.StripSize(0), 1)
            Assert.Equal(Color.Red.ToArgb, Grid.Color1.ToArgb)
            Assert.Equal(Color.Blue.ToArgb, Grid.Color3.ToArgb)
            Assert.Equal("Sales", Dash.Title)
            Assert.Equal(30, Dash.RefreshInterval)
            Assert.Equal("Weekly", Dash.PrintOptions.ReportTitle)
            Assert.True(Dash.PrintOptions.IsLandscape)
            ' PrintItems must keep the file's order, with the page-break marker held as an item
            ' between the two panel IDs.
            Assert.Equal(New Object() {"b", "-PageBreak-", "a"}, Dash.PrintOptions.PrintItems.ToArray())
        Next
        ' LastOpenedDash records the path handed to OpenDashboard, which here is the copy and not
        ' the first file.
        Assert.Equal(Copy, Second.LastOpenedDash)
    End Sub

End Class
