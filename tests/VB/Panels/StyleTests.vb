Imports WelvoVia
Imports WelvoVia.ACTPanels

''' <summary>
''' The ACT! graph and KPI styles over ACT! data.
''' </summary>
Public Class StyleTests
    Implements IClassFixture(Of DemoDashboard)

    ''' <summary>
    ''' Every demo user, so users with no records appear with zero values.
    ''' </summary>
    Private Shared ReadOnly Everyone As String() = {"Admin User", "Maria Lopez", "Sam Carter"}

    Public Sub New(ByVal Demo As DemoDashboard)
    End Sub

    <Fact>
    Public Sub TheActivityKPIsCountEachUsersActivitiesOfAType()
        Dim Activities As New ActivityInfo With {.UserNames = Everyone}
        Dim KPI As New ACTUltraKPI
        KPI.KPIs = Activities.KPIs.Where(Function(k) k.Name = "# Call" OrElse k.Name = "# Meeting").ToList
        DemoDashboard.Show(Activities, KPI)
        ' KPITable gives each user's name followed by the KPI values in the order of the KPIs
        ' list, users separated by "; ": here the call count then the meeting count.
        Assert.Equal("Admin User 0 1; Maria Lopez 1 1; Sam Carter 0 0", DemoDashboard.KPITable(KPI))
    End Sub

    <Fact>
    Public Sub TheOpportunityKPIsCountAndTotalByStatusPerRecordManager()
        Dim Opportunities As New OpportunityInfo With {.UserNames = Everyone, .Process = "Standard Sales", .ShowOpen = True, .ShowWon = True, .ShowLost = True, .DateFrom = "Last 60 Days"}
        Dim KPI As New ACTUltraKPI
        ' The four values per user follow the order of Opportunities.KPIs, not the order of the
        ' names in this array.
        KPI.KPIs = Opportunities.KPIs.Where(Function(k) {"# of Opps", "$ Won Opps", "$ Weighted Open Opps", "Winning Ratio"}.Contains(k.Name)).ToList
        DemoDashboard.Show(Opportunities, KPI)
        ' Maria's open opportunity is left out of her winning ratio: one won, none lost.
        Assert.Equal("Admin User 0 0 0 0; Maria Lopez 2 15000 9720 100; Sam Carter 1 0 0 0", DemoDashboard.KPITable(KPI))
        ' ContainsData on the opportunity name matches every opportunity that has a name.
        Dim Query As IDataComponent = ComponentTests.Saved(New OpportunityQueryInfo, "OpportunityQuery", ComponentTests.Line("OPPORTUNITY", "Opportunity Name", Act.Framework.Lookups.OperatorEnum.ContainsData, Nothing))
        KPI = New ACTUltraKPI
        KPI.KPIs = Query.KPIs.Where(Function(k) k.Name = "Winning Ratio").ToList
        DemoDashboard.Show(Query, KPI)
        ' Only users who own records in the query's result appear, so a user with no opportunities
        ' is absent here.
        Assert.Equal("Maria Lopez 100; Sam Carter 0", DemoDashboard.KPITable(KPI))
    End Sub

    <Fact>
    Public Sub TheGraphGroupsTheRecordsByItsCategoryField()
        Dim Opportunities As New OpportunityInfo With {.UserNames = Everyone, .Process = "Standard Sales", .ShowOpen = True, .ShowWon = True, .ShowLost = True, .DateFrom = "Last 60 Days"}
        Dim Graph As New ACTGraphControl
        ' No CategoryField is set, so the graph uses its default category.
        DemoDashboard.Show(Opportunities, Graph)
        ' One series a record manager (the default category), counting his opportunities.
        Assert.Equal("Maria Lopez=2|Sam Carter=1", DemoDashboard.Series(Graph))
    End Sub

End Class
