' Stand-in for ACT!'s lookups (Act.Framework.Lookups) as the dashboard's ACT! panels (001) use them:
' criteria lines (entity field, operator, value, parentheses, And/Or) run as SQL on the contacts,
' companies, groups or opportunities; a line on another entity's field selects the records linked to
' the matching records of that entity. Relative date values (Today, Last 30 Days...) must be turned
' into dates by the caller first. Criteria are saved as UTF-8 XML.
Imports System.IO
Imports System.Xml
Imports Act.Framework.ComponentModel

Namespace Act.Framework.MetaData

    ''' <summary>An entity that lookups run on.</summary>
    Public Class Entity
        Public Property Name As String
        Public Property DisplayName As String

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
    End Class

    Public Class ColumnDataType
        Public Property DomainEnum As Lookups.Domain
    End Class

    Public Class ColumnPickList
        Public Property Name As String
    End Class

    ''' <summary>A field of an entity as lookups see it.</summary>
    Public Class Column
        Public Property DataType As ColumnDataType
        Public Property PickList As ColumnPickList

        Public ReadOnly Property HasPickList As Boolean
            Get
                Return PickList IsNot Nothing
            End Get
        End Property
    End Class

End Namespace

Namespace Act.Framework.Lookups

    Public Enum Domain
        Text
        Number
        [Date]
        YesNo
    End Enum

    ''' <summary>Numbered so that the values the Designer's import passes (3, 101) are equal-to and does-not-contain-data.</summary>
    Public Enum OperatorEnum
        EqualTo = 3
        NotEqualTo
        Contains
        DoesNotContain
        StartsWith
        EndsWith
        GreaterThan
        LessThan
        OnOrAfter
        OnOrBefore
        ContainsData
        DoesNotContainData = 101
        Like_Operator
    End Enum

    ''' <summary>Relative dates; the words are the names with "_" as space.</summary>
    Public Enum ValueEnum
        Today
        Yesterday
        Tomorrow
        Last_Week
        Next_Week
        Last_30_Days
        Next_30_Days
        Start_of_Week
        End_of_Week
        Start_of_Month
        End_of_Month
        Start_of_Year
        End_of_Year
    End Enum

    Public Enum LogicalOperator
        None
        [And]
        [Or]
    End Enum

    Public Class [Operator]
        Public Property Name As String
        Public Property OperatorEnum As OperatorEnum

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class Value
        Public Property Name As String
        Public Property ValueEnum As ValueEnum

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>A field of an entity that criteria test.</summary>
    Public Class CriteriaColumn
        Friend Field As DBFieldDescriptor
        Public Property DisplayName As String
        Public Property Entity As MetaData.Entity
        Public Property Column As MetaData.Column

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        ''' <summary>Two columns are the same when they are the same field of the same entity.</summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim c As CriteriaColumn = TryCast(obj, CriteriaColumn)
            Return c IsNot Nothing AndAlso c.Entity.Name = Entity.Name AndAlso c.Field.Name = Field.Name
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Field.Name.GetHashCode
        End Function
    End Class

    ''' <summary>One line of a lookup: "(( field operator value )) And".</summary>
    Public Class Criteria
        Public Sub New(ByVal LogicalOperator As LogicalOperator, ByVal LeftParentheses As Byte, ByVal RightParentheses As Byte, ByVal Column As CriteriaColumn, ByVal [Operator] As OperatorEnum, ByVal Value As Object)
            Me.LogicalOperator = LogicalOperator
            Me.LeftParentheses = LeftParentheses
            Me.RightParentheses = RightParentheses
            Me.Column = Column
            Me.Operator = [Operator]
            Me.Value = Value
        End Sub

        Public Property LogicalOperator As LogicalOperator
        Public Property LeftParentheses As Byte
        Public Property RightParentheses As Byte
        Public ReadOnly Property Column As CriteriaColumn
        Public ReadOnly Property [Operator] As OperatorEnum
        Public ReadOnly Property Value As Object
    End Class

    Public Class CriteriaValidationException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Public Class ContactLookup
        Friend Records As Contacts.ContactList
    End Class

    Public Class CompanyLookup
        Friend Records As Companies.CompanyList
    End Class

    Public Class GroupLookup
        Friend Records As Groups.GroupList
    End Class

    Public Class OpportunityLookup
        Friend Records As Opportunities.OpportunityList
    End Class

    Public Class LookupManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        ''' <summary>Contact, Opportunity, Company, Group, in that order.</summary>
        Public Function GetEntities() As MetaData.Entity()
            Return {"CONTACT", "OPPORTUNITY", "COMPANY", "GROUP"}.Select(Function(n) GetEntityByName(n)).ToArray
        End Function

        Public Function GetEntityByName(ByVal Name As String) As MetaData.Entity
            Dim row As DataRow = Framework.Query("SELECT * FROM TBL_SYSENTITY WHERE NAME = @p0", Name).Rows(0)
            Return New MetaData.Entity With {.Name = CStr(row("NAME")), .DisplayName = CStr(row("DISPLAYNAME"))}
        End Function

        Private Function Fields(ByVal Entity As MetaData.Entity) As DBFieldDescriptor()
            Select Case Entity.Name.ToUpperInvariant
                Case "OPPORTUNITY" : Return Framework.Opportunities.GetFieldDescriptors
                Case "COMPANY" : Return Framework.Companies.GetFieldDescriptors
                Case "GROUP" : Return Framework.Groups.GetFieldDescriptors
                Case Else : Return Framework.Contacts.GetFieldDescriptors
            End Select
        End Function

        ''' <summary>The entity's fields, keys left out.</summary>
        Public Function GetColumnsByEntity(ByVal Entity As MetaData.Entity) As CriteriaColumn()
            Dim result As New List(Of CriteriaColumn)
            For Each f As DBFieldDescriptor In Fields(Entity)
                If f.ActDataType = "KeyID" Then Continue For
                Dim domain As Domain = Domain.Text
                If f.PropertyType Is GetType(Date) Then domain = Domain.Date
                If f.PropertyType Is GetType(Integer) OrElse f.PropertyType Is GetType(Decimal) Then domain = Domain.Number
                If f.PropertyType Is GetType(Boolean) Then domain = Domain.YesNo
                Dim pickList As MetaData.ColumnPickList = Nothing
                If f.PickListID IsNot Nothing Then pickList = New MetaData.ColumnPickList With {.Name = CStr(Framework.Query("SELECT NAME FROM TBL_PICKLIST WHERE PICKLISTID = @p0", f.PickListID).Rows(0)(0))}
                result.Add(New CriteriaColumn With {.Field = f, .DisplayName = f.DisplayName, .Entity = Entity,
                                                   .Column = New MetaData.Column With {.DataType = New MetaData.ColumnDataType With {.DomainEnum = domain}, .PickList = pickList}})
            Next
            Return result.ToArray
        End Function

        Public Function GetOperators(ByVal Domain As Domain) As [Operator]()
            Dim ops As OperatorEnum()
            Select Case Domain
                Case Domain.Date : ops = {OperatorEnum.EqualTo, OperatorEnum.OnOrAfter, OperatorEnum.OnOrBefore, OperatorEnum.ContainsData, OperatorEnum.DoesNotContainData}
                Case Domain.Number : ops = {OperatorEnum.EqualTo, OperatorEnum.NotEqualTo, OperatorEnum.GreaterThan, OperatorEnum.LessThan, OperatorEnum.ContainsData, OperatorEnum.DoesNotContainData}
                Case Domain.YesNo : ops = {OperatorEnum.EqualTo}
                Case Else : ops = {OperatorEnum.EqualTo, OperatorEnum.NotEqualTo, OperatorEnum.Contains, OperatorEnum.DoesNotContain, OperatorEnum.StartsWith, OperatorEnum.EndsWith, OperatorEnum.ContainsData, OperatorEnum.DoesNotContainData}
            End Select
            Return ops.Select(Function(o) New [Operator] With {.OperatorEnum = o, .Name = System.Text.RegularExpressions.Regex.Replace(o.ToString, "(?<=[a-z])(?=[A-Z])", " ")}).ToArray
        End Function

        ''' <summary>The relative dates for date fields; no values for other fields.</summary>
        Public Function GetValues(ByVal Domain As Domain, ByVal [Operator] As OperatorEnum) As Value()
            If Domain <> Domain.Date OrElse [Operator] = OperatorEnum.ContainsData OrElse [Operator] = OperatorEnum.DoesNotContainData Then Return New Value() {}
            Return [Enum].GetValues(GetType(ValueEnum)).Cast(Of ValueEnum).Select(Function(v) New Value With {.ValueEnum = v, .Name = v.ToString.Replace("_", " ")}).ToArray
        End Function

        ''' <summary>Throws CriteriaValidationException for an empty lookup, unbalanced parentheses or an unresolved relative date.</summary>
        Public Sub ValidateCriteria(ByVal Criteria As Criteria())
            If Criteria Is Nothing OrElse Criteria.Length = 0 Then Throw New CriteriaValidationException("The lookup has no criteria.")
            Dim depth As Integer = 0
            For Each c As Criteria In Criteria
                depth += CInt(c.LeftParentheses) - c.RightParentheses
                If depth < 0 Then Throw New CriteriaValidationException("A closing parenthesis has no opening one.")
                If TypeOf c.Value Is ValueEnum Then Throw New CriteriaValidationException("The relative date " & c.Value.ToString.Replace("_", " ") & " has not been turned into a date.")
            Next
            If depth <> 0 Then Throw New CriteriaValidationException("The parentheses do not match.")
        End Sub

        ''' <summary>The WHERE condition of the criteria over the query of entity Target.</summary>
        Private Function Condition(ByVal Criteria As Criteria(), ByVal Target As String, ByVal q As EntityQuery) As String
            ValidateCriteria(Criteria)
            Dim sql As New System.Text.StringBuilder
            For i As Integer = 0 To Criteria.Length - 1
                Dim c As Criteria = Criteria(i)
                sql.Append(New String("("c, c.LeftParentheses))
                Dim line As String = Test(c, q)
                Dim entity As String = c.Column.Entity.Name.ToUpperInvariant
                If entity <> Target Then line = Linked(Target, entity, line)
                sql.Append("(" & line & ")")
                sql.Append(New String(")"c, c.RightParentheses))
                If i < Criteria.Length - 1 Then sql.Append(If(c.LogicalOperator = LogicalOperator.Or, " OR ", " AND "))
            Next
            Return sql.ToString
        End Function

        Private Shared Function Test(ByVal c As Criteria, ByVal q As EntityQuery) As String
            Dim f As DBFieldDescriptor = c.Column.Field
            Dim x As String = f.SqlExpression
            Dim text As String = If(c.Value Is Nothing, "", c.Value.ToString)
            Dim v As String
            If f.PropertyType Is GetType(Date) AndAlso c.Operator <> OperatorEnum.ContainsData AndAlso c.Operator <> OperatorEnum.DoesNotContainData Then
                v = q.Param(f.ToDatabase(CDate(c.Value)))
                x = "date(" & x & ")"
                v = "date(" & v & ")"
            Else
                v = q.Param(text)
            End If
            Select Case c.Operator
                Case OperatorEnum.EqualTo : Return x & " = " & v & " COLLATE NOCASE"
                Case OperatorEnum.NotEqualTo : Return "COALESCE(" & x & ", '') <> " & v & " COLLATE NOCASE"
                Case OperatorEnum.Contains : Return x & " LIKE '%' || " & v & " || '%'"
                Case OperatorEnum.Like_Operator : Return x & " LIKE " & v
                Case OperatorEnum.DoesNotContain : Return "COALESCE(" & x & ", '') NOT LIKE '%' || " & v & " || '%'"
                Case OperatorEnum.StartsWith : Return x & " LIKE " & v & " || '%'"
                Case OperatorEnum.EndsWith : Return x & " LIKE '%' || " & v
                Case OperatorEnum.GreaterThan : Return x & " > CAST(" & v & " AS REAL)"
                Case OperatorEnum.LessThan : Return x & " < CAST(" & v & " AS REAL)"
                Case OperatorEnum.OnOrAfter : Return x & " >= " & v
                Case OperatorEnum.OnOrBefore : Return x & " <= " & v
                Case OperatorEnum.ContainsData : Return "COALESCE(" & x & ", '') <> ''"
                Case Else : Return "COALESCE(" & x & ", '') = ''"
            End Select
        End Function

        Private Shared ReadOnly Queries As New Dictionary(Of String, String()) From {
            {"CONTACT", {"TBL_CONTACT", "TBL_CONTACT.CONTACTID"}},
            {"COMPANY", {"TBL_COMPANY", "TBL_COMPANY.COMPANYID"}},
            {"GROUP", {"TBL_GROUP", "TBL_GROUP.GROUPID"}},
            {"OPPORTUNITY", {"TBL_OPPORTUNITY O LEFT JOIN TBL_STAGE S ON S.STAGEID = O.STAGEID LEFT JOIN TBL_PROCESS PR ON PR.PROCESSID = S.PROCESSID", "O.OPPORTUNITYID"}}}

        ''' <summary>A test on another entity's field: the records of Target linked to a record that passes it.</summary>
        Private Shared Function Linked(ByVal Target As String, ByVal Entity As String, ByVal Test As String) As String
            Dim matching As String = "SELECT " & Queries(Entity)(1) & " FROM " & Queries(Entity)(0) & " WHERE " & Test
            Dim key As String = Queries(Target)(1)
            If Target = "CONTACT" AndAlso Entity = "COMPANY" Then Return "TBL_CONTACT.COMPANYID IN (" & matching & ")"
            If Target = "COMPANY" AndAlso Entity = "CONTACT" Then Return key & " IN (SELECT TBL_CONTACT.COMPANYID FROM TBL_CONTACT WHERE TBL_CONTACT.CONTACTID IN (" & matching & "))"
            Return key & " IN (SELECT LINKEDID FROM TBL_RECORDLINK WHERE LINKEDENTITY = '" & Target & "' AND ENTITY = '" & Entity & "' AND RECORDID IN (" & matching & ")) OR " &
                   key & " IN (SELECT RECORDID FROM TBL_RECORDLINK WHERE ENTITY = '" & Target & "' AND LINKEDENTITY = '" & Entity & "' AND LINKEDID IN (" & matching & "))"
        End Function

        Public Function LookupContactsReplace(ByVal Criteria As Criteria(), ByVal Replace As Boolean, ByVal IncludePrivate As Boolean) As ContactLookup
            Dim q As EntityQuery = Framework.Contacts.NewQuery
            q.AddWhere(Condition(Criteria, "CONTACT", q))
            Return New ContactLookup With {.Records = New Contacts.ContactList(q.Records(Of Contacts.Contact))}
        End Function

        Public Function LookupCompaniesReplace(ByVal Criteria As Criteria()) As CompanyLookup
            Dim q As EntityQuery = Framework.Companies.NewQuery
            q.AddWhere(Condition(Criteria, "COMPANY", q))
            Return New CompanyLookup With {.Records = New Companies.CompanyList(q.Records(Of Companies.Company))}
        End Function

        Public Function LookupGroupsReplace(ByVal Criteria As Criteria()) As GroupLookup
            Dim q As EntityQuery = Framework.Groups.NewQuery
            q.AddWhere(Condition(Criteria, "GROUP", q))
            Return New GroupLookup With {.Records = New Groups.GroupList(q.Records(Of Groups.Group))}
        End Function

        Public Function LookupOpportunitiesReplace(ByVal Criteria As Criteria()) As OpportunityLookup
            Dim q As EntityQuery = Framework.Opportunities.NewQuery
            q.AddWhere(Condition(Criteria, "OPPORTUNITY", q))
            Return New OpportunityLookup With {.Records = New Opportunities.OpportunityList(q.Records(Of Opportunities.Opportunity))}
        End Function

        ''' <summary>
        ''' Writes the criteria as UTF-8 XML (with its byte-order mark): one Criteria element a line,
        ''' naming the entity and field (by display name), the operator, the value (a relative date as its ValueEnum name).
        ''' </summary>
        Public Sub SaveLookupCriteria(ByVal Criteria As Criteria(), ByVal Stream As Stream)
            Using xw As XmlWriter = XmlWriter.Create(Stream, New XmlWriterSettings With {.Encoding = New System.Text.UTF8Encoding(True), .CloseOutput = False})
                xw.WriteStartElement("Lookup")
                For Each c As Criteria In Criteria
                    xw.WriteStartElement("Criteria")
                    xw.WriteAttributeString("LogicalOperator", c.LogicalOperator.ToString)
                    xw.WriteAttributeString("LeftParentheses", c.LeftParentheses.ToString)
                    xw.WriteAttributeString("RightParentheses", c.RightParentheses.ToString)
                    xw.WriteAttributeString("Entity", c.Column.Entity.Name)
                    xw.WriteAttributeString("Column", c.Column.DisplayName)
                    xw.WriteAttributeString("Operator", c.Operator.ToString)
                    xw.WriteAttributeString("ValueType", If(TypeOf c.Value Is ValueEnum, "ValueEnum", "Text"))
                    xw.WriteAttributeString("Value", If(c.Value Is Nothing, "", c.Value.ToString))
                    xw.WriteEndElement()
                Next
                xw.WriteEndElement()
            End Using
        End Sub
    End Class

End Namespace

Namespace Act.Framework

    Partial Public Class ActFramework
        Public ReadOnly Property Lookups As Lookups.LookupManager
            Get
                Return New Lookups.LookupManager(Me)
            End Get
        End Property
    End Class

End Namespace
