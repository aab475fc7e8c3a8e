' Stand-in for ACT!'s data layer (Act.Data): the session's CommandLoader names the database and the
' CommandProcessor runs raw SQL on it. The database is one SQLite file (see Demo/Demo.sql). The T-SQL
' that callers send is translated first (DATEPART, GETUTCDATE/GETDATE with day arithmetic, TOP n, dates
' written as text in the current culture, 'True'/'False' for bits, dbo.), errors are reported in SQL
' Server's words, and EXEC of the reporting maintenance procedures rebuilds the reporting views
' (ACT_TABLES, ACT_COLUMNS, ACT_PRIMARY_KEYS and one view per entity) from the metadata tables.
Imports System.Data
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

<Assembly: InternalsVisibleTo("MakeDemo")>

Namespace Act.Data

    Public Class CommandLoader
        Friend Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Public ReadOnly Property ConnectionString As String
    End Class

    Public Class ProcessorException
        Inherits Exception

        Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
            MyBase.New(Message, InnerException)
        End Sub
    End Class

    Public Class CommandProcessor
        Friend Sub New()
        End Sub

        Public Function ExecuteNonQuery(ByVal ConnectionString As String, ByVal SQL As String) As Integer
            If ReportingViews.RunProcedure(ConnectionString, SQL) Then Return -1
            Return SqlFile.Execute(ConnectionString, TSql.Translate(SQL))
        End Function

        Public Sub Execute(ByVal ConnectionString As String, ByVal SQL As String, ByVal TableName As String, ByVal DataSet As DataSet)
            Dim table As New DataTable
            If Not ReportingViews.RunProcedure(ConnectionString, SQL) Then table = SqlFile.Query(ConnectionString, TSql.Translate(SQL))
            table.TableName = TableName
            If DataSet.Tables.Contains(TableName) Then DataSet.Tables.Remove(TableName)
            DataSet.Tables.Add(table)
        End Sub
    End Class

    ''' <summary>Opens the database file and runs SQL with values as parameters @p0, @p1...</summary>
    Friend Module SqlFile
        Public Function ConnectionStringFor(ByVal FileName As String) As String
            Return "Data Source=" & FileName & ";Version=3;FailIfMissing=True;Default Timeout=30"
        End Function

        Public Function Query(ByVal ConnectionString As String, ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
            Dim table As New DataTable
            Using cn As New SqliteConnection(ConnectionString), cmd As SqliteCommand = Command(cn, SQL, Values), da As New SqliteDataAdapter(cmd)
                Try
                    da.Fill(table)
                    table.ExtendedProperties("ConnectionString") = ConnectionString
                Catch ex As SqliteException
                    Throw Translated(ex)
                End Try
            End Using
            Return table
        End Function

        Public Function Execute(ByVal ConnectionString As String, ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
            Using cn As New SqliteConnection(ConnectionString), cmd As SqliteCommand = Command(cn, SQL, Values)
                Try
                    cn.Open()
                    Return cmd.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw Translated(ex)
                End Try
            End Using
        End Function

        Private Function Command(ByVal cn As SqliteConnection, ByVal SQL As String, ByVal Values() As Object) As SqliteCommand
            Dim cmd As New SqliteCommand(SQL, cn)
            For i As Integer = 0 To Values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>SQLite's messages in the words of ACT!'s SQL Server, which callers test for.</summary>
        Private Function Translated(ByVal ex As SqliteException) As ProcessorException
            Dim m As Match = Regex.Match(ex.Message, "no such (column|table): ([^\s]+)")
            If m.Success AndAlso m.Groups(1).Value = "column" Then Return New ProcessorException("Invalid column name '" & m.Groups(2).Value & "'.", ex)
            If m.Success Then Return New ProcessorException("Invalid object name '" & m.Groups(2).Value & "'.", ex)
            Return New ProcessorException(ex.Message.Replace("SQLite error" & vbLf, ""), ex)
        End Function
    End Module

    ''' <summary>The T-SQL idioms callers send, written for SQLite.</summary>
    Friend Module TSql
        Public Function Translate(ByVal SQL As String) As String
            SQL = Regex.Replace(SQL, "^\s*EXEC(UTE)?\s+(\w+)\s*;?\s*$", "SELECT * FROM $2", RegexOptions.IgnoreCase)
            SQL = Regex.Replace(SQL, "\bDATEPART\s*\(\s*(\w+)\s*,\s*([^()]*)\)", AddressOf DatePart, RegexOptions.IgnoreCase)
            SQL = Regex.Replace(SQL, "\bGETUTCDATE\(\)\s*([-+])\s*(\d+(\.\d+)?)", "datetime('now', '$1$2 days')", RegexOptions.IgnoreCase)
            SQL = Regex.Replace(SQL, "\bGETDATE\(\)\s*([-+])\s*(\d+(\.\d+)?)", "datetime('now', 'localtime', '$1$2 days')", RegexOptions.IgnoreCase)
            SQL = Regex.Replace(SQL, "\bGETUTCDATE\(\)", "datetime('now')", RegexOptions.IgnoreCase)
            SQL = Regex.Replace(SQL, "\bGETDATE\(\)", "datetime('now', 'localtime')", RegexOptions.IgnoreCase)
            SQL = Regex.Replace(SQL, "\bdbo\.", "", RegexOptions.IgnoreCase)
            SQL = Regex.Replace(SQL, "'((?:[^']|'')*)'", AddressOf Literal)
            Dim top As Match = Regex.Match(SQL, "^\s*SELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If top.Success Then SQL = "SELECT " & top.Groups(1).Value & SQL.Substring(top.Length) & " LIMIT " & top.Groups(2).Value
            Return SQL
        End Function

        Private Function DatePart(ByVal m As Match) As String
            Dim format As String
            Select Case m.Groups(1).Value.ToLower
                Case "d", "dd", "day" : format = "%d"
                Case "m", "mm", "month" : format = "%m"
                Case "yy", "yyyy", "year" : format = "%Y"
                Case "hh", "hour" : format = "%H"
                Case "mi", "n", "minute" : format = "%M"
                Case "s", "ss", "second" : format = "%S"
                Case Else : Return m.Value
            End Select
            Return String.Format("CAST(strftime('{0}', {1}) AS INTEGER)", format, m.Groups(2).Value)
        End Function

        ''' <summary>
        ''' SQL Server reads a date written in the current culture and 'True'/'False' as a bit; the
        ''' database keeps dates as 'yyyy-MM-dd HH:mm:ss' text and bits as 0/1.
        ''' </summary>
        Private Function Literal(ByVal m As Match) As String
            Dim text As String = m.Groups(1).Value
            Dim d As Date
            If text.Equals("True", StringComparison.OrdinalIgnoreCase) Then Return "1"
            If text.Equals("False", StringComparison.OrdinalIgnoreCase) Then Return "0"
            If Regex.IsMatch(text, "^\d{1,4}[-/.]\d{1,2}[-/.]\d{1,4}( \d{1,2}:\d{2}(:\d{2})?( ?[AaPp][Mm])?)?$") AndAlso
                Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
                Return "'" & d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
            End If
            Return m.Value
        End Function
    End Module

    ''' <summary>The reporting maintenance procedures: EXEC name rebuilds the views they own.</summary>
    Friend Module ReportingViews
        Private Const TablesView As String = "CREATE VIEW ACT_TABLES AS SELECT NAME AS Provider_ViewName, DISPLAYNAME AS DisplayName, DESCRIPTION AS Description, ISDISPLAYED AS IsDisplayed FROM TBL_SYSENTITY"
        Private Const KeysView As String = "CREATE VIEW ACT_PRIMARY_KEYS AS SELECT NAME AS Table_Name, KEYCOLUMN AS Column_Name, 1 AS Ordinal FROM TBL_SYSENTITY"
        Private Const ColumnsView As String = "CREATE VIEW ACT_COLUMNS AS SELECT ENTITYNAME AS Provider_ViewName, DISPLAYNAME AS DisplayName, ACTDATATYPE AS ActDataType, PHYDATATYPE AS PhyDataType, FUNCTIONCOLUMN AS FunctionColumn, TABLENAME || '.' || COLUMNNAME AS Physical_Column, COALESCE(REFENTITY, ENTITYNAME) AS ViewName FROM TBL_SYSFIELD ORDER BY FIELDID"

        ''' <summary>Runs SQL of the form EXEC name; False when SQL is no EXEC.</summary>
        Public Function RunProcedure(ByVal ConnectionString As String, ByVal SQL As String) As Boolean
            Dim m As Match = Regex.Match(SQL, "^\s*EXEC(UTE)?\s+(\w+)\s*;?\s*$", RegexOptions.IgnoreCase)
            If Not m.Success Then Return False
            Select Case m.Groups(2).Value.ToUpper
                Case "PRC_REPORT_MAKE_OLEDBVIEWS"
                    MakeEntityViews(ConnectionString)
                Case "PRC_REPORT_MAKE_OLEDBVIEWS_METADATA"
                    SqlFile.Execute(ConnectionString, "DROP VIEW IF EXISTS ACT_TABLES; DROP VIEW IF EXISTS ACT_PRIMARY_KEYS; DROP VIEW IF EXISTS ACT_COLUMNS; " &
                                    TablesView & "; " & KeysView & "; " & ColumnsView)
                Case "PRC_UPD_USER_COLUMNACCESS", "PRC_REPORT_MAKE_OLEDBFUNCTIONS", "PRC_REPORT_MAKE_OLEDBVIEWS_STATIC",
                     "PRC_REPORT_MAKE_OLEDBVIEWS_SYNC", "PRC_REPORT_UPDATE_KEYINDEX", "PRC_CREATE_CLR_GET_ACTIVITIES_OBJECTS"
                    ' These keep column rights, reporting functions, sync views, key indexes and CLR
                    ' objects, none of which this database has: there is nothing to rebuild.
                Case Else
                    ' A procedure that returns rows is a view of its name: the query reads it.
                    If SqlFile.Query(ConnectionString, "SELECT name FROM sqlite_master WHERE type = 'view' AND name = @p0 COLLATE NOCASE", m.Groups(2).Value).Rows.Count > 0 Then Return False
                    Throw New ProcessorException("Could not find stored procedure '" & m.Groups(2).Value & "'.", Nothing)
            End Select
            Return True
        End Function

        ''' <summary>One view per entity: its fields' TABLENAME.COLUMNNAME AS FUNCTIONCOLUMN.</summary>
        Private Sub MakeEntityViews(ByVal ConnectionString As String)
            Dim sql As New StringBuilder
            For Each entity As DataRow In SqlFile.Query(ConnectionString, "SELECT NAME, COALESCE(VIEWFROM, TABLENAME) AS VIEWFROM FROM TBL_SYSENTITY").Rows
                Dim columns As New List(Of String)
                For Each f As DataRow In SqlFile.Query(ConnectionString, "SELECT TABLENAME, COLUMNNAME, FUNCTIONCOLUMN FROM TBL_SYSFIELD WHERE ENTITYNAME = @p0 ORDER BY FIELDID", entity("NAME")).Rows
                    columns.Add(String.Format("""{0}"".""{1}"" AS ""{2}""", f("TABLENAME"), f("COLUMNNAME"), f("FUNCTIONCOLUMN")))
                Next
                sql.AppendFormat("DROP VIEW IF EXISTS ""{0}""; ", entity("NAME"))
                If columns.Count > 0 Then sql.AppendFormat("CREATE VIEW ""{0}"" AS SELECT {1} FROM {2}; ", entity("NAME"), String.Join(", ", columns), entity("VIEWFROM"))
            Next
            SqlFile.Execute(ConnectionString, sql.ToString)
        End Sub
    End Module

End Namespace
