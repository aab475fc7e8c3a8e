''' <summary>
''' Static helpers that pick SQL text apart by plain string search rather than a parser.
''' GetTablesFromQuery cuts the FROM clause into table strings, GetQueryTablesFromSQL resolves them
''' through QueryEngine.TableController into aliased QueryTable objects, and GetFieldsFromQuery
''' matches the select list against those tables. IsSQLValidForThisDatabase and
''' ConvertSelectStarFieldsToNormalFields build on that chain, while the other methods rewrite the
''' select list and keep the text from "FROM" onwards. The parsing expects FROM, WHERE, AS and ON to
''' stand between single spaces.
''' </summary>
Public Class QueryTools
    Public Shared Function GetTablesFromQuery(ByVal SQL As String) As String()
        If String.IsNullOrEmpty(SQL) Then
            Return New String() {}
        End If

        Dim Tables As New ArrayList
        Dim SQLFrom As String
        Dim EndIndex As Integer = 0
        Dim StartIndex As Integer = 0
        Dim Length As Integer

        ' Everything is upper-cased before searching, so the returned names, and the names later
        ' passed to TableController.GetTable, are upper case.
        SQL = UCase(SQL)
        SQL = SQL.Replace("DBO.", "")

        If SQL.Contains(" FROM ") Then
            ' Adding 5 lands on the space after FROM, which the Trim below removes; without " FROM
            ' " the result is an empty array.
            StartIndex = SQL.IndexOf(" FROM ") + 5
            ' Only the text up to " WHERE " is taken as the table list; without a WHERE, the rest
            ' of the statement is used.
            If SQL.Contains(" WHERE ") Then
                EndIndex = SQL.IndexOf(" WHERE ")
                Length = EndIndex - StartIndex
                SQLFrom = SQL.Substring(StartIndex, Length)
            Else
                SQLFrom = SQL.Substring(StartIndex)
            End If

            SQLFrom = Trim(SQLFrom)

            StartIndex = 0
            EndIndex = SQLFrom.Length - 1

            If SQLFrom.Contains("JOIN") Then
                Dim TableString As String = ""
                ' Each pass takes the text before the next JOIN as one table, strips the join-type
                ' words and any ON condition, and removes brackets, double quotes and line breaks.
                ' A AS X INNER JOIN B ON X.ID = B.ID yields A AS X and B.
                Do
                    EndIndex = SQLFrom.IndexOf("JOIN")
                    If EndIndex >= 0 Then
                        TableString = SQLFrom.Substring(StartIndex, EndIndex)
                        SQLFrom = Trim(SQLFrom.Substring(EndIndex + 4))
                    Else
                        TableString = SQLFrom
                        SQLFrom = ""
                    End If

                    TableString = TableString.Replace("LEFT", "").Replace("RIGHT", "").Replace("OUTER", "").Replace("INNER", "")
                    TableString = Trim(TableString)

                    If TableString.Contains(" ON ") Then
                        Dim TableName As String = ""
                        TableString = TableString.Substring(0, TableString.IndexOf(" ON "))
                        TableName = TableString.Replace("[", "").Replace("]", "").Replace("""", "").Replace(vbCr, "").Replace(vbLf, "")
                        Tables.Add(TableName)
                    Else
                        Tables.Add(TableString.Replace("[", "").Replace("]", "").Replace("""", "").Replace(vbCr, "").Replace(vbLf, ""))
                    End If
                Loop While SQLFrom.Length <> 0
            Else
                Tables.Add(SQLFrom.Replace("[", "").Replace("]", "").Replace("""", "").Replace(vbCr, "").Replace(vbLf, ""))
            End If
        End If

        Return CType(Tables.ToArray(GetType(String)), String())
    End Function

    Public Shared Function GetQueryTablesFromSQL(ByVal QueryEngine As QueryEngine, ByVal SQL As String) As List(Of QueryTable)
        If QueryEngine Is Nothing OrElse String.IsNullOrEmpty(SQL) Then
            Return New List(Of QueryTable)
        End If

        Dim QueryTables As New List(Of QueryTable)
        Dim Tables() As String = GetTablesFromQuery(SQL)

        For Each TN As String In Tables
            Dim T As Table
            Dim [Alias] As String = ""

            If TN.Contains(" AS ") Then
                ' A piece containing " AS " is looked up by the name before it and keeps the text
                ' after it as the alias; without one, the alias is the table's ProviderViewName.
                ' Tables the controller cannot find are left out.
                T = QueryEngine.TableController.GetTable(Trim(TN.Substring(0, TN.IndexOf(" AS "))))
                [Alias] = Trim(TN.Substring(TN.IndexOf(" AS ") + 4))
            Else
                T = QueryEngine.TableController.GetTable(TN)
                If Not T Is Nothing Then
                    [Alias] = T.ProviderViewName
                End If
            End If

            If Not T Is Nothing Then
                Dim QT As New QueryTable
                QT.Table = T
                QT.TableAlias = [Alias]
                QueryTables.Add(QT)
            End If
        Next
        Return QueryTables
    End Function

    Public Shared Function IsSQLValidForThisDatabase(ByVal QueryEngine As QueryEngine, ByVal SQL As String) As Boolean
        ' Any exception during parsing or lookup ends in False; for example, a field the table
        ' cannot resolve leaves a Nothing Field, and reading its DisplayName throws.
        Dim IsInvalid As Boolean = False
        Try
            Dim Tables() As String = GetTablesFromQuery(SQL)

            For Each TN As String In Tables
                Dim T As Table
                If TN.Contains(" AS ") Then
                    T = QueryEngine.TableController.GetTable(Trim(TN.Substring(0, TN.IndexOf(" AS "))))
                Else
                    T = QueryEngine.TableController.GetTable(TN)
                End If

                If T Is Nothing Then
                    Return False
                End If

                ' The select list is parsed again for each table. Only fields whose table shares
                ' this table's ProviderViewName are checked, and each of them must be found by its
                ' DisplayName.
                For Each QF As QueryField In GetFieldsFromQuery(QueryEngine, SQL)
                    If QF.QueryTable.Table.ProviderViewName = T.ProviderViewName Then
                        Dim F As Field = T.GetField(QF.Field.DisplayName)
                        If F Is Nothing Then
                            Return False
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            IsInvalid = True
        End Try
        Return Not IsInvalid
    End Function

    Public Shared Function GetFieldsFromQuery(ByVal QueryEngine As QueryEngine, ByVal SQL As String) As List(Of QueryField)
        Dim QueryFields As New List(Of QueryField)
        Dim Fields() As String

        Dim QueryTables As List(Of QueryTable) = GetQueryTablesFromSQL(QueryEngine, SQL)

        SQL = UCase(SQL)
        ' SELECT and DISTINCT are removed from the text before " FROM ", and the rest is split on
        ' commas; a statement without " FROM " makes Substring throw.
        Dim SelectFields As String = Trim(SQL.Substring(0, SQL.IndexOf(" FROM ")).Replace("SELECT", "").Replace("DISTINCT", "").ToUpper)

        Dim SQLFrom As String = Trim(SQL.Substring(SQL.IndexOf(" FROM ")))

        Fields = SelectFields.Split(New Char() {","c})
        For Each Field As String In Fields
            Dim FieldDescription As String = Trim(Field)
            Field = Trim(Field).Replace("""", "")
            ' Only three shapes produce fields: table.* expands to every field of that table, a
            ' dotted column with AS keeps its alias, and a plain dotted column gets none. A bare
            ' *, an undotted column, or a table alias matching no table is skipped.
            If Field.Contains("*") Then
                'could be * or tablename.*
                If Field.Contains(".") Then
                    Dim TableAlias As String = Field.Substring(0, Field.IndexOf(".")).Replace("""", "")
                    Dim FoundTable As QueryTable = QueryTables.Find(Function(qt) qt.TableAlias.ToUpper = TableAlias.ToUpper)

                    If Not FoundTable Is Nothing Then
                        For Each f As Field In FoundTable.Table.Fields
                            Dim qf As New QueryField
                            qf.QueryTable = FoundTable
                            qf.Field = f
                            QueryFields.Add(qf)
                        Next
                    End If
                End If
            ElseIf Field.Contains(" AS ") Then
                'could have period or not
                If Field.Contains(".") Then
                    'there is a period so there has to be a Table aliased with the Field.FunctionColumn
                    'if the user is creating the alias
                    Dim StartIndex As Integer = Field.IndexOf(".")
                    Dim TableAlias As String = Field.Substring(0, StartIndex)
                    ' Works on the quoted text: in "T"."COL" AS "ALIAS" the last quote before the
                    ' closing one is at 13, and backing up 4 over " AS " leaves "T"."COL". That
                    ' gives the display name COL, and the text from 13 on gives ALIAS.
                    Dim FunctionColumn As String = FieldDescription.Substring(0, FieldDescription.Substring(0, FieldDescription.Length - 1).LastIndexOf("""") - 4)
                    Dim DisplayName As String = FunctionColumn.Substring(FunctionColumn.IndexOf(".") + 1).Replace("""", "")
                    Dim FieldAlias As String = FieldDescription.Substring(FieldDescription.Substring(0, FieldDescription.Length - 1).LastIndexOf("""")).Replace("""", "")

                    Dim FoundTable As QueryTable = QueryTables.Find(Function(qt) qt.TableAlias.ToUpper = TableAlias.ToUpper)

                    If Not FoundTable Is Nothing Then
                        Dim qf As New QueryField
                        qf.QueryTable = FoundTable
                        qf.Field = FoundTable.Table.GetField(DisplayName)
                        qf.FieldAlias = FieldAlias
                        QueryFields.Add(qf)
                    End If
                End If
            ElseIf Field.Contains(".") Then
                'could have alias or not
                'but now we know that it has a Table and Display name
                'but no field alias
                Dim TableAlias As String = Field.Substring(0, Field.IndexOf(".")).Replace("[", "").Replace("]", "").Replace("""", "")
                Dim DisplayName As String = Field.Substring(Field.IndexOf(".") + 1)

                Dim FoundTable As QueryTable = QueryTables.Find(Function(qt) qt.TableAlias.ToUpper = TableAlias.ToUpper)
                If Not FoundTable Is Nothing Then
                    ' GetField can return Nothing, and the QueryField is still added with that
                    ' empty Field.
                    Dim F As Field = FoundTable.Table.GetField(DisplayName)
                    Dim QF As New QueryField()
                    QF.QueryTable = FoundTable
                    QF.Field = F
                    QueryFields.Add(QF)
                End If
            End If
        Next

        Return QueryFields
    End Function

    Public Shared Function ConvertSelectStarFieldsToNormalFields(ByVal QueryEngine As QueryEngine, ByVal SQL As String) As String
        Dim SelectFields As String = ""
        Dim SQLFrom As String
        Dim Distinct As String


        For Each QF As QueryField In GetFieldsFromQuery(QueryEngine, SQL)
            If Not QF Is Nothing AndAlso Not QF.QueryTable Is Nothing AndAlso Not QF.Field Is Nothing Then
                ' Each resolved field becomes "alias"."column" AS "alias__fieldalias", with spaces
                ' removed from both parts and hyphens and slashes from the field alias: My
                ' Contacts, NAME and First-Name give "My Contacts"."NAME" AS
                ' "MyContacts__FirstName".
                SelectFields &= String.Format(", ""{0}"".""{1}"" AS ""{2}__{3}""", QF.QueryTable.TableAlias, QF.Field.FunctionColumn, QF.QueryTable.TableAlias.Replace(" ", ""), QF.FieldAlias.Replace(" ", "").Replace("-", "").Replace("/", ""))
            Else

            End If
        Next

        ' Substring(2) drops the leading ", "; a string of two characters or fewer means no field
        ' resolved, so an exception is thrown.
        If SelectFields.Length > 2 Then
            SelectFields = SelectFields.Substring(2)
        Else
            Throw New Exception("The SQL statement created does not conform to WelvoVia Advanced Query standards.")
        End If

        ' Unlike the parsing above, this search runs on the caller's text as given and is
        ' case-sensitive, taking the first "FROM" anywhere as the start of the kept tail.
        SQLFrom = Trim(SQL.Substring(SQL.IndexOf("FROM")))

        ' DISTINCT is kept only when the text starts with exactly "SELECT DISTINCT".
        Distinct = If(SQL.StartsWith("SELECT DISTINCT"), "DISTINCT", "")

        Return String.Format("SELECT {0} {1} {2}", Distinct, SelectFields, SQLFrom)
    End Function

    Public Shared Function ReplaceSelectFields(ByVal QueryEngine As QueryEngine, ByVal SQL As String, ByVal SelectFields As String) As String
        Dim SQLFrom As String
        Dim Distinct As String
        SQLFrom = Trim(SQL.Substring(SQL.IndexOf("FROM")))
        Distinct = If(SQL.StartsWith("SELECT DISTINCT"), "DISTINCT", "")
        Return String.Format("SELECT {0} {1} {2}", Distinct, SelectFields, SQLFrom)
    End Function

    Public Shared Function AddSelectField(ByVal SQL As String, ByVal Field As String) As String
        Dim SQLFrom As String
        SQLFrom = Trim(SQL.Substring(SQL.IndexOf("FROM")))
        ' The new field goes after the existing select list, just before FROM.
        Return String.Format("{0}, {1} {2}", Trim(SQL.Substring(0, SQL.IndexOf("FROM"))), Field, SQLFrom)
    End Function

    Public Shared Function AddQueryItemFieldsToSelect(ByVal SQL As String, ByVal QueryItems As QueryItemsList) As String
        ' Cuts one character before FROM, dropping the separating space, then appends each item as
        ' "alias"."column" AS "alias.DisplayName" and rejoins the FROM tail with a space.
        Dim SQLSelect As String = SQL.Substring(0, SQL.IndexOf("FROM") - 1)
        Dim SQLFrom As String = SQL.Substring(SQL.IndexOf("FROM"))
        Dim NewSQL As New System.Text.StringBuilder(SQLSelect)
        For Each qi As QueryItem In QueryItems
            NewSQL.Append(", ")
            NewSQL.Append("""")
            NewSQL.Append(qi.Table.TableAlias)
            NewSQL.Append("""")
            NewSQL.Append(".")
            NewSQL.Append("""")
            NewSQL.Append(qi.Field.FunctionColumn)
            NewSQL.Append("""")
            NewSQL.Append(" AS """)
            NewSQL.Append(qi.Table.TableAlias)
            NewSQL.Append(".")
            NewSQL.Append(qi.Field.DisplayName)
            NewSQL.Append("""")
        Next
        Return NewSQL.ToString & " " & SQLFrom
    End Function

End Class
