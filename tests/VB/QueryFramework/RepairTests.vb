Imports Act.WelvoVia.QueryFramework

''' <summary>A query on a reporting view that lacks a column is mended by the maintenance procedures.</summary>
Public Class RepairTests
    Implements IClassFixture(Of DemoQueryEngine)

    Private ReadOnly Demo As DemoQueryEngine

    Public Sub New(ByVal Demo As DemoQueryEngine)
        Me.Demo = Demo
    End Sub

    <Fact>
    Public Sub UndefinedColumnIsMendedByRebuildingTheViews()
        Dim acdb As New ACTDB(Demo.ActFwk)
        ' The CONTACT view is replaced by one with only two columns, so SQL that uses the city
        ' column can no longer run against it.
        acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "DROP VIEW CONTACT; CREATE VIEW CONTACT AS SELECT CONTACTID, FULLNAME FROM TBL_CONTACT")
        Dim sql As String = Demo.Engine.BuildSQLFromQueryItems(Demo.Query("SELECT CONTACT.* FROM CONTACT", Demo.Line("CONTACT", "City", "Equals", "Boston")))

        Assert.Throws(Of UndefinedColumnNameException)(Function() Demo.Engine.ExecuteSQL(sql))

        ' After these two maintenance calls, the same SQL runs again and returns the two Boston
        ' contacts.
        Demo.Engine.FixKnownCustomTableIssues()
        Demo.Engine.RebuildOLEDBObjects()
        Assert.Equal(2, Demo.Engine.ExecuteSQL(sql).Rows.Count)
    End Sub
End Class
