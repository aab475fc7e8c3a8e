' Stand-in for ACT!'s records, lists, field types, filter and sort criteria as the dashboard's ACT!
' panels (001) read them: a record is one row of its entity's query, whose columns are named by the
' entity's field descriptors; filter and sort criteria become the query's WHERE and ORDER BY, with
' their values as parameters. The typed entities (activities, histories, notes, opportunities and
' their products) have fixed fields named by property, each an SQL expression over their tables.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text
Imports Act.Framework.ComponentModel
Imports Act.Framework.Database
Imports Act.Shared.Collections

Namespace Act.Framework

    ''' <summary>A record read from the database: one row of its entity's query.</summary>
    Public MustInherit Class EntityRecord
        Friend Framework As ActFramework
        Friend Row As DataRow

        Friend Overridable Sub Load(ByVal Framework As ActFramework, ByVal Row As DataRow)
            Me.Framework = Framework
            Me.Row = Row
        End Sub

        Public ReadOnly Property ID As Guid
            Get
                Return New Guid(CStr(Row("ID")))
            End Get
        End Property

        ''' <summary>The value of a field of this record; ArgumentException for another entity's field.</summary>
        Friend Function GetValue(ByVal Field As DBFieldDescriptor) As Object
            If Not Row.Table.Columns.Contains(Field.Name) Then Throw New ArgumentException(Field.Name & " is no field of this record.")
            Return Field.FromDatabase(Row(Field.Name))
        End Function

        ''' <summary>Fields read from one column (an activity's Date and Start Time) are one value: setting one sets them all.</summary>
        Friend Sub SetValue(ByVal Field As DBFieldDescriptor, ByVal Value As Object)
            If Not Row.Table.Columns.Contains(Field.Name) Then Throw New ArgumentException(Field.Name & " is no field of this record.")
            Dim Source As Object = Row.Table.Columns(Field.Name).ExtendedProperties("Expression")
            For Each c As DataColumn In Row.Table.Columns
                If c.ColumnName = Field.Name OrElse (Source IsNot Nothing AndAlso Source.Equals(c.ExtendedProperties("Expression"))) Then Row(c) = If(Field.ToDatabase(Value), DBNull.Value)
            Next
        End Sub

        ''' <summary>A column of the row by descriptor name, converted by the descriptor.</summary>
        Friend Function Item(ByVal Name As String) As Object
            Dim value As Object = Row(Name)
            If value Is DBNull.Value Then Return Nothing
            Return value
        End Function

        ''' <summary>Writes the changed fields of the record's own table back (UPDATE ... WHERE key).</summary>
        Friend Sub Save(ByVal Query As EntityQuery)
            Dim sets As New List(Of String), values As New List(Of Object)
            For Each f As DBFieldDescriptor In Query.Fields
                ' The key stays (a new record's key field is empty: its key is the row's ID).
                If f.TableName Is Nothing OrElse Not f.TableName.Equals(Query.Table, StringComparison.OrdinalIgnoreCase) OrElse f.Name.Equals(Query.KeyColumn, StringComparison.OrdinalIgnoreCase) Then Continue For
                values.Add(f.ToDatabase(GetValue(f)))
                sets.Add("""" & f.ColumnName & """ = @p" & (values.Count - 1))
            Next
            values.Add(ID.ToString)
            Framework.Execute("UPDATE " & Query.Table & " SET " & String.Join(", ", sets) & " WHERE " & Query.KeyColumn & " = @p" & (values.Count - 1), values.ToArray)
        End Sub
    End Class

    ''' <summary>The records a manager hands out.</summary>
    Public Class EntityList(Of T)
        Inherits List(Of T)

        Public Sub New()
        End Sub

        Public Sub New(ByVal Items As IEnumerable(Of T))
            MyBase.New(Items)
        End Sub
    End Class

    ''' <summary>
    ''' One entity's query: SELECT key AS ID, each field AS its descriptor name FROM the entity's
    ''' tables, with the WHERE and ORDER BY that criteria add.
    ''' </summary>
    Friend Class EntityQuery
        Friend ReadOnly Framework As ActFramework
        Friend ReadOnly From As String
        Friend ReadOnly Table As String
        Friend ReadOnly KeyColumn As String
        Friend ReadOnly Fields As DBFieldDescriptor()
        Private ReadOnly Where As New List(Of String)
        Private ReadOnly OrderBy As New List(Of String)
        Private ReadOnly Values As New List(Of Object)

        ''' <summary>Table and KeyColumn name the table that holds the records and its key.</summary>
        Friend Sub New(ByVal Framework As ActFramework, ByVal From As String, ByVal Table As String, ByVal KeyColumn As String, ByVal Fields As DBFieldDescriptor())
            Me.Framework = Framework
            Me.From = From
            Me.Table = Table
            Me.KeyColumn = KeyColumn
            Me.Fields = Fields
        End Sub

        ''' <summary>The placeholder of a new parameter holding Value.</summary>
        Friend Function Param(ByVal Value As Object) As String
            Values.Add(Value)
            Return "@p" & (Values.Count - 1)
        End Function

        Friend Sub AddWhere(ByVal Condition As String)
            Where.Add("(" & Condition & ")")
        End Sub

        Friend Sub AddFilters(ByVal Filters As IEnumerable)
            If Filters Is Nothing Then Exit Sub
            For Each f As FilterCriteria In Filters
                If f IsNot Nothing Then AddWhere(f.ToSql(Me))
            Next
        End Sub

        Friend Sub AddSorts(ByVal Sorts As IEnumerable)
            If Sorts Is Nothing Then Exit Sub
            For Each s As SortCriteria In Sorts
                If s IsNot Nothing Then OrderBy.Add(s.Field.SqlExpression & If(s.Direction = ListSortDirection.Descending, " DESC", " ASC"))
            Next
        End Sub

        Friend Sub AddIDs(ByVal IDs As IEnumerable(Of Guid))
            Dim ps As New List(Of String)
            For Each id As Guid In IDs
                ps.Add(Param(id.ToString))
            Next
            AddWhere(If(ps.Count = 0, "0 = 1", KeyColumn & " IN (" & String.Join(", ", ps) & ")"))
        End Sub

        ''' <summary>Only records linked to a contact of Group or to Group itself; Entity is the TBL_RECORDLINK name of these records.</summary>
        Friend Sub AddGroup(ByVal Group As Groups.Group, ByVal Entity As String, ByVal ThroughContacts As Boolean, ByVal ItSelf As Boolean)
            If Group Is Nothing OrElse Group.IsAllContacts Then Exit Sub
            Dim g As String = Param(Group.ID.ToString)
            Dim links As New List(Of String)
            If ThroughContacts Then links.Add("L.LINKEDENTITY = 'CONTACT' AND L.LINKEDID IN (SELECT M.LINKEDID FROM TBL_RECORDLINK M WHERE M.ENTITY = 'GROUP' AND M.RECORDID = " & g & " AND M.LINKEDENTITY = 'CONTACT')")
            If ItSelf Then links.Add("L.LINKEDENTITY = 'GROUP' AND L.LINKEDID = " & g)
            AddWhere("EXISTS (SELECT 1 FROM TBL_RECORDLINK L WHERE L.ENTITY = '" & Entity & "' AND L.RECORDID = " & KeyColumn & " AND ((" & String.Join(") OR (", links) & ")))")
        End Sub

        Friend Function Run() As DataTable
            Dim sql As New StringBuilder("SELECT " & KeyColumn & " AS ID")
            For Each f As DBFieldDescriptor In Fields
                sql.Append(", " & f.SqlExpression & " AS """ & f.Name & """")
            Next
            sql.Append(" FROM " & From)
            If Where.Count > 0 Then sql.Append(" WHERE " & String.Join(" AND ", Where))
            If OrderBy.Count > 0 Then sql.Append(" ORDER BY " & String.Join(", ", OrderBy))
            Dim Table As DataTable = Framework.Query(sql.ToString, Values.ToArray)
            For Each f As DBFieldDescriptor In Fields
                If Table.Columns.Contains(f.Name) Then Table.Columns(f.Name).ExtendedProperties("Expression") = f.SqlExpression
            Next
            Return Table
        End Function

        Friend Function Records(Of T As {EntityRecord, New})() As List(Of T)
            Dim result As New List(Of T)
            For Each row As DataRow In Run().Rows
                Dim record As New T
                record.Load(Framework, row)
                result.Add(record)
            Next
            Return result
        End Function
    End Class

    Partial Public Class ActFramework
        Friend Function Execute(ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
            Return Act.Data.SqlFile.Execute(ConnectionString, SQL, Values)
        End Function
    End Class

    Public Enum RecordType
        Contact
        Company
        Group
        Opportunity
        ' A person's record, as the contact is also called.
        Individual = Contact
    End Enum

    ''' <summary>A condition on the records a manager returns.</summary>
    Public Interface IFilterCriteria
    End Interface

    Public MustInherit Class FilterCriteria
        Implements IFilterCriteria

        Friend MustOverride Function ToSql(ByVal Query As EntityQuery) As String

        Friend Shared Function Field(ByVal Descriptor As PropertyDescriptor) As DBFieldDescriptor
            Return CType(Descriptor, DBFieldDescriptor)
        End Function
    End Class

    ''' <summary>The field lies between two dates, both included.</summary>
    Public Class DateFilterCriteria
        Inherits FilterCriteria

        Private ReadOnly Descriptor As DBFieldDescriptor
        Private ReadOnly FromDate, ToDate As Date

        Public Sub New(ByVal Field As PropertyDescriptor, ByVal FromDate As Date, ByVal ToDate As Date)
            Descriptor = FilterCriteria.Field(Field)
            Me.FromDate = FromDate
            Me.ToDate = ToDate
        End Sub

        Friend Overrides Function ToSql(ByVal Query As EntityQuery) As String
            Return Descriptor.SqlExpression & " BETWEEN " & Query.Param(DBFieldDescriptor.DateText(FromDate)) & " AND " & Query.Param(DBFieldDescriptor.DateText(ToDate))
        End Function
    End Class

    ''' <summary>The field holds one of the values; no values at all (Nothing) sets no condition.</summary>
    Public Class InFilterCriteria
        Inherits FilterCriteria

        Private ReadOnly Descriptor As DBFieldDescriptor
        Private ReadOnly Values As IEnumerable

        Public Sub New(ByVal Field As PropertyDescriptor, ByVal Values As IEnumerable)
            Descriptor = FilterCriteria.Field(Field)
            Me.Values = Values
        End Sub

        Friend Overrides Function ToSql(ByVal Query As EntityQuery) As String
            If Values Is Nothing Then Return "1 = 1"
            Dim ps As New List(Of String)
            For Each v As Object In Values
                ps.Add(Query.Param(Descriptor.ToDatabase(v)))
            Next
            If ps.Count = 0 Then Return "0 = 1"
            Return Descriptor.SqlExpression & " IN (" & String.Join(", ", ps) & ")"
        End Function
    End Class

    ''' <summary>The field compared with a value.</summary>
    Public Class ComparisonFilterCriteria
        Inherits FilterCriteria

        Public Enum Operation
            Equals
            Equal = Equals
            EqualTo = Equals
            GreaterThanOrEqual
            LessThanOrEqual
        End Enum

        Private ReadOnly Descriptor As DBFieldDescriptor
        Private ReadOnly Op As Operation
        Private ReadOnly Value As Object

        Public Sub New(ByVal Field As PropertyDescriptor, ByVal Op As Operation, ByVal Value As Object)
            Descriptor = FilterCriteria.Field(Field)
            Me.Op = Op
            Me.Value = Value
        End Sub

        Friend Overrides Function ToSql(ByVal Query As EntityQuery) As String
            Dim sign As String = If(Op = Operation.GreaterThanOrEqual, " >= ", If(Op = Operation.LessThanOrEqual, " <= ", " = "))
            Return Descriptor.SqlExpression & sign & Query.Param(Descriptor.ToDatabase(Value))
        End Function
    End Class

    ''' <summary>A condition written in SQL by the caller, over the tables of the entity's query.</summary>
    Public Class StaticTextFilterCriteria
        Inherits FilterCriteria

        Private ReadOnly SQL As String

        Public Sub New(ByVal SQL As String)
            Me.SQL = SQL
        End Sub

        Friend Overrides Function ToSql(ByVal Query As EntityQuery) As String
            Return SQL
        End Function
    End Class

    ''' <summary>Criteria joined by And or Or.</summary>
    Public Class FilterClause
        Inherits FilterCriteria

        Public Enum LogicalConnector
            [And]
            [Or]
            Or_ = [Or]
        End Enum

        Private ReadOnly Criteria As IEnumerable
        Private ReadOnly Connector As LogicalConnector

        Public Sub New(ByVal Criteria As IEnumerable, ByVal Connector As LogicalConnector)
            Me.Criteria = Criteria
            Me.Connector = Connector
        End Sub

        Friend Overrides Function ToSql(ByVal Query As EntityQuery) As String
            Dim parts As New List(Of String)
            For Each c As FilterCriteria In Criteria
                parts.Add("(" & c.ToSql(Query) & ")")
            Next
            If parts.Count = 0 Then Return "1 = 1"
            Return String.Join(If(Connector = LogicalConnector.Or, " OR ", " AND "), parts)
        End Function
    End Class


End Namespace

Namespace Act.Shared.Collections

    ''' <summary>The order of the records a manager returns.</summary>
    Public Class SortCriteria
        Friend ReadOnly Field As Act.Framework.ComponentModel.DBFieldDescriptor
        Friend ReadOnly Direction As ListSortDirection

        Public Sub New(ByVal Field As PropertyDescriptor, ByVal Direction As ListSortDirection)
            Me.Field = CType(Field, Act.Framework.ComponentModel.DBFieldDescriptor)
            Me.Direction = Direction
        End Sub
    End Class

