' Stand-in for ACT!'s records as the Designer (014 + 003) uses them, over the records of
' Panels/Records.vb: every record is a MutableEntity whose fields are read and written by name
' (TABLE.COLUMN, or the display name), that Update writes back, and that is linked to other records
' through TBL_RECORDLINK (a custom-table record's contacts, companies and groups). Records of
' custom tables are added and deleted with SQL on their own tables.
Imports System.ComponentModel
Imports Act.Framework.ComponentModel
Imports Act.Framework.MutableEntities
Imports Act.Shared.Collections

Namespace Act.Framework.MutableEntities

    Public Enum FieldNameType
        [Alias] = 0
        Database = 1
        Display = 2
        Unqualified = Database
    End Enum

    ''' <summary>A record's values by field name: TABLE.COLUMN, or the display name.</summary>
    Public Class EntityFields
        Private ReadOnly Entity As EntityRecord

        ''' <summary>A field's value was set (FieldName is TABLE.COLUMN).</summary>
        Public Event FieldChanged(ByVal FieldName As String)

        Friend Sub New(ByVal Entity As EntityRecord)
            Me.Entity = Entity
        End Sub

        Default Public Property Item(ByVal Name As String, ByVal IsRealName As Boolean) As Object
            Get
                Return Item(Name, If(IsRealName, FieldNameType.Database, FieldNameType.Display))
            End Get
            Set(ByVal value As Object)
                Item(Name, If(IsRealName, FieldNameType.Database, FieldNameType.Display)) = value
            End Set
        End Property

        ''' <summary>A field the record's entity does not have reads as Nothing.</summary>
        Default Public Property Item(ByVal Name As String, ByVal NameType As FieldNameType) As Object
            Get
                Dim fd As DBFieldDescriptor = Entity.Manager.FindField(Name)
                If fd Is Nothing OrElse Not Entity.Row.Table.Columns.Contains(fd.Name) Then Return Nothing
                Return Entity.GetValue(fd)
            End Get
            Set(ByVal value As Object)
                Dim fd As DBFieldDescriptor = Entity.Manager.FindField(Name)
                If fd Is Nothing Then Throw New ArgumentException("There is no field named " & Name & ".", "Name")
                fd.SetValue(Entity, value)
            End Set
        End Property

        Friend Sub OnFieldChanged(ByVal FieldName As String)
            RaiseEvent FieldChanged(FieldName)
        End Sub
    End Class

    ''' <summary>A record of any entity; its values live in Act.Framework.EntityRecord.</summary>
    Public MustInherit Class MutableEntity
        Inherits Entities.Entity
        Public ReadOnly Property ID As Guid
            Get
                Return RecordID
            End Get
        End Property

        Friend MustOverride ReadOnly Property RecordID As Guid
        Public MustOverride ReadOnly Property Fields As EntityFields

        Public Overridable Sub Update()
            SaveRecord()
        End Sub

        Friend MustOverride Sub SaveRecord()
    End Class

    Partial Public Class MutableEntityManager
        ''' <summary>A field found by its name (TABLE.COLUMN), display name or column.</summary>
        Friend Overridable Function FindField(ByVal Name As String) As DBFieldDescriptor
            Return GetFieldDescriptors.FirstOrDefault(Function(f) String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase) OrElse
                                                          String.Equals(f.DisplayName, Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(f.ColumnName, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The records with these IDs, sorted, that pass the filters (all records when IDs is Nothing).</summary>
        Friend Function Find(Of T As {EntityRecord, New})(ByVal IDs As IEnumerable(Of Guid), ByVal Sort As IEnumerable, ByVal Filter As IEnumerable) As List(Of T)
            Dim q As EntityQuery = NewQuery()
            If IDs IsNot Nothing Then q.AddIDs(IDs)
            q.AddFilters(Filter)
            q.AddSorts(Sort)
            Dim records As List(Of T) = q.Records(Of T)()
            For Each r As T In records
                r.Manager = Me
            Next
            Return records
        End Function
    End Class

End Namespace

Namespace Act.Framework

    Partial Public Class EntityRecord
        Inherits MutableEntity

        Private _Fields As EntityFields
        Private _Manager As MutableEntityManager
        Friend IsNew As Boolean

        Friend Overrides ReadOnly Property RecordID As Guid
            Get
                Return New Guid(CStr(Row("ID")))
            End Get
        End Property

        Public Overrides ReadOnly Property Fields As EntityFields
            Get
                If _Fields Is Nothing Then _Fields = New EntityFields(Me)
                Return _Fields
            End Get
        End Property

        ''' <summary>The manager of the record's entity.</summary>
        Friend Property Manager As MutableEntityManager
            Get
                If _Manager Is Nothing Then
                    If TypeOf Me Is Contacts.Contact Then _Manager = Framework.Contacts
                    If TypeOf Me Is Companies.Company Then _Manager = Framework.Companies
                    If TypeOf Me Is Groups.Group Then _Manager = Framework.Groups
                    If TypeOf Me Is Opportunities.Opportunity Then _Manager = Framework.Opportunities
                    If TypeOf Me Is CustomEntities.CustomSubEntity Then _Manager = Framework.CustomEntities.GetSubEntityManager(Of CustomEntities.CustomSubEntity)(CType(Me, CustomEntities.CustomSubEntity).EntityName)
                End If
                Return _Manager
            End Get
            Set(ByVal value As MutableEntityManager)
                _Manager = value
            End Set
        End Property

        ''' <summary>A new record of the manager's entity, written by its first Update.</summary>
        Friend Sub LoadNew(ByVal Manager As MutableEntityManager)
            Dim table As DataTable = Manager.NewQuery.Run.Clone
            Dim row As DataRow = table.NewRow
            table.Rows.Add(row)
            row("ID") = Guid.NewGuid.ToString
            Load(Manager.Framework, row)
            Me.Manager = Manager
            IsNew = True
        End Sub

        ''' <summary>Inserts a new record (its own table's fields), or writes the changed fields back.</summary>
        Friend Overrides Sub SaveRecord()
            Dim q As EntityQuery = Manager.NewQuery
            If Not IsNew Then
                Save(q)
                Return
            End If
            Dim columns As New List(Of String) From {"""" & q.KeyColumn.Substring(q.Table.Length + 1) & """"}
            Dim values As New List(Of Object) From {ID.ToString}
            For Each f As DBFieldDescriptor In q.Fields
                If f.TableName Is Nothing OrElse Not f.TableName.Equals(q.Table, StringComparison.OrdinalIgnoreCase) OrElse f.Name.Equals(q.KeyColumn, StringComparison.OrdinalIgnoreCase) Then Continue For
                columns.Add("""" & f.ColumnName & """")
                values.Add(f.ToDatabase(GetValue(f)))
            Next
            Framework.Execute("INSERT INTO """ & q.Table & """ (" & String.Join(", ", columns) & ") VALUES (" & String.Join(", ", values.Select(Function(v, i) "@p" & i)) & ")", values.ToArray)
            IsNew = False
        End Sub

        ''' <summary>The IDs of the records of another entity linked to this one, either way round.</summary>
        Friend Function LinkedIDs(ByVal OtherEntity As String) As Guid()
            Return Framework.Query("SELECT LINKEDID AS ID FROM TBL_RECORDLINK WHERE ENTITY = @p0 AND RECORDID = @p1 AND LINKEDENTITY = @p2 " &
                                   "UNION SELECT RECORDID FROM TBL_RECORDLINK WHERE LINKEDENTITY = @p0 AND LINKEDID = @p1 AND ENTITY = @p2", Manager.EntityName, ID.ToString, OtherEntity).
                                   Rows.Cast(Of DataRow).Select(Function(r) New Guid(CStr(r("ID")))).ToArray
        End Function

        ''' <summary>Replaces this record's links to the records of another entity.</summary>
        Friend Sub SetLinks(ByVal OtherEntity As String, ByVal Records As IEnumerable)
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = @p0 AND RECORDID = @p1 AND LINKEDENTITY = @p2", Manager.EntityName, ID.ToString, OtherEntity)
            If Records Is Nothing Then Return
            For Each r As EntityRecord In Records
                Framework.Execute("INSERT INTO TBL_RECORDLINK VALUES (@p0, @p1, @p2, @p3)", Manager.EntityName, ID.ToString, OtherEntity, r.ID.ToString)
            Next
        End Sub

        ''' <summary>Deletes the record and its links.</summary>
        Friend Sub DeleteRecord()
            Dim q As EntityQuery = Manager.NewQuery
            Framework.Execute("DELETE FROM """ & q.Table & """ WHERE " & q.KeyColumn & " = @p0", ID.ToString)
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE (ENTITY = @p0 AND RECORDID = @p1) OR (LINKEDENTITY = @p0 AND LINKEDID = @p1)", Manager.EntityName, ID.ToString)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Contacts

    Partial Public Class Contact
        Default Public Property ContactFields(ByVal Name As String, ByVal NameType As MutableEntities.FieldNameType) As Object
            Get
                Return Fields(Name, NameType)
            End Get
            Set(ByVal value As Object)
                Fields(Name, NameType) = value
            End Set
        End Property

        ''' <summary>The name of the user who manages the record.</summary>
        Public ReadOnly Property RecordManager As String
            Get
                Return If(TryCast(Item("TBL_CONTACT.MANAGERUSERNAME"), String), "")
            End Get
        End Property

        Public Sub SetRecordManager(ByVal User As Users.User)
            Fields("TBL_CONTACT.MANAGERUSERNAME", True) = User.DisplayName
        End Sub
    End Class

    Partial Public Class ContactManager
        Friend Overrides Function NewFieldDescriptor(ByVal row As DataRow) As DBFieldDescriptor
            Return New ContactFieldDescriptor(row)
        End Function

        Public Function GetContacts(ByVal Sort() As SortCriteria, ByVal Filter() As IFilterCriteria) As ContactList
            Return New ContactList(Find(Of Contact)(Nothing, Sort, Filter))
        End Function

        Public Function GetContactAsContactList(ByVal Contact As Contact) As ContactList
            Return New ContactList({Contact})
        End Function
    End Class

End Namespace

Namespace Act.Framework.Companies

    Partial Public Class Company
        Public ReadOnly Property Name As String
            Get
                Return CStr(Item("TBL_COMPANY.NAME"))
            End Get
        End Property
    End Class

    Partial Public Class CompanyManager
        Public Function GetCompanies(ByVal Sort() As SortCriteria, ByVal Filter() As IFilterCriteria) As CompanyList
            Return New CompanyList(Find(Of Company)(Nothing, Sort, Filter))
        End Function

        Public Function GetCompanyAsCompanyList(ByVal Company As Company) As CompanyList
            Return New CompanyList({Company})
        End Function

        Friend Overrides Function NewFieldDescriptor(ByVal row As DataRow) As DBFieldDescriptor
            Return New CompanyFieldDescriptor(New DBFieldDescriptor(row))
        End Function

        Public Function GetCompanyFieldDescriptors() As CompanyFieldDescriptor()
            Return GetFieldDescriptors.Select(Function(f) New CompanyFieldDescriptor(f)).ToArray
        End Function
    End Class

    Public Class CompanyFieldDescriptor
        Inherits DBFieldDescriptor
        Friend Sub New(ByVal Field As DBFieldDescriptor)
            MyBase.New(Field)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Groups

    Partial Public Class GroupManager
        Public Function GetGroups(ByVal Sort() As SortCriteria, ByVal Filter() As IFilterCriteria) As GroupList
            Return New GroupList(Find(Of Group)(Nothing, Sort, Filter))
        End Function

        Public Function GetGroupAsGroupList(ByVal Group As Group) As GroupList
            Return New GroupList({Group})
        End Function

        Friend Overrides Function NewFieldDescriptor(ByVal row As DataRow) As DBFieldDescriptor
            Return New GroupFieldDescriptor(New DBFieldDescriptor(row))
        End Function

        Public Function GetGroupFieldDescriptors() As GroupFieldDescriptor()
            Return GetFieldDescriptors.Select(Function(f) New GroupFieldDescriptor(f)).ToArray
        End Function

        ''' <summary>The groups the contact is a member of.</summary>
        Public Function GetGroupsByStaticContact(ByVal Contact As Contacts.Contact, ByVal Sort() As SortCriteria) As GroupList
            Return GetGroupsByID(Sort, Contact.LinkedIDs("GROUP"))
        End Function
    End Class

    Public Class GroupFieldDescriptor
        Inherits DBFieldDescriptor
        Friend Sub New(ByVal Field As DBFieldDescriptor)
            MyBase.New(Field)
        End Sub
    End Class

End Namespace
