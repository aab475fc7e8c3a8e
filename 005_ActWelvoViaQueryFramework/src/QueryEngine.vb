Imports System.Text
Imports System.IO
Imports Act.Framework
Imports System.Xml.Serialization

''' <summary>
''' Turns lists of query items into SQL text, into plain-English descriptions and into XML, and
''' reads that XML back. Each query item is bound to a table, a field and an operator. The operator
''' catalog is built once in the constructor. BaseQueries collects every base query found while
''' deserializing.
''' </summary>
Public Class QueryEngine

    Private _TableController As TableController
    ''' <summary>
    ''' Created on first read of BaseQueries. DeserializeBaseQueryOnly appends to it and skips any
    ''' name already present.
    ''' </summary>
    Private _BaseQueries As List(Of BaseQuery)
    ''' <summary>
    ''' Created on first read of Operators and filled by LoadOperators. DeserializeQueryItems
    ''' matches against it by operator name.
    ''' </summary>
    Private _Operators As List(Of QueryOperator)

    Public Sub New(ByVal ActFwk As ActFramework)

        ' The Catch rethrows unchanged, so if the table controller cannot be built the exception
        ' reaches the caller and no operators are loaded.
        Try
            TableController = New TableController(ActFwk)
        Catch ex As Exception
            Throw
        End Try

        ' LoadOperators only appends, so calling it again adds duplicates. Name lookups in
        ' DeserializeQueryItems take the first match, so duplicates would not change which
        ' operator is picked.
        LoadOperators()

    End Sub

    Public Property TableController() As TableController
        Get
            Return _TableController
        End Get
        Set(ByVal value As TableController)
            _TableController = value
        End Set
    End Property

    Public ReadOnly Property Operators() As List(Of QueryOperator)
        Get
            ' The list is created lazily, so this property never returns Nothing and LoadOperators
            ' can add to it straight away.
            If _Operators Is Nothing Then
                _Operators = New List(Of QueryOperator)
            End If
            Return _Operators
        End Get
    End Property

    Public ReadOnly Property BaseQueries() As List(Of BaseQuery)
        Get
            If _BaseQueries Is Nothing Then
                _BaseQueries = New List(Of BaseQuery)
            End If
            Return _BaseQueries
        End Get
    End Property


    ''' <summary>
    ''' Runs the listed stored procedures one after another against the connection string from
    ''' ACTDB. The first one that throws stops the sequence, and its exception is kept as the
    ''' InnerException of the wrapping exception.
    ''' </summary>
    Public Sub RebuildOLEDBObjects()
        Dim acdb As New ACTDB(TableController.ActFwk)
        Try
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_UPD_USER_COLUMNACCESS")
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_REPORT_MAKE_OLEDBFUNCTIONS")
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_REPORT_MAKE_OLEDBVIEWS")
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_REPORT_MAKE_OLEDBVIEWS_STATIC")
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_REPORT_MAKE_OLEDBVIEWS_SYNC")
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_REPORT_MAKE_OLEDBVIEWS_METADATA")
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_REPORT_UPDATE_KEYINDEX")
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "EXEC PRC_CREATE_CLR_GET_ACTIVITIES_OBJECTS")
        Catch ex As Exception
            Throw New Exception("There was a problem rebuilding OLEDB objects.  Please use ACTDiag to rebuild.", ex)
        End Try
    End Sub

    Public Sub FixKnownCustomTableIssues()
        Dim acdb As New ACTDB(TableController.ActFwk)
        Try
            ' Upper-cases the Name column of every row in TBL_SYSENTITY flagged ISCUSTOM = 1.
            acdb.CommandProcessor.ExecuteNonQuery(acdb.CommandLoader.ConnectionString, "UPDATE TBL_SYSENTITY SET NAME = UPPER(Name) WHERE ISCUSTOM = 1")
        Catch ex As Exception
            Throw New Exception("There was a problem fixing known issues.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the operator catalog. In Syntax, {0}.{1} forms a qualified column reference and {2}
    ''' is the compared value. For example, Equals with alias C, column CITY and value Boston
    ''' formats to C.CITY = 'Boston'. TextConversion is appended by BuildPlainTextFromQuery, with
    ''' {0} replaced by the item's value. ValidDataTypes lists SQL type names; Contains Data and
    ''' Does Not Contain Data hold "*" in place of specific types.
    ''' </summary>
    Public Sub LoadOperators()

        Dim op As New QueryOperator
        op.Name = "Contains Data"
        op.Syntax = "{0}.{1} IS NOT NULL"
        op.ValidDataTypes.Add("*")
        op.TextConversion = " contains data"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Does Not Contain Data"
        op.Syntax = "{0}.{1} IS NULL"
        op.ValidDataTypes.Add("*")
        op.TextConversion = " does not contain data"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Equals"
        ' Equals and the LIKE and date-comparison operators wrap {2} in quotes. DATEPART and the
        ' numeric comparisons insert {2} bare, so their values must already be numeric text.
        op.Syntax = "{0}.{1} = '{2}'"
        op.ValidDataTypes.Add("NVARCHAR")
        op.ValidDataTypes.Add("BIT")
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("NTEXT")
        op.TextConversion = " equals {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Contains"
        ' The % wildcards are placed around or beside {2} to give contains, starts-with and
        ' ends-with matching. For example, Starts With and value AB produce LIKE 'AB%'.
        op.Syntax = "{0}.{1} LIKE '%{2}%'"
        op.ValidDataTypes.Add("NVARCHAR")
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("DECIMAL")
        op.ValidDataTypes.Add("NTEXT")
        op.TextConversion = " contains {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Starts With"
        op.Syntax = "{0}.{1} LIKE '{2}%'"
        op.ValidDataTypes.Add("NVARCHAR")
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("DECIMAL")
        op.ValidDataTypes.Add("NTEXT")
        op.TextConversion = " starts with {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Ends With"
        op.Syntax = "{0}.{1} LIKE '%{2}'"
        op.ValidDataTypes.Add("NVARCHAR")
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("DECIMAL")
        op.ValidDataTypes.Add("NTEXT")
        op.TextConversion = " ends with {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "On or After"
        op.Syntax = "{0}.{1} >= '{2}'"
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = " is on or after {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "On or Before"
        op.Syntax = "{0}.{1} <= '{2}'"
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = " is on or before {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Day Equals"
        ' DATEPART pulls one part of the date out of the column: d for day, m for month, yy for
        ' year, hh, mi and s for time parts. That integer is then compared to the bare value.
        op.Syntax = "DATEPART(d, {0}.{1}) = {2}"
        op.ValidDataTypes.Add("DATE")
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        ' The date-part texts begin with "'s" because BuildPlainTextFromQuery has just written "
        ' field". The result reads, for example, "the contact's birth date field's day equals 5".
        op.TextConversion = "'s day equals {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Month Equals"
        op.Syntax = "DATEPART(m, {0}.{1}) = {2}"
        op.ValidDataTypes.Add("DATE")
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = "'s month equals {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Year Equals"
        op.Syntax = "DATEPART(yy, {0}.{1}) = {2}"
        op.ValidDataTypes.Add("DATE")
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = "'s year equals {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Hour Equals"
        op.Syntax = "DATEPART(hh, {0}.{1}) = {2}"
        op.ValidDataTypes.Add("TIME")
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = "'s hour equals {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Minute Equals"
        op.Syntax = "DATEPART(mi, {0}.{1}) = {2}"
        op.ValidDataTypes.Add("TIME")
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = "'s minute equals {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Second Equals"
        op.Syntax = "DATEPART(s, {0}.{1}) = {2}"
        op.ValidDataTypes.Add("TIME")
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = "'s second equals {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Within Last (Days)"
        ' GETUTCDATE() - {2} subtracts whole days from the current UTC time in SQL Server. With
        ' {2} = 7 the column must fall between seven days ago and now. Note that {0}.{1} appears
        ' twice in this pattern.
        op.Syntax = "{0}.{1} <= GETUTCDATE() AND {0}.{1} >= GETUTCDATE() - {2}"
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = " is within the last {0} days"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Within Next (Days)"
        op.Syntax = "{0}.{1} >= GETUTCDATE() AND {0}.{1} <= GETUTCDATE() + {2}"
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = " is within the next {0} days"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Older Than (Days)"
        ' This has the opposite sense to Within Last: only dates at least {2} days before the
        ' current UTC time match.
        op.Syntax = "{0}.{1} <= GETUTCDATE() - {2}"
        op.ValidDataTypes.Add("DATETIME")
        op.ValidDataTypes.Add("SMALLDATETIME")
        op.TextConversion = " is older than {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Greater Than"
        op.Syntax = "{0}.{1} > {2}"
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("DECIMAL")
        op.TextConversion = " is greater than {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Less Than"
        op.Syntax = "{0}.{1} < {2}"
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("DECIMAL")
        op.TextConversion = " is less than {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Greater Than Or Equal"
        op.Syntax = "{0}.{1} >= {2}"
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("DECIMAL")
        op.TextConversion = " is greater than or equal to {0}"
        Operators.Add(op)

        op = New QueryOperator
        op.Name = "Less Than or Equal"
        op.Syntax = "{0}.{1} <= {2}"
        op.ValidDataTypes.Add("INT")
        op.ValidDataTypes.Add("DECIMAL")
        op.TextConversion = " is less than or equal to {0}"
        Operators.Add(op)

    End Sub

    ''' <summary>
    ''' Produces two XML blocks joined by CRLF: the base query first, then the item list, each with
    ''' its declaration removed. DeserializeQueryItems splits the text at "&lt;ArrayOfQueryItem ",
    ''' so the second block must begin with that tag. An invalid query shows a message box and
    ''' returns an empty string.
    ''' </summary>
    Public Function SerializeQueryItems(ByVal QueryItems As QueryItemsList) As String
        If QueryItems.IsQueryValid Then
            Dim xs As XmlSerializer = New XmlSerializer(GetType(BaseQuery))
            Dim text As New StringBuilder
            Dim textWriter As New StringWriter(text) With {.NewLine = vbCrLf}
            xs.Serialize(textWriter, QueryItems.BaseQuery)
            ' StringWriter reports UTF-16, so the declaration is written with that encoding and
            ' removed here. Remove(0, 2) then drops the CRLF that followed it, leaving the text
            ' starting at the root element.
            text.Replace("<?xml version=""1.0"" encoding=""utf-16""?>", "")
            text.Remove(0, 2)

            ' The extra types let the serializer handle the Table, Field and BaseQuery objects
            ' reachable from each item.
            xs = New XmlSerializer(GetType(QueryItemsList), New Type() {GetType(QueryItem), GetType(Table), GetType(Field), GetType(BaseQuery)})
            Dim text2 As New StringBuilder
            Dim textWriter2 As New StringWriter(text2) With {.NewLine = vbCrLf}
            xs.Serialize(textWriter2, QueryItems)
            ' IndexOf finds the end of the declaration, and the +3 removes that ">" plus the CRLF
            ' after it. For example, if ">" is at index 38, the first 41 characters are dropped.
            text2.Remove(0, text2.ToString.IndexOf(">") + 3)   'Get rid of XML header

            Return text.ToString & vbCrLf & text2.ToString
        Else
            MsgBox("Your query is invalid.  Make sure it is complete before trying to save it.", MsgBoxStyle.Exclamation, "Validation")
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Rebuilds each saved item against live objects. The table comes from TableController by
    ''' provider view name, and the field comes from that table by display name. The operator is
    ''' swapped for the engine's instance with the same Name, so Syntax and TextConversion come from
    ''' LoadOperators rather than the file. If no name matches, Operator keeps whatever a new
    ''' QueryItem holds. Text without the "&lt;ArrayOfQueryItem " marker throws here.
    ''' </summary>
    Public Function DeserializeQueryItems(ByVal XML As String) As QueryItemsList

        Dim result As QueryItemsList = DeserializeQueryItemsOnly(XML)
        If result Is Nothing Then Throw New Exception("The saved query does not contain any query items.")
        ' Parsing the base query also registers it in BaseQueries when its name is new.
        Dim baseQuery As BaseQuery = DeserializeBaseQueryOnly(XML)

        Dim results As New QueryItemsList
        For Each c As QueryItem In result
            Dim tempItem As New QueryItem
            With tempItem
                .Table = New QueryTable With {.Table = TableController.GetTable(c.Table.Table.ProviderViewName), .TableAlias = c.Table.TableAlias}
                .Field = .Table.Table.GetField(c.Field.DisplayName)
                .Index = c.Index
                .LParenthesis = c.LParenthesis
                .RParenthesis = c.RParenthesis
                .NextOperation = c.NextOperation
                .Not = c.Not
                .Value = c.Value

                'Preserve model data, e.g. format strings
                For Each o As QueryOperator In Me.Operators
                    If o.Name = c.Operator.Name Then
                        .Operator = o
                        Exit For
                    End If
                Next
            End With
            results.Add(tempItem)
        Next

        results.BaseQuery = baseQuery

        Return results
    End Function

    Private Function DeserializeQueryItemsOnly(ByVal XML As String) As QueryItemsList
        Dim index As Integer = XML.IndexOf("<ArrayOfQueryItem ")
        If Not index = -1 Then
            ' Everything from the marker to the end of the text is the item list written by
            ' SerializeQueryItems.
            Dim XMLQueryItems As String = XML.Substring(index, XML.Length - index)
            Dim reader As XmlSerializer = New XmlSerializer(GetType(QueryItemsList), New Type() {GetType(QueryItem), GetType(Table), GetType(Field)})
            Dim textReader As TextReader = New StringReader(XMLQueryItems)
            Return reader.Deserialize(textReader)
        Else
            Return Nothing
        End If
    End Function

    Private Function DeserializeBaseQueryOnly(ByVal XML As String) As BaseQuery
        Dim index As Integer = XML.IndexOf("<ArrayOfQueryItem ")
        If Not index = -1 Then
            ' Everything before the marker is the base query block.
            Dim XMLBaseQuery As String = XML.Substring(0, index)
            Dim readerBaseQuery As XmlSerializer = New XmlSerializer(GetType(BaseQuery))
            Dim textReaderBaseQuery As TextReader = New StringReader(XMLBaseQuery)
            Dim result As BaseQuery = readerBaseQuery.Deserialize(textReaderBaseQuery)

            Dim exists As Boolean = False
            ' Compares by Name only. The caller always receives the freshly parsed object, even
            ' when an entry with the same name is already cached.
            For Each query As BaseQuery In BaseQueries
                If result.Name = query.Name Then exists = True
            Next

            If Not exists Then BaseQueries.Add(result)

            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads the whole file and passes it to DeserializeQueryItems. Exceptions are rethrown
    ''' unchanged, and Finally closes the reader on both success and failure.
    ''' </summary>
    Public Function LoadQueryItemsFromFile(ByVal FileName As String) As QueryItemsList
        Dim XML As String = ""

        LoadQueryItemsFromFile = Nothing
        Dim reader As StreamReader = Nothing
        Try
            reader = New StreamReader(FileName)
            XML = reader.ReadToEnd()
            LoadQueryItemsFromFile = DeserializeQueryItems(XML)
        Catch ex As Exception
            Throw
        Finally
            If Not reader Is Nothing Then reader.Close()
        End Try
        Return LoadQueryItemsFromFile
    End Function

    Public Overloads Function BuildSQLFromQueryItems(ByVal QueryItems As QueryItemsList) As String
        ' An empty string, not an exception, is returned when QueryTools rejects the base SQL for
        ' this database.
        If Not QueryTools.IsSQLValidForThisDatabase(Me, QueryItems.BaseQuery.QuerySQL) Then Return ""
        ' This changes the caller's list; empty items are gone before validation and before the
        ' loop below.
        QueryItems.RemoveEmptyQueryItems()
        If QueryItems.IsQueryValid() Then
            If Not QueryItems.AreParenthesisBalanced() Then Throw New Exception("Parenthesis are not balanced.  Make sure you have an equal number of left and right parenthesis.")
            Dim SQL As New StringBuilder
            ' The base SQL is upper-cased before the conditions are appended, so the item snippets
            ' and any ReturnSQL wrapper keep their own case.
            SQL.Append(QueryItems.BaseQuery.QuerySQL.ToUpper)

            If QueryItems.Count > 0 Then
                Dim counter As Integer = 0
                ' If the base SQL already has a WHERE clause, the item conditions are wrapped as
                ' AND ( … ). Because the test is a plain substring search on the upper-cased text,
                ' any WHERE anywhere in it takes this branch. For example, "SELECT * FROM V WHERE
                ' X=1" plus items A (with OR) and B gives "… WHERE X=1 AND (A OR B)".
                If UCase(QueryItems.BaseQuery.QuerySQL).Contains("WHERE") Then
                    SQL.Append(" AND (")
                Else
                    SQL.Append(" WHERE ")
                End If
                For Each Item As QueryItem In QueryItems
                    counter += 1
                    Dim snippet As String = Item.SQL
                    If snippet <> "" Then
                        ' The connector is chosen by position: every item except the last in the
                        ' list is followed by its own NextOperation.
                        If counter <> QueryItems.Count Then
                            snippet &= String.Format(" {0} ", Item.NextOperation)
                        End If
                        SQL.Append(snippet)
                    End If
                Next
                If UCase(QueryItems.BaseQuery.QuerySQL).Contains("WHERE") Then SQL.Append(")")
            End If

            Dim returnString As String = ""
            If Not String.IsNullOrEmpty(QueryItems.BaseQuery.ReturnSQL) Then
                ' ReturnSQL is a format string whose {0} receives the whole built SELECT, letting
                ' a saved query wrap it in outer SQL.
                returnString = String.Format(QueryItems.BaseQuery.ReturnSQL, SQL.ToString())
            Else
                returnString = SQL.ToString
            End If

            ' Runs last, so it sees the final text after any ReturnSQL wrapping.
            returnString = QueryTools.ConvertSelectStarFieldsToNormalFields(Me, returnString)

            Return returnString

        Else
            Throw New Exception("Your query is not valid.")
        End If
    End Function

    Public Function ExecuteSQL(ByVal SQL As String) As DataTable
        Try
            ' The Catch only rethrows, so data errors reach the caller unchanged.
            Return TableController.OLEDB.GetData(SQL)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Writes an English sentence for the query, or an empty string if the query is invalid. Each
    ''' item after the first is introduced by the previous item's NextOperation in lower case. For
    ''' example, "You are viewing Contacts where the contact's city field equals Boston and the …".
    ''' </summary>
    Public Overloads Function BuildPlainTextFromQuery(ByVal QueryItems As QueryItemsList) As String
        Dim counter As Integer = 0
        Dim result As New StringBuilder

        If QueryItems.IsQueryValid Then

            result.Append("You are viewing " & QueryItems.BaseQuery.Name)

            ' Empty items are removed only after validation here, the opposite order to
            ' BuildSQLFromQueryItems; the caller's list is changed either way.
            QueryItems.RemoveEmptyQueryItems()

            If QueryItems.Count > 0 Then
                result.Append(" where the ")
            End If

            Dim lastNextOperation As String = ""

            For Each Item As QueryItem In QueryItems
                If counter > 0 Then
                    result.Append(" ")
                    result.Append(lastNextOperation)
                    result.Append(" the ")
                End If

                result.Append(Item.LParenthesis)
                result.Append(Item.Table.TableAlias.ToLower)
                result.Append("'s ")
                result.Append(Item.Field.DisplayName.ToLower)
                result.Append(" field")

                ' The negation is written before the operator text, giving for example "city field
                ' (not) equals Boston".
                If Item.Not Then
                    result.Append(" (not)")
                End If

                ' The operator's TextConversion supplies the wording, with {0} replaced by the
                ' item's raw value.
                result.Append(String.Format(Item.Operator.TextConversion, Item.Value))
                result.Append(Item.RParenthesis)

                lastNextOperation = Item.NextOperation.ToLower

                counter += 1
            Next

        End If

        Return result.ToString
    End Function

End Class
