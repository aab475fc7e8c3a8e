Imports System.ComponentModel
Imports System.IO
Imports Act.WelvoVia.QueryFramework

''' <summary>The query engine over the demo database (build, run, describe, save and load).</summary>
Public Class QueryEngineTests
    Implements IClassFixture(Of DemoQueryEngine)

    ''' <summary>
    ''' The class fixture is one DemoQueryEngine shared by every test of this class, so all of them
    ''' run against the same demo database copy and the same logon.
    ''' </summary>
    Private ReadOnly Demo As DemoQueryEngine

    Public Sub New(ByVal Demo As DemoQueryEngine)
        Me.Demo = Demo
    End Sub

    <Fact>
    Public Sub PreviewListsTheContactsMatchingTheLines()
        ' The first line's "OR" joins the two conditions, so the expected names are the contacts
        ' that match either the city prefix or the creation date.
        Dim q As QueryItemsList = Demo.Query("SELECT CONTACT.* FROM CONTACT",
            Demo.Line("CONTACT", "City", "Starts With", "Bos", "OR"),
            Demo.Line("CONTACT", "Create Date", "On or After", "Last 60 Days"))

        Assert.Equal("David Miller, James Owens, Laura Chen, Lucas Brown, Noah Kim, Priya Patel", Demo.Run(q, "CONTACT__FULLNAME"))
        ' The description takes its opening from the base query's Name ("Test", set by Query). It
        ' joins the lines with the first line's "or", and it keeps the relative value "Last 60
        ' Days" as written instead of turning it into a date.
        Assert.Equal("You are viewing Test where the contact's city field starts with Bos or the contact's create date field is on or after Last 60 Days",
                     Demo.Engine.BuildPlainTextFromQuery(q))
    End Sub

    <Fact>
    Public Sub BaseQueryWithWhereKeepsItsConditionAroundTheLines()
        ' The expected two activities are the uncleared ones that are a call or of high priority,
        ' so the base query's WHERE still applies on top of the lines' condition.
        Dim q As QueryItemsList = Demo.Query("SELECT ACTIVITY.* FROM ACTIVITY WHERE ACTIVITY.ISCLEARED = 0",
            Demo.Line("ACTIVITY", "Activity Type", "Equals", "Call", "OR"),
            Demo.Line("ACTIVITY", "Priority", "Equals", "High"))

        Assert.Equal("Integration review, Renewal terms", Demo.Run(q, "ACTIVITY__REGARDING"))
    End Sub

    <Theory>
    <InlineData("CONTACT", "Birth Date", "Month Equals", "3", "CONTACT__FULLNAME", "James Owens, Laura Chen")>
    <InlineData("CONTACT", "Create Date", "Within Last (Days)", "20", "CONTACT__FULLNAME", "James Owens, Lucas Brown, Noah Kim")>
    <InlineData("ACTIVITY", "Start Date", "Within Next (Days)", "7", "ACTIVITY__REGARDING", "Product demo, Renewal terms")>
    <InlineData("COMPANY", "Number of Employees", "Greater Than", "100", "COMPANY__NAME", "Northwind Traders, Summit Software")>
    <InlineData("CONTACT", "Company", "Does Not Contain Data", "", "CONTACT__FULLNAME", "Noah Kim, Sofia Rossi")>
    <InlineData("CONTACT", "Private", "Equals", "True", "CONTACT__FULLNAME", "James Owens")>
    <InlineData("CONTACT", "E-mail", "Contains", "HARBOR", "CONTACT__FULLNAME", "Emma Schultz, Lucas Brown")>
    Public Sub OperatorsSelectTheRecordsTheyName(ByVal View As String, ByVal FieldName As String, ByVal OperatorName As String, ByVal Value As String, ByVal Column As String, ByVal Expected As String)
        ' Each row builds a one-line query over the whole view. Column names the result column
        ' that Run reads (view, two underscores, field). "Does Not Contain Data" is passed an
        ' empty Value.
        Dim q As QueryItemsList = Demo.Query("SELECT " & View & ".* FROM " & View, Demo.Line(View, FieldName, OperatorName, Value))

        Assert.Equal(Expected, Demo.Run(q, Column))
    End Sub

    <Fact>
    Public Sub ParenthesesAndNotShapeTheCondition()
        ' The parentheses on the first and second lines group the two cities, and Not negates the
        ' third line. The condition reads (Boston OR Austin) AND NOT Customer, which leaves only
        ' the two non-customers in those cities.
        Dim first As QueryItem = Demo.Line("CONTACT", "City", "Equals", "Boston", "OR")
        first.LParenthesis = "("
        Dim second As QueryItem = Demo.Line("CONTACT", "City", "Equals", "Austin")
        second.RParenthesis = ")"
        Dim third As QueryItem = Demo.Line("CONTACT", "ID/Status", "Equals", "Customer")
        third.Not = True

        Assert.Equal("David Miller, James Owens", Demo.Run(Demo.Query("SELECT CONTACT.* FROM CONTACT", first, second, third), "CONTACT__FULLNAME"))
    End Sub

    <Fact>
    Public Sub SavedQueryLoadsBackToTheSameQuery()
        Dim q As QueryItemsList = Demo.Query("SELECT CONTACT.* FROM CONTACT",
            Demo.Line("CONTACT", "ID/Status", "Equals", "Prospect", "OR"),
            Demo.Line("CONTACT", "Birth Date", "On or Before", "Start of Year"))
        Dim file As String = Path.Combine(Demo.Folder, "saved.tlq")
        ' The query is written out as text and read back from the file. The round trip is judged
        ' by the SQL and the description both copies produce, not by comparing the objects.
        System.IO.File.WriteAllText(file, Demo.Engine.SerializeQueryItems(q))

        Dim loaded As QueryItemsList = Demo.Engine.LoadQueryItemsFromFile(file)

        ' The saved text opens with the BaseQuery element.
        Assert.StartsWith("<BaseQuery ", System.IO.File.ReadAllText(file))
        Assert.Equal(Demo.Engine.BuildSQLFromQueryItems(q), Demo.Engine.BuildSQLFromQueryItems(loaded))
        Assert.Equal(Demo.Engine.BuildPlainTextFromQuery(q), Demo.Engine.BuildPlainTextFromQuery(loaded))
    End Sub

    <Fact>
    Public Sub MovingALineDownSwapsItWithTheNextOne()
        Dim q As New QueryItemsList
        ' AddNew returns Object, so each new line is cast back to QueryItem.
        Dim first As QueryItem = CType(q.AddNew(), QueryItem)
        Dim second As QueryItem = CType(q.AddNew(), QueryItem)

        ' The next line is found through first.Index + 1. The order checked below is the one that
        ' holds after ApplySort has run on the swapped items.
        q.Swap(first, q.GetQueryItem(first.Index + 1))
        q.ApplySort(Nothing, ListSortDirection.Ascending)

        Assert.Same(second, q(0))
        Assert.Same(first, q(1))
    End Sub

    <Fact>
    Public Sub RelativeDatesCountFromToday()
        ' "End of Month" resolves to the month's last day at 23:59:59, not midnight. "Start of
        ' Year + 10" adds ten days to 1 January.
        Assert.Equal(Today.AddDays(-1), QueryItem.GetDateFromString("Yesterday"))
        Assert.Equal(New Date(Today.Year, Today.Month, Date.DaysInMonth(Today.Year, Today.Month), 23, 59, 59), QueryItem.GetDateFromString("End of Month"))
        Assert.Equal(New Date(Today.Year, 1, 1).AddDays(10), QueryItem.GetDateFromString("Start of Year + 10"))
        Dim businessDay As Date = QueryItem.GetDateFromString("Today +1bd")
        ' One business day ahead skips the weekend. From a Friday or a Saturday it lands on the
        ' Monday (3 or 2 days on); from any other day it is the next day.
        Assert.Equal(If(Today.DayOfWeek = DayOfWeek.Friday, 3, If(Today.DayOfWeek = DayOfWeek.Saturday, 2, 1)), (businessDay - Today).Days)
        ' A minus offset in business days, written in capitals as the plus one may be.
        Assert.Equal(If(Today.DayOfWeek = DayOfWeek.Monday, 3, If(Today.DayOfWeek = DayOfWeek.Sunday, 2, 1)), (Today - QueryItem.GetDateFromString("Today -1BD")).Days)
    End Sub

    <Fact>
    Public Sub AddingAndReplacingALineNotifiesTheBoundGridOnceEach()
        Dim q As New QueryItemsList
        Dim changes As New List(Of ListChangedType)
        ' Every notification is recorded in order, so the assertion checks both the kinds raised
        ' and how many.
        AddHandler q.ListChanged, Sub(s, e) changes.Add(e.ListChangedType)

        q.Add(New QueryItem)
        ' Replacing an item through the indexer must raise a single ItemChanged, not a removal
        ' followed by an addition.
        q(0) = New QueryItem

        Assert.Equal(New ListChangedType() {ListChangedType.ItemAdded, ListChangedType.ItemChanged}, changes.ToArray)
    End Sub
End Class
