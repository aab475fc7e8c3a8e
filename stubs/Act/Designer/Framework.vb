' Stand-in for the rest of ACT!'s framework object that the Designer uses: the users and their
' "My Record" contacts, the workgroup folder (the .pad file's folder), database locks, schema
' refreshes, lookups (criteria run over the records) and the record managers' events.
Imports System.IO
Imports Act.Framework.ComponentModel
Imports Act.Framework.MutableEntities

Namespace Act.Framework

    Public Enum DatabaseLockReason
        SchemaChange
        SchemaManagement
    End Enum

    Public Class PermissionDeniedException
        Inherits Exception
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Partial Public Class ActFramework
        Private _Fields As Database.FieldManager
        Private _Database As DatabaseManager

        Public ReadOnly Property Fields As Database.FieldManager
            Get
                If _Fields Is Nothing Then _Fields = New Database.FieldManager(Me)
                Return _Fields
            End Get
        End Property

        Public ReadOnly Property Database As DatabaseManager
            Get
                If _Database Is Nothing Then _Database = New DatabaseManager
                Return _Database
            End Get
        End Property

        ''' <summary>The schema's metadata; Reload re-reads it (the stand-in reads it on every call).</summary>
        Public ReadOnly Property SchemaMetaData As New SchemaMetaData

        ''' <summary>
        ''' The workgroup's shared files (layouts, templates, reports, attachments): as in ACT!, the
        ''' folder "(database)-database files" beside the database file, with its subfolders.
        ''' </summary>
        Public ReadOnly Property SupplementalFileManager As SupplementalFiles.SupplementalFileManager
            Get
                Dim file As String = Text.RegularExpressions.Regex.Match(ConnectionString, "Data Source=([^;]+)").Groups(1).Value
                Dim folder As String = Path.Combine(Path.GetDirectoryName(file), Path.GetFileNameWithoutExtension(file) & "-database files")
                For Each part As String In {"Layouts", "Reports", "Templates", "Attachments"}
                    Directory.CreateDirectory(Path.Combine(folder, part))
                Next
                Return New SupplementalFiles.SupplementalFileManager(folder)
            End Get
        End Property

        Public ReadOnly Property ActDatabase As New ActDatabase
    End Class


    Public Class ActDatabase
        Public ReadOnly Property IsSubscriber As Boolean = False
    End Class

    Public Class SchemaMetaData
        Public Sub Reload(ByVal Notify As Boolean)
        End Sub
    End Class

    ''' <summary>Database locks a schema change takes; a second lock while one is held is refused.</summary>
    Public Class DatabaseManager
        Private Lock As DatabaseLockReason?

        Public Sub LockDatabase(ByVal Reason As DatabaseLockReason)
            If Lock.HasValue Then Throw New InvalidOperationException("The database is locked for " & Lock.Value.ToString & ".")
            Lock = Reason
        End Sub

        Public Sub UnlockDatabase()
            Lock = Nothing
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Synchronization

    Partial Public Class SynchronizationManager
        ''' <summary>Whether this database is a remote (subscriber) copy: the stand-in's never is.</summary>
        Public ReadOnly Property IsSubscriberDB As Boolean = False
    End Class

End Namespace

Namespace Act.Framework.SupplementalFiles

    Public Class SupplementalFileManager
        Public ReadOnly Property Workgroup As Workgroup

        Friend Sub New(ByVal Folder As String)
            Workgroup = New Workgroup With {.Path = Folder}
        End Sub
    End Class

    Public Class Workgroup
        Public Property Path As String
    End Class

End Namespace

Namespace Act.Framework.Users

    Partial Public Class User
        Friend Framework As ActFramework
        Friend ContactID As String

        Friend Shared Function FromRow(ByVal Framework As ActFramework, ByVal Row As DataRow) As User
            Dim u As New User(Row)
            u.Framework = Framework
            u.ContactID = If(Row.IsNull("CONTACTID"), Nothing, CStr(Row("CONTACTID")))
            u.Row = Row
            u._status = CType([Enum].Parse(GetType(Status), CStr(Row("STATUS")).Replace(" ", ""), True), Status)
            Return u
        End Function

        ''' <summary>
        ''' The user's "My Record" contact. ACT! makes one for every user; a user of the database
        ''' without one gets it here on first use.
        ''' </summary>
        Public ReadOnly Property Contact As Contacts.Contact
            Get
                If ContactID Is Nothing Then
                    Dim names() As String = DisplayName.Split({" "c}, 2)
                    ContactID = Guid.NewGuid.ToString
                    Framework.Execute("INSERT INTO TBL_CONTACT (CONTACTID, FULLNAME, FIRSTNAME, LASTNAME, MANAGERUSERNAME, CREATEDATE, EDITDATE) VALUES (@p0, @p1, @p2, @p3, @p1, datetime('now'), datetime('now'))",
                                      ContactID, DisplayName, names(0), If(names.Length > 1, names(1), ""))
                    Framework.Execute("UPDATE TBL_USER SET CONTACTID = @p0 WHERE USERID = @p1", ContactID, ID.ToString)
                End If
                Return Framework.Contacts.GetContactsByID(Nothing, {New Guid(ContactID)})(0)
            End Get
        End Property

        ''' <summary>The ID of the user's "My Record" contact.</summary>
        Public ReadOnly Property MyRecord As Guid
            Get
                Return Contact.ID
            End Get
        End Property
    End Class

    Partial Public Class Role
        ''' <summary>The ID of the built-in role the name stands for.</summary>
        Public ReadOnly Property RoleID As Guid
            Get
                Select Case Name
                    Case "Administrator" : Return New Guid("dcd9ff3a-117b-4585-932d-03cd56ef10de")
                    Case "Manager" : Return New Guid("bb4bfa48-a9dd-423b-8e8c-21675e7f5d53")
                    Case Else : Return New Guid(Security.Cryptography.MD5.Create.ComputeHash(Text.Encoding.UTF8.GetBytes(Name)))
                End Select
            End Get
        End Property
    End Class


End Namespace

Namespace Act.Framework.Lookups

    Partial Public Class LookupManager
        ''' <summary>The lookup column of a field of contacts, companies or groups.</summary>
        Public Function GetCriteriaColumn(ByVal Field As DBFieldDescriptor) As CriteriaColumn
            Return New CriteriaColumn With {.Field = Field, .DisplayName = Field.DisplayName, .Entity = GetEntityByName(Field.TableName.Replace("TBL_", ""))}
        End Function

        ''' <summary>A lookup of the given contacts.</summary>
        Public Function LookupContacts(ByVal Contacts As Contacts.ContactList) As ContactLookup
            Return New ContactLookup With {.Records = Contacts}
        End Function
    End Class

    Partial Public Class ContactLookup
        Public Function GetContacts(ByVal Sort() As Act.Shared.Collections.SortCriteria) As Contacts.ContactList
            If Records.Count = 0 Then Return Records
            Return New Contacts.ContactList(Framework(Records).Contacts.Find(Of Contacts.Contact)(Records.Select(Function(r) r.ID), Sort, Nothing))
        End Function
    End Class

    Partial Public Class CompanyLookup
        Public Function GetCompanies(ByVal Sort() As Act.Shared.Collections.SortCriteria) As Companies.CompanyList
            If Records.Count = 0 Then Return Records
            Return New Companies.CompanyList(Framework(Records).Companies.Find(Of Companies.Company)(Records.Select(Function(r) r.ID), Sort, Nothing))
        End Function
    End Class

    Partial Public Class GroupLookup
        Public Function GetGroups(ByVal Sort() As Act.Shared.Collections.SortCriteria) As Groups.GroupList
            If Records.Count = 0 Then Return Records
            Return New Groups.GroupList(Framework(Records).Groups.Find(Of Groups.Group)(Records.Select(Function(r) r.ID), Sort, Nothing))
        End Function
    End Class

    Partial Public Class OpportunityLookup
        Public Function GetOpportunities(ByVal Sort() As Act.Shared.Collections.SortCriteria) As Opportunities.OpportunityList
            If Records.Count = 0 Then Return Records
            Return New Opportunities.OpportunityList(Framework(Records).Opportunities.Find(Of Opportunities.Opportunity)(Records.Select(Function(r) r.ID), Sort, Nothing))
        End Function
    End Class

    Friend Module LookupRecords
        ''' <summary>The framework the found records were read from.</summary>
        Friend Function Framework(ByVal Records As IEnumerable(Of EntityRecord)) As ActFramework
            Return Records.Select(Function(r) r.Framework).FirstOrDefault
        End Function
    End Module

End Namespace
