' Stand-in for the parts of ACT! that the dashboard's ACT! panels (001) read besides records: users
' (TBL_USER) with their last log-on and delete right, the field catalogue (TBL_SYSFIELD), pick lists
' by name, the custom tables (entities with ISCUSTOM = 1, linked to contacts, companies or groups
' through TBL_RECORDLINK) and synchronization: the remote databases (TBL_SYNCDB) and the event log
' written from the sync sessions (TBL_SYNCSESSION).
Imports System.ComponentModel
Imports System.Text
Imports Act.Framework.ComponentModel

Namespace Act.Framework.Users

    Partial Public Class User
        Friend Row As DataRow

        ''' <summary>Nothing (DateTime.MinValue) for a user who never logged on.</summary>
        Public ReadOnly Property LastLogOnDate As Date
            Get
                If Row("LASTLOGONDATE") Is DBNull.Value Then Return Nothing
                Return CDate(New DBFieldDescriptor("LastLogOnDate", "", "Date Time", "DATETIME", Nothing).FromDatabase(Row("LASTLOGONDATE")))
            End Get
        End Property

        ''' <summary>Whether the user may delete records; setting it saves it.</summary>
        Public Property AllowDelete As Boolean
            Get
                Return Row("ALLOWDELETE") IsNot DBNull.Value AndAlso CBool(Row("ALLOWDELETE"))
            End Get
            Set(ByVal value As Boolean)
                Act.Data.SqlFile.Execute(CStr(Row.Table.ExtendedProperties("ConnectionString")), "UPDATE TBL_USER SET ALLOWDELETE = @p0 WHERE USERID = @p1", If(value, 1, 0), ID.ToString)
                Row("ALLOWDELETE") = value
            End Set
        End Property
    End Class

    Partial Public Class UserManager
        ''' <summary>The user with this log-on or display name, or Nothing.</summary>
        Public Function GetUser(ByVal Name As String) As User
            Return Users.FirstOrDefault(Function(u) u.UserLogOn.Equals(Name, StringComparison.OrdinalIgnoreCase) OrElse u.DisplayName.Equals(Name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

End Namespace

Namespace Act.Framework

    ' The field catalogue (ActFramework.Fields, TBL_SYSFIELD) is Act.Framework.Database.FieldManager
    ' in Designer/Schema.vb.
    Partial Public Class ActFramework
        Public ReadOnly Property SynchronizationManager As Synchronization.SynchronizationManager
            Get
                Return New Synchronization.SynchronizationManager(Me)
            End Get
        End Property
    End Class

End Namespace

Namespace Act.Framework.PickLists

    Partial Public Class PickList
        Public Property Name As String
    End Class

    ''' <summary>The pick lists by name.</summary>
    Public Class PickListCollection
        Inherits List(Of PickList)

        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As PickList
            Get
                Return Find(Function(p) p.Name.Equals(Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Partial Public Class PickListManager
        ''' <summary>The pick list of this name, or Nothing.</summary>
        Public Function GetPickList(ByVal Name As String) As PickList
            Return GetPickLists()(Name)
        End Function

        Public Function GetPickLists() As PickListCollection
            Dim result As New PickListCollection
            For Each list As DataRow In Framework.Query("SELECT * FROM TBL_PICKLIST ORDER BY NAME").Rows
                Dim p As New PickList With {.Name = CStr(list("NAME")), .ID = CStr(list("PICKLISTID"))}
                For Each row As DataRow In Framework.Query("SELECT * FROM TBL_PICKLISTITEM WHERE PICKLISTID = @p0 ORDER BY ORDINAL", list("PICKLISTID")).Rows
                    p.Items.Add(New PickListItem With {.Value = CStr(row("VALUE"))})
                Next
                result.Add(p)
            Next
            Return result
        End Function
    End Class

End Namespace

Namespace Act.Framework.CustomEntities

    ''' <summary>A custom table.</summary>
    Public Class CustomEntityDescriptor
        Public Property Name As String
        Public Property DisplayName As String
        Public Property ParentEntity As ParentEntity

        Friend Shared Function FromRow(ByVal row As DataRow) As CustomEntityDescriptor
            Dim parents As CustomEntities.ParentEntity = CustomEntities.ParentEntity.None
            For Each p As String In If(TryCast(row("PARENTENTITY"), String), "").Split(","c)
                If p.Trim <> "" Then parents = parents Or CType([Enum].Parse(GetType(CustomEntities.ParentEntity), p.Trim, True), CustomEntities.ParentEntity)
            Next
            Return New CustomEntityDescriptor With {.Name = CStr(row("NAME")), .DisplayName = CStr(row("DISPLAYNAME")), .ParentEntity = parents}
        End Function

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
    End Class

    Public Class CustomEntityFieldDescriptor
        Inherits DBFieldDescriptor

        Friend Sub New(ByVal row As DataRow)
            MyBase.New(row)
        End Sub
    End Class

    Partial Public Class CustomSubEntity
        Inherits EntityRecord

        Friend EntityName As String

        ''' <summary>
        ''' In this stub the Sort argument is ignored, so the linked contacts are not ordered by it;
        ''' in ACT!, the result is sorted by the given criteria.
        ''' </summary>
        Public Function GetContacts(ByVal Sort As SortCriteria()) As Contacts.ContactList
            Return Framework.Contacts.GetLinkedContacts(EntityName, ID)
        End Function

        ''' <summary>
        ''' In this stub Sort is ignored here too, so the linked companies are not ordered by it;
        ''' ACT! applies the criteria.
        ''' </summary>
        Public Function GetCompanies(ByVal Sort As SortCriteria()) As Companies.CompanyList
            Return Framework.Companies.GetLinkedCompanies(EntityName, ID)
        End Function

        ''' <summary>
        ''' In this stub Sort is ignored here as well, so the linked groups are not ordered by it;
        ''' ACT! applies the criteria.
        ''' </summary>
        Public Function GetGroups(ByVal Sort As SortCriteria()) As Groups.GroupList
            Return Framework.Groups.GetLinkedGroups(EntityName, ID)
        End Function
    End Class

    Public Class CustomEntityList(Of T)
        Inherits EntityList(Of T)
    End Class

    ''' <summary>The records of one custom table.</summary>
    Public Class CustomEntityManager(Of T As CustomSubEntity)
        Inherits MutableEntities.MutableEntityManager

        Friend Sub New(ByVal Framework As ActFramework, ByVal EntityName As String)
            MyBase.New(Framework, EntityName)
        End Sub

        Public ReadOnly Property ManagedEntity As CustomEntityDescriptor
            Get
                Return CustomEntityDescriptor.FromRow(Framework.Query("SELECT * FROM TBL_SYSENTITY WHERE NAME = @p0", EntityName).Rows(0))
            End Get
        End Property

        Public Function GetCustomEntityFieldDescriptors() As CustomEntityFieldDescriptor()
            Return Framework.Query("SELECT * FROM TBL_SYSFIELD WHERE ENTITYNAME = @p0 ORDER BY FIELDID", EntityName).Rows.Cast(Of DataRow).Select(Function(r) New CustomEntityFieldDescriptor(r)).ToArray
        End Function

        ''' <summary>The field holding the record manager's name (column MANAGERUSERNAME).</summary>
        Public Function GetRecordManagerFieldDescriptor() As DBFieldDescriptor
            Return GetFieldDescriptors.FirstOrDefault(Function(f) f.ColumnName.Equals("MANAGERUSERNAME", StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function Run(ByVal q As EntityQuery) As CustomEntityList(Of T)
            Dim result As New CustomEntityList(Of T)
            For Each row As DataRow In q.Run.Rows
                Dim record As New CustomSubEntity With {.EntityName = EntityName}
                record.Load(Framework, row)
                result.Add(CType(CObj(record), T))
            Next
            Return result
        End Function

        Public Function GetCustomEntitiesByID(ByVal Sort As SortCriteria(), ByVal ParamArray IDs As Guid()) As CustomEntityList(Of T)
            Dim q As EntityQuery = NewQuery()
            q.AddIDs(IDs)
            q.AddSorts(Sort)
            Return Run(q)
        End Function

        Public Sub DeleteCustomEntity(ByVal Record As T)
            Dim q As EntityQuery = NewQuery()
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = @p0 AND RECORDID = @p1", EntityName, Record.ID.ToString)
            Framework.Execute("DELETE FROM " & q.Table & " WHERE " & q.KeyColumn & " = @p0", Record.ID.ToString)
        End Sub
    End Class

    Partial Public Class CustomEntityManager
        ''' <summary>The custom tables whose records hang under contacts, companies or groups.</summary>
        Public Function GetCustomSubEntities() As CustomEntityDescriptor()
            Return Framework.Query("SELECT * FROM TBL_SYSENTITY WHERE ISCUSTOM = 1 AND COALESCE(PARENTENTITY, '') <> '' ORDER BY DISPLAYNAME").Rows.Cast(Of DataRow).Select(Function(r) CustomEntityDescriptor.FromRow(r)).ToArray
        End Function

        ''' <summary>The custom table of this name or display name, or Nothing.</summary>
        Public Function GetCustomEntityDescriptor(ByVal Name As String) As CustomEntityDescriptor
            Return GetCustomSubEntities.FirstOrDefault(Function(d) d.Name.Equals(Name, StringComparison.OrdinalIgnoreCase) OrElse d.DisplayName.Equals(Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetSubEntityManager(Of T As CustomSubEntity)(ByVal Descriptor As CustomEntityDescriptor) As CustomSubEntityManager(Of T)
            Return GetSubEntityManager(Of T)(Descriptor.Name)
        End Function
    End Class

End Namespace

Namespace Act.Framework.Synchronization.Utils

    Public Enum SyncDBStatus
        Active
        Disabled
    End Enum

End Namespace

Namespace Act.Framework.Synchronization

    ''' <summary>A remote database that synchronizes with this one.</summary>
    Public Class SyncDB
        Public Property DBName As String
        Public Property LastSuccessSyncDate As Date
        Public Property ExpireDays As Integer
        Public Property SyncDBStatus As Utils.SyncDBStatus
    End Class

    Public Class SynchronizationManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public Function GetAllSubDBs() As SyncDB()
            Dim d As New DBFieldDescriptor("LASTSUCCESSDATE", "", "Date Time", "DATETIME", Nothing)
            Return Framework.Query("SELECT * FROM TBL_SYNCDB ORDER BY SYNCDBID").Rows.Cast(Of DataRow).Select(Function(r) New SyncDB With {
                .DBName = CStr(r("DBNAME")), .ExpireDays = CInt(r("EXPIREDAYS")),
                .LastSuccessSyncDate = If(r("LASTSUCCESSDATE") Is DBNull.Value, Nothing, CDate(d.FromDatabase(r("LASTSUCCESSDATE")))),
                .SyncDBStatus = CType([Enum].Parse(GetType(Utils.SyncDBStatus), CStr(r("STATUS")), True), Utils.SyncDBStatus)}).ToArray
        End Function

        ''' <summary>
        ''' The server's log: each session under a "======== SYNC SESSION - date ========" line, naming
        ''' the remote database and, when it finished, "Synchronization completion done.".
        ''' </summary>
        Public ReadOnly Property EventLog As String
            Get
                Dim log As New StringBuilder
                Dim d As New DBFieldDescriptor("SESSIONDATE", "", "Date Time", "DATETIME", Nothing)
                For Each s As DataRow In Framework.Query("SELECT * FROM TBL_SYNCSESSION ORDER BY SESSIONDATE").Rows
                    log.Append("======== SYNC SESSION - " & DBFieldDescriptor.DateText(CDate(d.FromDatabase(s("SESSIONDATE")))) & " ========" & vbCrLf)
                    log.Append("Server establishing synchronization with remote database: " & CStr(s("DBNAME")) & vbCrLf)
                    log.Append(If(CBool(s("COMPLETED")), "Synchronization completion done. ", "Synchronization did not complete. ") & vbCrLf)
                Next
                Return log.ToString
            End Get
        End Property
    End Class

End Namespace