End Namespace

Namespace Act.Framework.ComponentModel

    Public Enum AggregationType
        None
        contactGroupNotes
    End Enum

    Partial Public Class DBFieldDescriptor
        Private Expression As String

        ''' <summary>A field of a typed entity: a property name over an SQL expression.</summary>
        Friend Sub New(ByVal Name As String, ByVal DisplayName As String, ByVal ActDataType As String, ByVal PhysicalDataType As String, ByVal Expression As String)
            MyBase.New(Name, New Attribute() {})
            _DisplayName = DisplayName
            Me.ActDataType = ActDataType
            Me.PhysicalDataType = PhysicalDataType
            Me.Expression = Expression
        End Sub

        ''' <summary>The field in the entity's query: its expression, or TABLE.COLUMN.</summary>
        Friend ReadOnly Property SqlExpression As String
            Get
                If Expression IsNot Nothing Then Return Expression
                Return """" & TableName & """.""" & ColumnName & """"
            End Get
        End Property

        Public ReadOnly Property ACTFieldType As FieldDataType
            Get
                Select Case ActDataType
                    Case "Date" : Return FieldDataType.Date
                    Case "Date Time" : Return FieldDataType.DateTime
                    Case "Integer" : Return FieldDataType.Integer
                    Case "Currency" : Return FieldDataType.Money
                    Case "Decimal" : Return FieldDataType.Real
                    Case "Yes/No" : Return FieldDataType.Boolean
                    Case "Memo" : Return FieldDataType.Memo
                    Case "URL" : Return FieldDataType.URL
                    Case "Phone" : Return FieldDataType.Phone
                    Case Else : Return FieldDataType.Character
                End Select
            End Get
        End Property

        ''' <summary>Dates are kept as 'yyyy-MM-dd HH:mm:ss' text.</summary>
        Friend Shared Function DateText(ByVal Value As Date) As String
            Return Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A value as the database keeps it for this field.</summary>
        Friend Function ToDatabase(ByVal Value As Object) As Object
            If Value Is Nothing OrElse Value Is DBNull.Value Then Return Nothing
            Select Case PropertyType
                Case GetType(Date) : Return DateText(CDate(Value))
                Case GetType(Boolean) : Return If(CBool(Value), 1, 0)
                Case GetType(Guid) : Return Value.ToString.ToLowerInvariant
                Case Else
                    If TypeOf Value Is [Enum] Then Return CInt(Value)
                    If TypeOf Value Is Guid Then Return Value.ToString
                    Return Value
            End Select
        End Function

        ''' <summary>A database value as this field's type.</summary>
        Friend Function FromDatabase(ByVal Value As Object) As Object
            If Value Is Nothing OrElse Value Is DBNull.Value Then Return Nothing
            Select Case PropertyType
                Case GetType(Date) : Return If(TypeOf Value Is Date, Value, Date.Parse(CStr(Value), CultureInfo.InvariantCulture))
                Case GetType(Integer) : Return CInt(Value)
                Case GetType(Decimal) : Return CDec(Value)
                Case GetType(Boolean) : Return CBool(Value)
                Case GetType(Guid) : Return If(TypeOf Value Is Guid, Value, New Guid(CStr(Value)))
                Case Else : Return CStr(Value)
            End Select
        End Function
    End Class

