Imports Act.Framework.Lookups
Imports Act.WelvoVia.QueryFramework
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' The rules the query components rest on: a lookup saved as ACT! saves it reads back as the same
''' criteria, and a relative date in a criterion is the date it stands for on the day the lookup runs.
''' </summary>
Public Class QueryRuleTests
    Implements IClassFixture(Of DemoDashboard)

    Public Sub New(ByVal Demo As DemoDashboard)
    End Sub

    Private Shared Function Recent() As Criteria()
        Return {ComponentTests.Line("CONTACT", "City", OperatorEnum.NotEqualTo, "Seattle"),
                New Criteria(LogicalOperator.And, 1, 1, ComponentTests.Line("CONTACT", "Create Date", OperatorEnum.OnOrAfter, Nothing).Column, OperatorEnum.OnOrAfter, ValueEnum.Last_30_Days)}
    End Function

    <Fact>
    Public Sub ASavedLookupReadsBackAsTheSameCriteria()
        Dim m As New IO.MemoryStream
        ACTGlobals.ACTApp.Lookups.SaveLookupCriteria(Recent, m)
        ' The query components keep the saved bytes as ASCII text, the byte-order mark included.
        Dim Read As Criteria() = Query.LoadFromXML(ACTGlobals.ACTApp, Text.Encoding.ASCII.GetString(m.ToArray))
        Assert.Equal(2, Read.Length)
        Assert.Equal({"City", "Create Date"}, Read.Select(Function(c) c.Column.DisplayName).ToArray)
        Assert.Equal(New OperatorEnum() {OperatorEnum.NotEqualTo, OperatorEnum.OnOrAfter}, Read.Select(Function(c) c.Operator).ToArray)
        Assert.Equal(New LogicalOperator() {LogicalOperator.None, LogicalOperator.And}, Read.Select(Function(c) c.LogicalOperator).ToArray)
        Assert.Equal("Seattle", Read(0).Value)
        Assert.Equal(ValueEnum.Last_30_Days, Read(1).Value)
        Assert.Equal(1, CInt(Read(1).LeftParentheses))
    End Sub

    <Fact>
    Public Sub ARelativeDateIsTheDateItStandsForToday()
        Dim Real As Criteria() = Query.GetRealDates(Recent)
        Assert.Equal("Seattle", Real(0).Value)
        Assert.Equal(Today.AddDays(-30), CDate(Real(1).Value))
        Assert.Equal(OperatorEnum.OnOrAfter, Real(1).Operator)
        ' ACT! itself refuses a lookup whose dates are still words.
        Assert.Throws(Of CriteriaValidationException)(Sub() ACTGlobals.ACTApp.Lookups.ValidateCriteria(Recent))
        ACTGlobals.ACTApp.Lookups.ValidateCriteria(Real)
    End Sub

    <Fact>
    Public Sub AContactQueryWithARelativeDateListsTheContactsOfThatRange()
        Dim Contacts As IDataComponent = ComponentTests.Saved(New ContactQueryInfo, "ContactQuery", Recent)
        Dim List As New ACTUltraListControl
        DemoDashboard.Show(Contacts, List)
        ' Created in the last 30 days, outside Seattle: Priya (30 days ago), James and Noah.
        Assert.Equal({"James Owens", "Noah Kim", "Priya Patel"}, DemoDashboard.Column(List, "Contact").OrderBy(Function(s) s).ToArray)
    End Sub

End Class
