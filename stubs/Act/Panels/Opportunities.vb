' Stand-in for ACT!'s opportunities as the dashboard's ACT! panels (001) read them: opportunities with
' their process stage, status, linked contacts and companies (TBL_RECORDLINK) and products
' (TBL_OPPORTUNITY_PRODUCT), the sales processes and the product list. Their fields are fixed
' property names over SQL expressions on O = TBL_OPPORTUNITY, S = TBL_STAGE, PR = TBL_PROCESS.
Imports Act.Shared.Collections
Imports System.ComponentModel
Imports Act.Framework.ComponentModel

Namespace Act.Framework.Opportunities

    Public Enum OpportunityField
        Process
        Status
        Stage
        ManagerName
    End Enum

    ''' <summary>The values of TBL_OPPORTUNITY.STATUSNUM.</summary>
    Public Enum OpportunityStatus
        Open = 0
        ClosedWon = 1
        Won = ClosedWon
        ClosedLost = 2
        Lost = ClosedLost
        Inactive = 3
    End Enum

    Public Class Opportunity
        Inherits EntityRecord

        Public ReadOnly Property Contacts As Contacts.ContactList
            Get
                Return Framework.Contacts.GetLinkedContacts("OPPORTUNITY", ID)
            End Get
        End Property

        Public Function GetAssociatedCompanies(ByVal Companies As Companies.CompanyManager) As Companies.CompanyList
            Return Companies.GetLinkedCompanies("OPPORTUNITY", ID)
        End Function

        Public ReadOnly Property Products As OpportunityProductList
            Get
                Return Framework.Opportunities.GetProducts(ID)
            End Get
        End Property

        Public Property Status As OpportunityStatus
            Get
                Return CType(CInt(Field("Status")), OpportunityStatus)
            End Get
            Set(ByVal value As OpportunityStatus)
                SetValue(Framework.Opportunities.GetFieldDescriptor("Status"), CInt(value))
            End Set
        End Property

        ''' <summary>The opportunity's user-defined fields; the demo database defines none, so they are empty.</summary>
        Public ReadOnly Property OpportunityFields As String()
            Get
                Return {"", "", "", "", "", ""}
            End Get
        End Property

        Public ReadOnly Property ProductTotal As Decimal
            Get
                Return CDec(If(Field("ProductTotal"), 0D))
            End Get
        End Property

        Public ReadOnly Property Amount As Decimal
            Get
                Return ProductTotal
            End Get
        End Property

        Public ReadOnly Property WeightedTotal As Decimal
            Get
                Return CDec(If(Field("WeightedTotal"), 0D))
            End Get
        End Property

        Public ReadOnly Property ManagerName As String
            Get
                Return CStr(Field("Manager"))
            End Get
        End Property

        ''' <summary>The day the opportunity was opened (created).</summary>
        Public Property OpenDate As Date
            Get
                Return CDate(Field("OpenDate"))
            End Get
            Set(ByVal value As Date)
                SetValue(Framework.Opportunities.GetFieldDescriptor("CreateDate"), value)
                SetValue(Framework.Opportunities.GetFieldDescriptor("OpenDate"), value.Date)
            End Set
        End Property

        Public Property EstimatedCloseDate As Date
            Get
                Return CDate(Field("EstimatedCloseDate"))
            End Get
            Set(ByVal value As Date)
                SetValue(Framework.Opportunities.GetFieldDescriptor("EstimatedCloseDate"), value)
            End Set
        End Property

        Public Property ActualCloseDate As Date
            Get
                Return CDate(If(Field("ActualCloseDate"), Date.MinValue))
            End Get
            Set(ByVal value As Date)
                SetValue(Framework.Opportunities.GetFieldDescriptor("ActualCloseDate"), value)
            End Set
        End Property

        Public Property Stage As Stage
            Get
                For Each p As Process In Framework.StageManager.Processes
                    For Each s As Stage In p
                        If s.ID.Equals(Field("StageID")) Then Return s
                    Next
                Next
                Return Nothing
            End Get
            Set(ByVal value As Stage)
                SetValue(Framework.Opportunities.GetFieldDescriptor("StageID"), value.ID)
                SetValue(Framework.Opportunities.GetFieldDescriptor("Stage"), value.Name)
                SetValue(Framework.Opportunities.GetFieldDescriptor("Process"), value.Process.Name)
            End Set
        End Property

        ''' <summary>Makes the user the record manager; Update saves it.</summary>
        Public Sub SetManager(ByVal User As Users.User, ByVal Framework As ActFramework)
            SetValue(Framework.Opportunities.GetFieldDescriptor("Manager"), User.DisplayName)
        End Sub

        Private Function Field(ByVal Name As String) As Object
            Return GetValue(Framework.Opportunities.GetFieldDescriptor(Name))
        End Function

        ''' <summary>Saves the opportunity (not public: callers reach it by reflection).</summary>
        Private Sub Update()
            Dim d As DBFieldDescriptor = Framework.Opportunities.GetFieldDescriptor("EstimatedCloseDate")
            Framework.Execute("UPDATE TBL_OPPORTUNITY SET STAGEID = @p0, STATUSNUM = @p1, ESTCLOSEDATE = @p2, ACTUALCLOSEDATE = @p3, MANAGERUSERNAME = @p4, CREATEDATE = @p5, NAME = @p6 WHERE OPPORTUNITYID = @p7",
                              Field("StageID").ToString, CInt(Status), d.ToDatabase(Field("EstimatedCloseDate")), d.ToDatabase(Field("ActualCloseDate")),
                              ManagerName, d.ToDatabase(Field("CreateDate")), Field("Name"), ID.ToString)
        End Sub
    End Class

    Public Class OpportunityList
        Inherits EntityList(Of Opportunity)

        Public Sub New(ByVal Items As IEnumerable(Of Opportunity))
            MyBase.New(Items)
        End Sub
    End Class

    ''' <summary>A product on an opportunity (a row of TBL_OPPORTUNITY_PRODUCT).</summary>
    Public Class OpportunityProduct
        Inherits EntityRecord

        Public ReadOnly Property Name As String
            Get
                Return CStr(Item("Name"))
            End Get
        End Property

        Public ReadOnly Property ItemNumber As String
            Get
                Return CStr(Item("ItemNumber"))
            End Get
        End Property

        Public ReadOnly Property Price As Decimal
            Get
                Return CDec(Item("Price"))
            End Get
        End Property

        Public ReadOnly Property Cost As Decimal
            Get
                Return CDec(Item("Cost"))
            End Get
        End Property

        Public ReadOnly Property OpportunityID As Guid
            Get
                Return New Guid(CStr(Item("OpportunityID")))
            End Get
        End Property
    End Class

    Public Class OpportunityProductList
        Inherits EntityList(Of OpportunityProduct)

        Public Sub New(ByVal Items As IEnumerable(Of OpportunityProduct))
            MyBase.New(Items)
        End Sub
    End Class

    Partial Public Class OpportunityFieldDescriptor
        ''' <summary>Only the fields an opportunity's Update saves can be written (its stage through the stage list).</summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return Not {"Name", "Stage", "Status", "ActualCloseDate", "EstimatedCloseDate", "Manager", "CreateDate"}.Contains(Name)
            End Get
        End Property
    End Class

    Partial Public Class OpportunityManager
        Private Const From As String = "TBL_OPPORTUNITY O LEFT JOIN TBL_STAGE S ON S.STAGEID = O.STAGEID LEFT JOIN TBL_PROCESS PR ON PR.PROCESSID = S.PROCESSID"

        ''' <summary>Among the date fields, Estimated Close Date is the fourth.</summary>
        Private Shared ReadOnly Fields As New TypedFields(New String(,) {
            {"Name", "Opportunity Name", "Character", "NVARCHAR", "O.NAME"},
            {"Process", "Process", "Character", "NVARCHAR", "PR.NAME"},
            {"Stage", "Stage", "Character", "NVARCHAR", "S.NAME"},
            {"StageID", "Stage ID", "KeyID", "UNIQUEIDENTIFIER", "O.STAGEID"},
            {"Status", "Status", "Character", "INT", "O.STATUSNUM"},
            {"Probability", "Probability", "Integer", "INT", "O.PROBABILITY"},
            {"ProductTotal", "Total", "Currency", "DECIMAL", "O.TOTAL"},
            {"WeightedTotal", "Weighted Total", "Currency", "DECIMAL", "O.TOTAL * O.PROBABILITY / 100.0"},
            {"ActualCloseDate", "Actual Close Date", "Date", "DATETIME", "O.ACTUALCLOSEDATE"},
            {"CreateDate", "Create Date", "Date Time", "DATETIME", "O.CREATEDATE"},
            {"OpenDate", "Open Date", "Date", "DATETIME", "datetime(date(O.CREATEDATE))"},
            {"EstimatedCloseDate", "Estimated Close Date", "Date", "DATETIME", "O.ESTCLOSEDATE"},
            {"Manager", "Record Manager", "Character", "NVARCHAR", "O.MANAGERUSERNAME"},
            {"Company", "Company", "Character", "NVARCHAR", "(SELECT MIN(C.NAME) FROM TBL_RECORDLINK L JOIN TBL_COMPANY C ON C.COMPANYID = L.LINKEDID WHERE L.ENTITY = 'OPPORTUNITY' AND L.RECORDID = O.OPPORTUNITYID AND L.LINKEDENTITY = 'COMPANY')"},
            {"Contact", "Contact", "Character", "NVARCHAR", TypedFields.ContactNames("OPPORTUNITY", "O.OPPORTUNITYID")}})

        Private Shared ReadOnly ProductFields As New TypedFields(New String(,) {
            {"Name", "Product Name", "Character", "NVARCHAR", "OP.NAME"},
            {"ItemNumber", "Item Number", "Character", "NVARCHAR", "OP.ITEMNUMBER"},
            {"Quantity", "Quantity", "Integer", "INT", "OP.QUANTITY"},
            {"Price", "Price", "Currency", "DECIMAL", "OP.PRICE"},
            {"Cost", "Cost", "Currency", "DECIMAL", "OP.COST"},
            {"Total", "Total", "Currency", "DECIMAL", "OP.QUANTITY * OP.PRICE"},
            {"OpportunityID", "Opportunity ID", "KeyID", "UNIQUEIDENTIFIER", "OP.OPPORTUNITYID"}})

        Public Shadows Function GetFieldDescriptors() As DBFieldDescriptor()
            Return Fields.Names.Select(Function(n) GetFieldDescriptor(n)).ToArray
        End Function

        Public Shadows Function GetFieldDescriptor(ByVal Name As String) As DBFieldDescriptor
            Dim d As String() = Fields.Definition(Name)
            Return If(d Is Nothing, Nothing, New OpportunityFieldDescriptor(New DBFieldDescriptor(d(0), d(1), d(2), d(3), d(4))))
        End Function

        Public Shadows Function GetFieldDescriptor(ByVal Field As OpportunityField) As DBFieldDescriptor
            Return GetFieldDescriptor(If(Field = OpportunityField.ManagerName, "Manager", Field.ToString))
        End Function

        Friend Function GetProductFieldDescriptors() As DBFieldDescriptor()
            Return ProductFields.Names.Select(Function(n) ProductFields.Definition(n)).Select(Function(d) New DBFieldDescriptor(d(0), d(1), d(2), d(3), d(4))).ToArray
        End Function

        Friend Overrides Function NewQuery() As EntityQuery
            Return New EntityQuery(Framework, From, "TBL_OPPORTUNITY", "O.OPPORTUNITYID", GetFieldDescriptors)
        End Function

        Private Function Run(ByVal q As EntityQuery, ByVal Sort As SortCriteria(), ByVal Filters As IEnumerable) As OpportunityList
            q.AddFilters(Filters)
            q.AddSorts(Sort)
            Return New OpportunityList(q.Records(Of Opportunity))
        End Function

        Public Function GetOpportunities(ByVal Sort As SortCriteria()) As OpportunityList
            Return Run(NewQuery, Sort, Nothing)
        End Function

        Public Function GetOpportunities(ByVal Sort As SortCriteria(), ByVal Filters As IFilterCriteria()) As OpportunityList
            Return Run(NewQuery, Sort, Filters)
        End Function

        Public Function GetOpportunities(ByVal IDs As Guid(), ByVal Sort As SortCriteria()) As OpportunityList
            Dim q As EntityQuery = NewQuery()
            q.AddIDs(IDs)
            Return Run(q, Sort, Nothing)
        End Function

        ''' <summary>The opportunities of the group's contacts that pass the filters.</summary>
        Public Function GetGroupContactOpportunities(ByVal Sort As SortCriteria(), ByVal Group As Groups.Group, ByVal Filters As IFilterCriteria(), ByVal IncludePrivate As Boolean) As OpportunityList
            Dim q As EntityQuery = NewQuery()
            q.AddGroup(Group, "OPPORTUNITY", True, False)
            Return Run(q, Sort, Filters)
        End Function

        Friend Function GetProducts(ByVal OpportunityID As Guid) As OpportunityProductList
            Dim q As New EntityQuery(Framework, "TBL_OPPORTUNITY_PRODUCT OP", "TBL_OPPORTUNITY_PRODUCT", "OP.rowid", GetProductFieldDescriptors)
            q.AddWhere("OP.OPPORTUNITYID = " & q.Param(OpportunityID.ToString))
            q.AddSorts({New SortCriteria(GetProductFieldDescriptors(0), ListSortDirection.Ascending)})
            Return New OpportunityProductList(q.Records(Of OpportunityProduct))
        End Function

        Public Sub DeleteOpportunity(ByVal Opportunity As Opportunity)
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = 'OPPORTUNITY' AND RECORDID = @p0", Opportunity.ID.ToString)
            Framework.Execute("DELETE FROM TBL_OPPORTUNITY_PRODUCT WHERE OPPORTUNITYID = @p0", Opportunity.ID.ToString)
            Framework.Execute("DELETE FROM TBL_OPPORTUNITY WHERE OPPORTUNITYID = @p0", Opportunity.ID.ToString)
            RaiseEvent OpportunityDeleted(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A sales process: its stages in order.</summary>
    Public Class Process
        Implements IEnumerable(Of Stage)

        Friend ID As Guid
        Public Property Name As String
        Public ReadOnly Property Stages As New List(Of Stage)

        Public Function GetEnumerator() As IEnumerator(Of Stage) Implements IEnumerable(Of Stage).GetEnumerator
            Return Stages.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Stages.GetEnumerator
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class Stage
        Friend ID As Guid
        Public Property Name As String
        Public Property Number As Integer
        Public Property Process As Process

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>The sales processes (TBL_PROCESS) and their stages (TBL_STAGE).</summary>
    Public Class StageManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public ReadOnly Property Processes As Process()
            Get
                Dim result As New List(Of Process)
                For Each row As DataRow In Framework.Query("SELECT * FROM TBL_PROCESS ORDER BY NAME").Rows
                    Dim p As New Process With {.ID = New Guid(CStr(row("PROCESSID"))), .Name = CStr(row("NAME"))}
                    For Each s As DataRow In Framework.Query("SELECT * FROM TBL_STAGE WHERE PROCESSID = @p0 ORDER BY NUMBER", p.ID.ToString).Rows
                        p.Stages.Add(New Stage With {.ID = New Guid(CStr(s("STAGEID"))), .Name = CStr(s("NAME")), .Number = CInt(s("NUMBER")), .Process = p})
                    Next
                    result.Add(p)
                Next
                Return result.ToArray
            End Get
        End Property
    End Class

End Namespace

Namespace Act.Framework.Opportunities

    Public Class Product
        Public Property Name As String

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class ProductList
        Inherits List(Of Product)
    End Class

    ''' <summary>The product list (TBL_PRODUCT) and the fields of an opportunity's products.</summary>
    Public Class ProductManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public Function GetOpportunityProductFieldDescriptors() As DBFieldDescriptor()
            Return Framework.Opportunities.GetProductFieldDescriptors
        End Function

        Public Function GetProducts(ByVal Sort As SortCriteria()) As ProductList
            Dim result As New ProductList
            For Each row As DataRow In Framework.Query("SELECT NAME FROM TBL_PRODUCT ORDER BY NAME").Rows
                result.Add(New Product With {.Name = CStr(row("NAME"))})
            Next
            Return result
        End Function
    End Class

End Namespace

Namespace Act.Framework

    Partial Public Class ActFramework
        Public ReadOnly Property StageManager As Opportunities.StageManager
            Get
                Return New Opportunities.StageManager(Me)
            End Get
        End Property

        Public ReadOnly Property Products As Opportunities.ProductManager
            Get
                Return New Opportunities.ProductManager(Me)
            End Get
        End Property
    End Class

End Namespace
