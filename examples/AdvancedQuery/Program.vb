' The query library's example program: logs on to an ACT! database, gives the query engine its base
' queries and shows the AdvancedQuery dialog; on OK it prints the query in words and its SQL.
'     mono AdvancedQueryExample.exe /f<database .pad> /u<user> /p<password>
Imports Act.Framework
Imports Act.WelvoVia.QueryFramework
Imports Act.WelvoVia.AdvancedQuery

Module Program

    Public Sub Main(ByVal args() As String)
        ' Each argument counts by its prefix alone, and a later one with the same prefix replaces
        ' an earlier one. For example, "/fDemo.pad" gives pad "Demo.pad". A value that is not
        ' given stays "", which goes to LogOn as it is.
        Dim pad As String = "", user As String = "", password As String = ""
        For Each arg As String In args
            If arg.StartsWith("/f") Then pad = arg.Substring(2)
            If arg.StartsWith("/u") Then user = arg.Substring(2)
            If arg.StartsWith("/p") Then password = arg.Substring(2)
        Next

        Dim ActFwk As New ActFramework
        Try
            ' Any failure, such as a missing file or a wrong password, is printed and ends the
            ' process with exit code 1 before any window opens.
            ActFwk.LogOn(pad, user, password)
        Catch ex As Exception
            Console.Error.WriteLine("Could not log on to " & pad & ": " & ex.Message)
            Environment.Exit(1)
        End Try

        ' Must run before the first control is created to take effect.
        Application.EnableVisualStyles()
        Dim engine As New QueryEngine(ActFwk)
        AddBaseQuery(engine, "Contacts", "Every contact in the database.", "SELECT CONTACT.* FROM CONTACT")
        AddBaseQuery(engine, "Companies", "Every company in the database.", "SELECT COMPANY.* FROM COMPANY")
        AddBaseQuery(engine, "Contacts and Companies", "Contacts with the company they work for.", "SELECT CONTACT.*, COMPANY.* FROM CONTACT INNER JOIN COMPANY ON CONTACT.COMPANYID = COMPANY.COMPANYID")
        ' GROUP is a reserved word in SQL, so the table name is quoted; the doubled quotes in the
        ' VB string give "GROUP".
        AddBaseQuery(engine, "Groups", "Every group in the database.", "SELECT ""GROUP"".* FROM ""GROUP""")
        ' Open activities are those whose ISCLEARED flag is 0.
        AddBaseQuery(engine, "Open Activities", "Activities that have not been cleared.", "SELECT ACTIVITY.* FROM ACTIVITY WHERE ACTIVITY.ISCLEARED = 0")
        AddBaseQuery(engine, "Histories", "Every history in the database.", "SELECT HISTORY.* FROM HISTORY")
        AddBaseQuery(engine, "Notes", "Every note in the database.", "SELECT NOTE.* FROM NOTE")
        AddBaseQuery(engine, "Opportunities", "Every opportunity in the database.", "SELECT OPPORTUNITY.* FROM OPPORTUNITY")

        Dim dialog As New AdvancedQuery(engine)
        ' Both prints read the same QueryItems, first in words, then as SQL. On cancel nothing is
        ' printed.
        If dialog.ShowDialog() = DialogResult.OK Then
            Console.WriteLine(engine.BuildPlainTextFromQuery(dialog.QueryItems))
            Console.WriteLine(engine.BuildSQLFromQueryItems(dialog.QueryItems))
        End If
        ' Reached on both OK and cancel, but not after a failed log-on, because Environment.Exit
        ' ends the process.
        ActFwk.LogOff()
    End Sub

    Private Sub AddBaseQuery(ByVal engine As QueryEngine, ByVal Name As String, ByVal Description As String, ByVal SQL As String)
        ' QuerySQL and FinalSQL get the same SQL, so a base query's text is used unchanged in
        ' both.
        engine.BaseQueries.Add(New BaseQuery With {.Name = Name, .Description = Description, .QuerySQL = SQL, .FinalSQL = SQL})
    End Sub

End Module