End Namespace

Namespace Act.Framework.Database

    ''' <summary>ACT!'s field types, numbered as ACT! numbers them; the names of several versions stand for the same type.</summary>
    Public Enum FieldDataType
        Yes_No = 0
        [Boolean] = Yes_No
        Bit = Yes_No
        Character = 1
        Text = Character
        [String] = Character
        TextCriteria = Character
        InitialCaps = 2
        Lowercase = 3
        Uppercase = 4
        Memo = 5
        LongText = Memo
        HTML = Memo
        URL = 6
        Int = 7
        [Integer] = Int
        Word = Int
        DoubleWord = Int
        QuadWord = Int
        Currency = 8
        Money = Currency
        Decimals = 9
        [Decimal] = Decimals
        Real = Decimals
        Numeric = Decimals
        [Double] = Decimals
        [Date] = 10
        ShortDate = [Date]
        Timeless_Date = [Date]
        DateField = [Date]
        DateOnly = [Date]
        cDateOnly = [Date]
        Time = 11
        TimeOnly = Time
        DateTime = 12
        ShortDateTime = DateTime
        LongDateTime = DateTime
        cDateTime = DateTime
        SmallDateTime = DateTime
        AnnualEvent = 13
        BirthDay = AnnualEvent
        OLEBinary = 14
        Image = OLEBinary
        Picture = OLEBinary
        Calculated = 15
        Email = 16
        Phone = 17
        Attachment = 18
        Unknown = 19
        ACTFields = 20
        ACTCriteria = ACTFields
        ddlFields = ACTFields
        ddlTable = ACTFields
    End Enum

    ''' <summary>Marks a field whose values come from a pick list.</summary>
    Public Class PickListAttribute
        Inherits Attribute

        Public Property IsLimitToList As Boolean
    End Class

