' Stand-in for ACT!'s typed entities as the dashboard's ACT! panels (001) read them: activities,
' histories and notes with their contacts, companies and groups (TBL_RECORDLINK), types, priorities,
' resources and the owner's user. Their fields are fixed property names over SQL expressions on
' their tables (A = TBL_ACTIVITY, H1 = TBL_HISTORY, N = TBL_NOTE, U = the owner's TBL_USER row), so
' callers may filter with SQL text on those aliases.
Imports Act.Shared.Collections
Imports System.ComponentModel
Imports Act.Framework.ComponentModel

Namespace Act.Framework

    ''' <summary>The fields of a typed entity: property name, display name, ACT! type, SQL type, expression.</summary>
    Friend Class TypedFields
        Private ReadOnly Definitions As String(,)

        Friend Sub New(ByVal Definitions As String(,))
            Me.Definitions = Definitions
        End Sub

        Friend ReadOnly Property Names As IEnumerable(Of String)
            Get
                Return Enumerable.Range(0, Definitions.GetLength(0)).Select(Function(i) Definitions(i, 0))
            End Get
        End Property

        ''' <summary>The definition of a field; Nothing for a name the entity lacks.</summary>
        Friend Function Definition(ByVal Name As String) As String()
            For i As Integer = 0 To Definitions.GetLength(0) - 1
                If Definitions(i, 0).Equals(Name, StringComparison.OrdinalIgnoreCase) Then
                    Return {Definitions(i, 0), Definitions(i, 1), Definitions(i, 2), Definitions(i, 3), Definitions(i, 4)}
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>SQL for the whole minutes between two times as "2 days 1 hour 30 minutes".</summary>
        Friend Shared Function Duration(ByVal StartTime As String, ByVal EndTime As String) As String
            Dim m As String = "CAST(ROUND((julianday(" & EndTime & ") - julianday(" & StartTime & ")) * 1440) AS INTEGER)"
            Return "TRIM(CASE WHEN " & m & " / 1440 > 0 THEN (" & m & " / 1440) || ' days ' ELSE '' END || " &
                   "CASE WHEN " & m & " % 1440 / 60 > 0 THEN (" & m & " % 1440 / 60) || ' hours ' ELSE '' END || " &
                   "CASE WHEN " & m & " % 60 > 0 THEN (" & m & " % 60) || ' minutes' ELSE '' END)"
        End Function

        ''' <summary>SQL for the names of the contacts linked to a record, joined by "; ".</summary>
        Friend Shared Function ContactNames(ByVal Entity As String, ByVal Key As String) As String
            Return "(SELECT GROUP_CONCAT(C.FULLNAME, '; ') FROM TBL_RECORDLINK L JOIN TBL_CONTACT C ON C.CONTACTID = L.LINKEDID WHERE L.ENTITY = '" & Entity & "' AND L.RECORDID = " & Key & " AND L.LINKEDENTITY = 'CONTACT')"
        End Function
    End Class

End Namespace

Namespace Act.Framework.ActivityAccessors

    ''' <summary>Whose calendar an activity is on.</summary>
    Public Class ActivityAccessor
        Public Sub New(ByVal ID As Guid, ByVal Name As String, ByVal Grantor As Object)
            Me.ID = ID
            Me.Name = Name
        End Sub

        Public ReadOnly Property ID As Guid
        Public ReadOnly Property Name As String
    End Class

End Namespace