End Namespace

Namespace Act.Framework.MutableEntities

    Partial Public Class MutableEntityManager
        ''' <summary>The field named TABLE.COLUMN (any case), or Nothing.</summary>
        Public Function GetFieldDescriptor(ByVal Name As String) As DBFieldDescriptor
            Return GetFieldDescriptors.FirstOrDefault(Function(f) f.Name.Equals(Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetFieldDescriptor(ByVal Name As String, ByVal IncludeHidden As Boolean) As DBFieldDescriptor
            Return GetFieldDescriptor(Name)
        End Function

        ''' <summary>The query over the entity's table with all its fields.</summary>
        Friend Overridable Function NewQuery() As EntityQuery
            Dim entity As DataRow = Framework.Query("SELECT * FROM TBL_SYSENTITY WHERE NAME = @p0", EntityName).Rows(0)
            Dim table As String = CStr(entity("TABLENAME"))
            Return New EntityQuery(Framework, table, table, table & "." & CStr(entity("KEYCOLUMN")), GetFieldDescriptors)
        End Function

        ''' <summary>The records of the IDs, in the sort order.</summary>
        Friend Function RecordsByID(Of T As {EntityRecord, New})(ByVal Sort As SortCriteria(), ByVal IDs As IEnumerable(Of Guid)) As List(Of T)
            Dim q As EntityQuery = NewQuery()
            q.AddIDs(IDs)
            q.AddSorts(Sort)
            Return q.Records(Of T)
        End Function

        ''' <summary>The records of this entity linked to a record (Entity is the record's TBL_RECORDLINK name).</summary>
        Friend Function LinkedRecords(Of T As {EntityRecord, New})(ByVal Entity As String, ByVal RecordID As Guid) As List(Of T)
            Dim q As EntityQuery = NewQuery()
            q.AddWhere(q.KeyColumn & " IN (SELECT LINKEDID FROM TBL_RECORDLINK WHERE ENTITY = '" & Entity & "' AND RECORDID = " & q.Param(RecordID.ToString) & " AND LINKEDENTITY = '" & EntityName & "')")
            Return q.Records(Of T)
        End Function
    End Class

End Namespace