Namespace Act.Framework.ActivityResources

    Public Class ActivityResource
        Public Property Name As String
    End Class

    Public Class ActivityResourceCollection
        Inherits List(Of ActivityResource)
    End Class

    ''' <summary>The rooms and equipment activities can be scheduled for (TBL_RESOURCE).</summary>
    Public Class ActivityResourceManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public Function GetResources() As ActivityResourceCollection
            Dim result As New ActivityResourceCollection
            For Each row As DataRow In Framework.Query("SELECT NAME FROM TBL_RESOURCE ORDER BY NAME").Rows
                result.Add(New ActivityResource With {.Name = CStr(row("NAME"))})
            Next
            Return result
        End Function
    End Class

End Namespace

Namespace Act.Framework

    Partial Public Class ActFramework
        Public ReadOnly Property ActivityResources As ActivityResources.ActivityResourceManager
            Get
                Return New ActivityResources.ActivityResourceManager(Me)
            End Get
        End Property
    End Class

End Namespace

Namespace Act.Framework.Activities

    Public Enum ActivityField
        ActivityTypeId
        ActualStartTime
        ContactPrimaryID
        IsCleared
        ListDisplayCompleted
        OccurDate
        OwnerID
        Priority
    End Enum

    Public Enum StandardActivityType
        PhoneCall = 0
        Meeting = 1
        ToDo = 2
    End Enum

    Public Enum FirstInstanceRestriction
        NotSet
        UseFirstInstance
        OnlyIfActivityCriteriaMatchesSeriesDefinition
        AllFirstInstanceActivities
    End Enum

    Public Enum ActivityInvitationStatus
        None
        Accepted
        Declined
    End Enum

    Public Class ActivityFieldDescriptor
        Inherits DBFieldDescriptor

        Friend Shared ReadOnly Fields As New TypedFields(New String(,) {
            {"Type", "Activity Type", "Character", "NVARCHAR", "T.NAME"},
            {"ActivityTypeId", "Activity Type ID", "Integer", "INT", "A.ACTIVITYTYPEID"},
            {"Regarding", "Regarding", "Character", "NVARCHAR", "A.REGARDING"},
            {"Details", "Details", "Memo", "NTEXT", "A.DETAILS"},
            {"OccurDate", "Date", "Date Time", "DATETIME", "A.STARTTIME"},
            {"StartTime", "Start Time", "Date Time", "DATETIME", "A.STARTTIME"},
            {"ActualStartTime", "Actual Start Time", "Date Time", "DATETIME", "A.STARTTIME"},
            {"EndTime", "End Time", "Date Time", "DATETIME", "A.ENDTIME"},
            {"Duration", "Duration", "Character", "NVARCHAR", TypedFields.Duration("A.STARTTIME", "A.ENDTIME")},
            {"IsCleared", "Cleared", "Yes/No", "BIT", "A.ISCLEARED"},
            {"ListDisplayCompleted", "Completed", "Yes/No", "BIT", "A.ISCLEARED"},
            {"IsTimeless", "Timeless", "Yes/No", "BIT", "A.ISTIMELESS"},
            {"Priority", "Priority", "Character", "INT", "A.ACTIVITYPRIORITYID"},
            {"PriorityName", "Priority", "Character", "NVARCHAR", "P.NAME"},
            {"ScheduledBy", "Scheduled By", "Character", "NVARCHAR", "A.MANAGERUSERNAME"},
            {"ScheduledFor", "Scheduled For", "Character", "NVARCHAR", "A.MANAGERUSERNAME"},
            {"OwnerID", "Owner ID", "KeyID", "UNIQUEIDENTIFIER", "U.USERID"},
            {"ContactPrimaryID", "Contact ID", "KeyID", "UNIQUEIDENTIFIER", "(SELECT MIN(LINKEDID) FROM TBL_RECORDLINK WHERE ENTITY = 'ACTIVITY' AND RECORDID = A.ACTIVITYID AND LINKEDENTITY = 'CONTACT')"},
            {"CreateDate", "Create Date", "Date Time", "DATETIME", "A.CREATEDATE"},
            {"EditDate", "Edit Date", "Date Time", "DATETIME", "A.EDITDATE"}})

        Friend Sub New(ByVal d As String())
            MyBase.New(d(0), d(1), d(2), d(3), d(4))
        End Sub

        Public Sub New(ByVal Field As ActivityField)
            Me.New(Fields.Definition(Field.ToString))
        End Sub

        ''' <summary>Only the fields an activity's Update saves can be written; the others come from other tables or are worked out.</summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return Not {"Regarding", "OccurDate", "StartTime", "ActualStartTime", "EndTime", "Priority"}.Contains(Name)
            End Get
        End Property
    End Class

    Public Interface IActivityFilterCriteria
        Inherits IFilterCriteria
    End Interface

    Public Class ActivityInFilterCriteria
        Inherits InFilterCriteria
        Implements IActivityFilterCriteria

        ''' <summary>Values are IDs: Integer (types, priorities) or Guid (users).</summary>
        Public Sub New(ByVal Field As ActivityFieldDescriptor, ByVal Values As IEnumerable)
            MyBase.New(Field, Values)
        End Sub
    End Class

    Public Class ActivityComparisonFilterCriteria
        Inherits ComparisonFilterCriteria
        Implements IActivityFilterCriteria

        Public Sub New(ByVal Field As ActivityFieldDescriptor, ByVal Op As Operation, ByVal Value As Object)
            MyBase.New(Field, Op, Value)
        End Sub
    End Class

    Public Class ActivityStaticTextFilterCriteria
        Inherits StaticTextFilterCriteria
        Implements IActivityFilterCriteria

        Public Sub New(ByVal SQL As String)
            MyBase.New(SQL)
        End Sub
    End Class

    Public Class ActivityFilterClause
        Inherits FilterClause
        Implements IActivityFilterCriteria

        Public Sub New(ByVal Criteria As IActivityFilterCriteria(), ByVal Connector As LogicalConnector)
            MyBase.New(Criteria, Connector)
        End Sub
    End Class

    Public Class ActivitySortCriteria
        Inherits SortCriteria

        Public Sub New(ByVal Field As PropertyDescriptor, ByVal Direction As ListSortDirection)
            MyBase.New(Field, Direction)
        End Sub
    End Class

    Partial Public Class ActivityType
        Public Property ActivityTypeId As Integer
        Public Property IsActive As Boolean
    End Class

    Public Class ActivityPriority
        Public Property Id As Integer
        Public Property Name As String

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class ActivityContact
        Public Property Key As Guid
        Public Property DisplayName As String
    End Class

    Public Class Activity
        Inherits EntityRecord

        Private _Contacts As List(Of ActivityContact)

        ''' <summary>The user whose activity it is.</summary>
        Public ReadOnly Property AccessorId As Guid
            Get
                Dim id As Object = Item("OwnerID")
                Return If(id Is Nothing, Guid.Empty, New Guid(CStr(id)))
            End Get
        End Property

        Public ReadOnly Property AccessorName As String
            Get
                Return CStr(Item("ScheduledFor"))
            End Get
        End Property

        Public ReadOnly Property ActivityContacts As List(Of ActivityContact)
            Get
                If _Contacts Is Nothing Then
                    _Contacts = New List(Of ActivityContact)
                    For Each row As DataRow In Framework.Query("SELECT C.CONTACTID, C.FULLNAME FROM TBL_RECORDLINK L JOIN TBL_CONTACT C ON C.CONTACTID = L.LINKEDID WHERE L.ENTITY = 'ACTIVITY' AND L.RECORDID = @p0 AND L.LINKEDENTITY = 'CONTACT' ORDER BY C.CONTACTID", ID.ToString).Rows
                        _Contacts.Add(New ActivityContact With {.Key = New Guid(CStr(row("CONTACTID"))), .DisplayName = CStr(row("FULLNAME"))})
                    Next
                End If
                Return _Contacts
            End Get
        End Property

        Public Property StartTime As Date
            Get
                Return CDate(Field("StartTime"))
            End Get
            Set(ByVal value As Date)
                SetValue(New ActivityFieldDescriptor(ActivityFieldDescriptor.Fields.Definition("StartTime")), value)
            End Set
        End Property

        Public Property EndTime As Date
            Get
                Return CDate(Field("EndTime"))
            End Get
            Set(ByVal value As Date)
                SetValue(New ActivityFieldDescriptor(ActivityFieldDescriptor.Fields.Definition("EndTime")), value)
            End Set
        End Property

        Public ReadOnly Property IsCleared As Boolean
            Get
                Return CBool(Field("IsCleared"))
            End Get
        End Property

        Public ReadOnly Property IsTimeless As Boolean
            Get
                Return CBool(Field("IsTimeless"))
            End Get
        End Property

        Public Property Priority As ActivityPriority
            Get
                Return New ActivityPriority With {.Id = CInt(Field("Priority")), .Name = CStr(Item("PriorityName"))}
            End Get
            Set(ByVal value As ActivityPriority)
                Row("Priority") = value.Id
                Row("PriorityName") = value.Name
            End Set
        End Property

        ''' <summary>How often the activity recurs; the demo's activities do not (0).</summary>
        Public ReadOnly Property RecurFreq As Integer
            Get
                ' In this stub the recurrence frequency is fixed at 0 for every activity, whereas
                ' ACT! reports the frequency of a recurring activity.
                Return 0
            End Get
        End Property

        Public ReadOnly Property Type As ActivityType
            Get
                Return New ActivityType With {.Name = CStr(Item("Type")), .ActivityTypeId = CInt(Field("ActivityTypeId"))}
            End Get
        End Property

        Private Function Field(ByVal Name As String) As Object
            Dim d As String() = ActivityFieldDescriptor.Fields.Definition(Name)
            Return If(d Is Nothing, Nothing, New ActivityFieldDescriptor(d)).FromDatabase(Row(Name))
        End Function

        Public Sub Update()
            Dim f As New ActivityFieldDescriptor(ActivityFieldDescriptor.Fields.Definition("StartTime"))
            Framework.Execute("UPDATE TBL_ACTIVITY SET STARTTIME = @p0, ENDTIME = @p1, ACTIVITYPRIORITYID = @p2, REGARDING = @p3, EDITDATE = datetime('now') WHERE ACTIVITYID = @p4",
                              f.ToDatabase(StartTime), f.ToDatabase(EndTime), Field("Priority"), Item("Regarding"), ID.ToString)
        End Sub
    End Class

    Public Class ActivityList
        Inherits EntityList(Of Activity)

        Public Sub New(ByVal Items As IEnumerable(Of Activity))
            MyBase.New(Items)
        End Sub
    End Class

    Partial Public Class ActivityManager
        Private Const From As String = "TBL_ACTIVITY A LEFT JOIN TBL_ACTIVITYTYPE T ON T.ACTIVITYTYPEID = A.ACTIVITYTYPEID LEFT JOIN TBL_ACTIVITYPRIORITY P ON P.ACTIVITYPRIORITYID = A.ACTIVITYPRIORITYID LEFT JOIN TBL_USER U ON U.DISPLAYNAME = A.MANAGERUSERNAME"

        Public Shadows Function GetFieldDescriptors() As ActivityFieldDescriptor()
            Return ActivityFieldDescriptor.Fields.Names.Select(Function(n) GetFieldDescriptor(n)).ToArray
        End Function

        Public Shadows Function GetFieldDescriptor(ByVal Name As String) As ActivityFieldDescriptor
            Dim d As String() = ActivityFieldDescriptor.Fields.Definition(Name)
            Return If(d Is Nothing, Nothing, New ActivityFieldDescriptor(d))
        End Function

        Public Function GetActivityPriorities(ByVal IncludeAll As Boolean) As ActivityPriority()
            Return Framework.Query("SELECT * FROM TBL_ACTIVITYPRIORITY ORDER BY ACTIVITYPRIORITYID").Rows.Cast(Of DataRow).
                Select(Function(r) New ActivityPriority With {.Id = CInt(r("ACTIVITYPRIORITYID")), .Name = CStr(r("NAME"))}).ToArray
        End Function

        Public Function GetActivityPriority(ByVal Name As String) As ActivityPriority
            Return GetActivityPriorities(True).FirstOrDefault(Function(p) p.Name.Equals(Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetActivityType(ByVal Name As String) As ActivityType
            Return GetActivityTypes.FirstOrDefault(Function(t) t.Name.Equals(Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetActivityType(ByVal Type As StandardActivityType) As ActivityType
            ' The standard types count from 0 (callers create type 0), the demo's type IDs from 1.
            Return GetActivityTypes.FirstOrDefault(Function(t) t.ActivityTypeId = CInt(Type) + 1)
        End Function

        Friend Overrides Function NewQuery() As EntityQuery
            Return New EntityQuery(Framework, From, "TBL_ACTIVITY", "A.ACTIVITYID", GetFieldDescriptors)
        End Function

        Private Function Run(ByVal q As EntityQuery, ByVal Sort As SortCriteria, ByVal Filters As IEnumerable) As ActivityList
            q.AddFilters(Filters)
            q.AddSorts({Sort})
            Return New ActivityList(q.Records(Of Activity))
        End Function

        ''' <summary>Activities that start between the two times.</summary>
        Private Function Between(ByVal FromDate As Date, ByVal ToDate As Date) As EntityQuery
            Dim q As EntityQuery = NewQuery()
            q.AddFilters({New DateFilterCriteria(GetFieldDescriptor("OccurDate"), FromDate, ToDate)})
            Return q
        End Function

        ''' <summary>The activities of the task list: every activity starting in the range (the demo's activities do not recur).</summary>
        Public Function GetTaskListItems(ByVal Sort As ActivitySortCriteria, ByVal Filters As IActivityFilterCriteria(), ByVal FromDate As Date, ByVal ToDate As Date, ByVal Restriction As FirstInstanceRestriction, ByVal IncludePrivate As Boolean) As ActivityList
            Return Run(Between(FromDate, ToDate), Sort, Filters)
        End Function

        ''' <summary>The activities scheduled with the group itself.</summary>
        Public Function GetActivitiesForGroups(ByVal Sort As ActivitySortCriteria, ByVal Filters As IActivityFilterCriteria(), ByVal Group As Groups.Group, ByVal FromDate As Date, ByVal ToDate As Date, ByVal Restriction As FirstInstanceRestriction, ByVal IncludePrivate As Boolean) As ActivityList
            Dim q As EntityQuery = Between(FromDate, ToDate)
            q.AddGroup(Group, "ACTIVITY", False, True)
            Return Run(q, Sort, Filters)
        End Function

        ''' <summary>The activities scheduled with the group's contacts.</summary>
        Public Function GetActivitiesForAllGroupContacts(ByVal Sort As ActivitySortCriteria, ByVal Filters As IActivityFilterCriteria(), ByVal Group As Groups.Group, ByVal FromDate As Date, ByVal ToDate As Date, ByVal Restriction As FirstInstanceRestriction, ByVal IncludePrivate As Boolean) As ActivityList
            Dim q As EntityQuery = Between(FromDate, ToDate)
            q.AddGroup(Group, "ACTIVITY", True, False)
            Return Run(q, Sort, Filters)
        End Function

        Public Function GetActivityList(ByVal Sort As ActivitySortCriteria, ByVal Filters As IActivityFilterCriteria(), ByVal FromDate As Date, ByVal ToDate As Date) As ActivityList
            Return Run(Between(FromDate, ToDate), Sort, Filters)
        End Function

        Public Function GetActivitiesForContact(ByVal Sort As ActivitySortCriteria, ByVal Filters As IActivityFilterCriteria(), ByVal Contact As Contacts.Contact, ByVal Restriction As FirstInstanceRestriction) As ActivityList
            Dim q As EntityQuery = NewQuery()
            q.AddWhere("A.ACTIVITYID IN (SELECT RECORDID FROM TBL_RECORDLINK WHERE ENTITY = 'ACTIVITY' AND LINKEDENTITY = 'CONTACT' AND LINKEDID = " & q.Param(Contact.ID.ToString) & ")")
            Return Run(q, Sort, Filters)
        End Function

        Public Function GetActivityInstancesByActivityId(ByVal IDs As Guid()) As ActivityList
            Dim q As EntityQuery = NewQuery()
            q.AddIDs(IDs)
            Return Run(q, Nothing, Nothing)
        End Function

        Public Sub UnClearActivity(ByVal Activity As Activity, ByVal Grantor As Object)
            Framework.Execute("UPDATE TBL_ACTIVITY SET ISCLEARED = 0 WHERE ACTIVITYID = @p0", Activity.ID.ToString)
        End Sub

        Public Sub DeleteActivity(ByVal Activity As Activity, ByVal Accessor As ActivityAccessors.ActivityAccessor, ByVal DeleteSeries As Boolean)
            ' This stub ignores Accessor and DeleteSeries and deletes only this activity row and
            ' its record links, whereas ACT! with DeleteSeries set removes every occurrence of a
            ' recurring series.
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = 'ACTIVITY' AND RECORDID = @p0", Activity.ID.ToString)
            Framework.Execute("DELETE FROM TBL_ACTIVITY WHERE ACTIVITYID = @p0", Activity.ID.ToString)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Histories

    Public Enum HistoryField
        HistoryType
        ManageUserName
        Regarding
        StartTime
    End Enum

    Public Class HistoryFieldDescriptor
        Inherits DBFieldDescriptor

        ''' <summary>Apart from "Date", EndDate comes before StartDate among the date fields.</summary>
        Friend Shared ReadOnly Fields As New TypedFields(New String(,) {
            {"HistoryType", "History Type", "Character", "NVARCHAR", "HT.NAME"},
            {"Regarding", "Regarding", "Character", "NVARCHAR", "H1.REGARDING"},
            {"Details", "Details", "Memo", "NTEXT", "H1.DETAILS"},
            {"StartTime", "Date", "Date Time", "DATETIME", "H1.STARTTIME"},
            {"EndDate", "End Date", "Date Time", "DATETIME", "H1.ENDTIME"},
            {"StartDate", "Start Date", "Date Time", "DATETIME", "H1.STARTTIME"},
            {"Duration", "Duration", "Character", "NVARCHAR", TypedFields.Duration("H1.STARTTIME", "H1.ENDTIME")},
            {"ManageUserName", "Record Manager", "Character", "NVARCHAR", "H1.MANAGERUSERNAME"},
            {"ManageUserID", "Record Manager ID", "KeyID", "UNIQUEIDENTIFIER", "U.USERID"},
            {"ContactSummary", "Contact", "Character", "NVARCHAR", TypedFields.ContactNames("HISTORY", "H1.HISTORYID")}})

        Friend Sub New(ByVal d As String())
            MyBase.New(d(0), d(1), d(2), d(3), d(4))
        End Sub

        Public Sub New(ByVal Field As HistoryField)
            Me.New(Fields.Definition(Field.ToString))
        End Sub

        ''' <summary>Only the fields a history's Update saves can be written.</summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return Not {"Regarding", "StartTime", "EndDate", "StartDate", "ManageUserName"}.Contains(Name)
            End Get
        End Property
    End Class

    Public Class HistorySortCriteria
        Inherits SortCriteria

        Public Sub New(ByVal Field As PropertyDescriptor, ByVal Direction As ListSortDirection)
            MyBase.New(Field, Direction)
        End Sub
    End Class

    Public Class History
        Inherits EntityRecord

        Public Property ContactList As Contacts.ContactList
            Get
                Return Framework.Contacts.GetLinkedContacts("HISTORY", ID)
            End Get
            Set(ByVal value As Contacts.ContactList)
                SetLinks("CONTACT", value)
            End Set
        End Property

        Public Property CompanyList As Companies.CompanyList
            Get
                Return Framework.Companies.GetLinkedCompanies("HISTORY", ID)
            End Get
            Set(ByVal value As Companies.CompanyList)
                SetLinks("COMPANY", value)
            End Set
        End Property

        Public Property GroupList As Groups.GroupList
            Get
                Return Framework.Groups.GetLinkedGroups("HISTORY", ID)
            End Get
            Set(ByVal value As Groups.GroupList)
                SetLinks("GROUP", value)
            End Set
        End Property

        Public Property Regarding As String
            Get
                Return CStr(Item("Regarding"))
            End Get
            Set(ByVal value As String)
                Framework.Execute("UPDATE TBL_HISTORY SET REGARDING = @p0 WHERE HISTORYID = @p1", value, ID.ToString)
                Row("Regarding") = value
            End Set
        End Property

        Public ReadOnly Property Details As String
            Get
                Return CStr(Item("Details"))
            End Get
        End Property

        Public Property HistoryType As HistoryType
            Get
                Return New HistoryType With {.Name = CStr(Item("HistoryType"))}
            End Get
            Set(ByVal value As HistoryType)
                Framework.Execute("UPDATE TBL_HISTORY SET HISTORYTYPEID = @p0 WHERE HISTORYID = @p1", value.ID, ID.ToString)
                Row("HistoryType") = value.Name
            End Set
        End Property

        Public Property StartTime As Date
            Get
                Return CDate(GetValue(New HistoryFieldDescriptor(HistoryField.StartTime)))
            End Get
            Set(ByVal value As Date)
                SetValue(New HistoryFieldDescriptor(HistoryField.StartTime), value)
            End Set
        End Property

        Public Property EndTime As Date
            Get
                Return CDate(GetValue(Framework.Histories.GetFieldDescriptor("EndDate")))
            End Get
            Set(ByVal value As Date)
                SetValue(Framework.Histories.GetFieldDescriptor("EndDate"), value)
            End Set
        End Property

        Public ReadOnly Property ManageUserName As String
            Get
                Return CStr(Item("ManageUserName"))
            End Get
        End Property

        ''' <summary>Setting it makes that user the record manager.</summary>
        Public Property ManageUserID As Guid
            Get
                Return If(Item("ManageUserID") Is Nothing, Guid.Empty, New Guid(CStr(Item("ManageUserID"))))
            End Get
            Set(ByVal value As Guid)
                Row("ManageUserID") = value.ToString
                Row("ManageUserName") = Framework.Query("SELECT DISPLAYNAME FROM TBL_USER WHERE USERID = @p0", value.ToString).Rows(0)(0)
            End Set
        End Property

        Public Sub Update()
            Dim d As DBFieldDescriptor = Framework.Histories.GetFieldDescriptor("StartTime")
            Framework.Execute("UPDATE TBL_HISTORY SET STARTTIME = @p0, ENDTIME = @p1, MANAGERUSERNAME = @p2, REGARDING = @p3 WHERE HISTORYID = @p4",
                              d.ToDatabase(StartTime), d.ToDatabase(EndTime), ManageUserName, Regarding, ID.ToString)
        End Sub
    End Class

    Public Class HistoryList
        Inherits EntityList(Of History)

        Public Sub New(ByVal Items As IEnumerable(Of History))
            MyBase.New(Items)
        End Sub
    End Class

    Partial Public Class HistoryManager
        Private Const From As String = "TBL_HISTORY H1 LEFT JOIN TBL_HISTORYTYPE HT ON HT.HISTORYTYPEID = H1.HISTORYTYPEID LEFT JOIN TBL_USER U ON U.DISPLAYNAME = H1.MANAGERUSERNAME"

        Public Shadows Function GetFieldDescriptors() As HistoryFieldDescriptor()
            Return HistoryFieldDescriptor.Fields.Names.Select(Function(n) GetFieldDescriptor(n)).ToArray
        End Function

        Public Shadows Function GetFieldDescriptor(ByVal Name As String) As HistoryFieldDescriptor
            Dim d As String() = HistoryFieldDescriptor.Fields.Definition(Name)
            Return If(d Is Nothing, Nothing, New HistoryFieldDescriptor(d))
        End Function

        ''' <summary>The histories of the group's contacts and of the group, that pass the filters.</summary>
        Public Function GetHistories(ByVal Sorts As HistorySortCriteria(), ByVal Group As Groups.Group, ByVal Aggregation As AggregationType, ByVal Filters As IFilterCriteria(), ByVal IncludePrivate As Boolean) As HistoryList
            Dim q As New EntityQuery(Framework, From, "TBL_HISTORY", "H1.HISTORYID", GetFieldDescriptors)
            q.AddGroup(Group, "HISTORY", True, True)
            q.AddFilters(Filters)
            q.AddSorts(Sorts)
            Return New HistoryList(q.Records(Of History))
        End Function

        Public Sub DeleteHistories(ByVal Histories As History())
            For Each h As History In Histories
                Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = 'HISTORY' AND RECORDID = @p0", h.ID.ToString)
                Framework.Execute("DELETE FROM TBL_HISTORY WHERE HISTORYID = @p0", h.ID.ToString)
            Next
            RaiseEvent HistoryDeleted(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Notes

    Public Enum NoteField
        DisplayDate
        ManageUserName
        RecordManager
    End Enum

    Public Class NoteFieldDescriptor
        Inherits DBFieldDescriptor

        Friend Shared ReadOnly Fields As New TypedFields(New String(,) {
            {"NoteText", "Regarding", "Memo", "NTEXT", "N.NOTETEXT"},
            {"DisplayDate", "Date", "Date Time", "DATETIME", "N.DISPLAYDATE"},
            {"CreateDate", "Create Date", "Date Time", "DATETIME", "N.CREATEDATE"},
            {"EditDate", "Edit Date", "Date Time", "DATETIME", "N.EDITDATE"},
            {"ManageUserName", "Record Manager", "Character", "NVARCHAR", "N.MANAGERUSERNAME"},
            {"RecordManager", "Manager", "Character", "NVARCHAR", "N.MANAGERUSERNAME"},
            {"ContactSummary", "Contact", "Character", "NVARCHAR", TypedFields.ContactNames("NOTE", "N.NOTEID")}})

        Friend Sub New(ByVal d As String())
            MyBase.New(d(0), d(1), d(2), d(3), d(4))
        End Sub

        Public Sub New(ByVal Field As NoteField)
            Me.New(Fields.Definition(Field.ToString))
        End Sub
    End Class

    Public Class NoteSortCriteria
        Inherits SortCriteria

        Public Sub New(ByVal Field As PropertyDescriptor, ByVal Direction As ListSortDirection)
            MyBase.New(Field, Direction)
        End Sub
    End Class

    Public Class Note
        Inherits EntityRecord

        Public ReadOnly Property ContactList As Contacts.ContactList
            Get
                Return Framework.Contacts.GetLinkedContacts("NOTE", ID)
            End Get
        End Property

        Public ReadOnly Property CompanyList As Companies.CompanyList
            Get
                Return Framework.Companies.GetLinkedCompanies("NOTE", ID)
            End Get
        End Property

        Public Property DisplayDate As Date
            Get
                Return CDate(GetValue(New NoteFieldDescriptor(NoteField.DisplayDate)))
            End Get
            Set(ByVal value As Date)
                SetValue(New NoteFieldDescriptor(NoteField.DisplayDate), value)
            End Set
        End Property

        Public Sub Update()
            Framework.Execute("UPDATE TBL_NOTE SET DISPLAYDATE = @p0, EDITDATE = datetime('now') WHERE NOTEID = @p1", New NoteFieldDescriptor(NoteField.DisplayDate).ToDatabase(DisplayDate), ID.ToString)
        End Sub
    End Class

    Public Class NoteList
        Inherits EntityList(Of Note)

        Public Sub New(ByVal Items As IEnumerable(Of Note))
            MyBase.New(Items)
        End Sub
    End Class

    Partial Public Class NoteManager
        Public Shadows Function GetFieldDescriptors() As NoteFieldDescriptor()
            Return NoteFieldDescriptor.Fields.Names.Select(Function(n) GetFieldDescriptor(n)).ToArray
        End Function

        Public Shadows Function GetFieldDescriptor(ByVal Name As String) As NoteFieldDescriptor
            Dim d As String() = NoteFieldDescriptor.Fields.Definition(Name)
            Return If(d Is Nothing, Nothing, New NoteFieldDescriptor(d))
        End Function

        ''' <summary>
        ''' The notes of the group's contacts; contactGroupNotes adds the group's own notes. The
        ''' all-contacts group takes every note.
        ''' </summary>
        Public Function GetNotes(ByVal Sorts As NoteSortCriteria(), ByVal Group As Groups.Group, ByVal Aggregation As AggregationType, ByVal Filters As IFilterCriteria(), ByVal IncludePrivate As Boolean) As NoteList
            Dim q As New EntityQuery(Framework, "TBL_NOTE N", "TBL_NOTE", "N.NOTEID", GetFieldDescriptors)
            q.AddGroup(Group, "NOTE", True, Aggregation = AggregationType.contactGroupNotes)
            q.AddFilters(Filters)
            q.AddSorts(Sorts)
            Return New NoteList(q.Records(Of Note))
        End Function

        Public Sub DeleteNotes(ByVal Notes As Note())
            For Each n As Note In Notes
                Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = 'NOTE' AND RECORDID = @p0", n.ID.ToString)
                Framework.Execute("DELETE FROM TBL_NOTE WHERE NOTEID = @p0", n.ID.ToString)
            Next
        End Sub
    End Class

End Namespace
