' Stand-in for ACT!'s contacts, companies and groups as the dashboard's ACT! panels (001) read them:
' records of TBL_CONTACT, TBL_COMPANY and TBL_GROUP with all their fields, group members from
' TBL_RECORDLINK, and the group that stands for all contacts.
Imports System.ComponentModel
Imports Act.Framework.ComponentModel
Imports Act.Shared.Collections

Namespace Act.Framework.Contacts

    Public Class Contact
        Inherits EntityRecord

        Public ReadOnly Property FullName As String
            Get
                Return CStr(Item("TBL_CONTACT.FULLNAME"))
            End Get
        End Property

        ''' <summary>Guid.Empty for a contact of no company.</summary>
        Public ReadOnly Property CompanyID As Guid
            Get
                Dim id As Object = Item("TBL_CONTACT.COMPANYID")
                Return If(id Is Nothing, Guid.Empty, New Guid(CStr(id)))
            End Get
        End Property

        Public Sub Update()
            Save(Framework.Contacts.NewQuery)
        End Sub
    End Class

    Public Class ContactList
        Inherits EntityList(Of Contact)

        Public Sub New()
        End Sub

        Public Sub New(ByVal Items As IEnumerable(Of Contact))
            MyBase.New(Items)
        End Sub
    End Class

    Public Class ContactFieldDescriptor
        Inherits DBFieldDescriptor

        Friend Sub New(ByVal row As DataRow)
            MyBase.New(row)
        End Sub
    End Class

    Partial Public Class ContactManager
        Public Function GetContactFieldDescriptors() As ContactFieldDescriptor()
            Return Framework.Query("SELECT * FROM TBL_SYSFIELD WHERE ENTITYNAME = @p0 ORDER BY FIELDID", EntityName).Rows.Cast(Of DataRow).Select(Function(r) New ContactFieldDescriptor(r)).ToArray
        End Function

        ''' <summary>
        ''' In this stub IncludeHidden is ignored: the name is matched, ignoring case, against every
        ''' field the catalogue query returns. In ACT!, the flag decides whether hidden fields can
        ''' be matched.
        ''' </summary>
        Public Function GetContactFieldDescriptor(ByVal Name As String, ByVal IncludeHidden As Boolean) As ContactFieldDescriptor
            Return GetContactFieldDescriptors.FirstOrDefault(Function(f) f.Name.Equals(Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetContacts(ByVal Sort As SortCriteria()) As ContactList
            Dim q As EntityQuery = NewQuery()
            q.AddSorts(Sort)
            Return New ContactList(q.Records(Of Contact))
        End Function

        ''' <summary>The IDs as the callers gather them: an array of Guids (ArrayList.ToArray).</summary>
        Public Function GetContactsByID(ByVal Sort As SortCriteria(), ByVal IDs As Array) As ContactList
            Return GetContactsByID(Sort, IDs.Cast(Of Guid).ToArray)
        End Function

        Public Function GetContactsByID(ByVal Sort As SortCriteria(), ByVal ParamArray IDs As Guid()) As ContactList
            Return New ContactList(RecordsByID(Of Contact)(Sort, IDs))
        End Function

        ''' <summary>The contacts linked to a record (Entity is its TBL_RECORDLINK name).</summary>
        Friend Function GetLinkedContacts(ByVal Entity As String, ByVal RecordID As Guid) As ContactList
            Return New ContactList(LinkedRecords(Of Contact)(Entity, RecordID))
        End Function
    End Class

End Namespace

Namespace Act.Framework.Companies

    Public Class Company
        Inherits EntityRecord
    End Class

    Public Class CompanyList
        Inherits EntityList(Of Company)

        Public Sub New(ByVal Items As IEnumerable(Of Company))
            MyBase.New(Items)
        End Sub
    End Class

    Partial Public Class CompanyManager
        Public Function GetCompanyFieldDescriptor(ByVal Name As String) As DBFieldDescriptor
            Return GetFieldDescriptor(Name)
        End Function

        Public Function GetCompanies(ByVal Sort As SortCriteria()) As CompanyList
            Dim q As EntityQuery = NewQuery()
            q.AddSorts(Sort)
            Return New CompanyList(q.Records(Of Company))
        End Function

        ''' <summary>The IDs as the callers gather them: an array of Guids (ArrayList.ToArray).</summary>
        Public Function GetCompaniesByID(ByVal Sort As SortCriteria(), ByVal IDs As Array) As CompanyList
            Return GetCompaniesByID(Sort, IDs.Cast(Of Guid).ToArray)
        End Function

        Public Function GetCompaniesByID(ByVal Sort As SortCriteria(), ByVal ParamArray IDs As Guid()) As CompanyList
            Return New CompanyList(RecordsByID(Of Company)(Sort, IDs))
        End Function

        ''' <summary>The companies linked to a record (Entity is its TBL_RECORDLINK name).</summary>
        Friend Function GetLinkedCompanies(ByVal Entity As String, ByVal RecordID As Guid) As CompanyList
            Return New CompanyList(LinkedRecords(Of Company)(Entity, RecordID))
        End Function

        ''' <summary>Deletes the company; its contacts stay, without a company.</summary>
        Public Sub DeleteCompany(ByVal Company As Company)
            Framework.Execute("UPDATE TBL_CONTACT SET COMPANYID = NULL WHERE COMPANYID = @p0", Company.ID.ToString)
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE (ENTITY = 'COMPANY' AND RECORDID = @p0) OR (LINKEDENTITY = 'COMPANY' AND LINKEDID = @p0)", Company.ID.ToString)
            Framework.Execute("DELETE FROM TBL_COMPANY WHERE COMPANYID = @p0", Company.ID.ToString)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Groups

    Public Class Group
        Inherits EntityRecord

        Friend IsAllContacts As Boolean

        Public ReadOnly Property Name As String
            Get
                Return CStr(Item("TBL_GROUP.NAME"))
            End Get
        End Property

        ''' <summary>The group's members; every contact for the all-contacts group.</summary>
        Public Function GetContacts(ByVal Sort As SortCriteria()) As Contacts.ContactList
            Dim q As EntityQuery = Framework.Contacts.NewQuery()
            If Not IsAllContacts Then q.AddWhere("TBL_CONTACT.CONTACTID IN (SELECT LINKEDID FROM TBL_RECORDLINK WHERE ENTITY = 'GROUP' AND RECORDID = " & q.Param(ID.ToString) & " AND LINKEDENTITY = 'CONTACT')")
            q.AddSorts(Sort)
            Return New Contacts.ContactList(q.Records(Of Contacts.Contact))
        End Function
    End Class

    Public Class GroupList
        Inherits EntityList(Of Group)

        Public Sub New(ByVal Items As IEnumerable(Of Group))
            MyBase.New(Items)
        End Sub
    End Class

    Partial Public Class GroupManager
        Public Function GetGroupFieldDescriptor(ByVal Name As String) As DBFieldDescriptor
            Return GetFieldDescriptor(Name)
        End Function

        Public Function GetGroups(ByVal Sort As SortCriteria()) As GroupList
            Dim q As EntityQuery = NewQuery()
            q.AddSorts(Sort)
            Return New GroupList(q.Records(Of Group))
        End Function

        ''' <summary>The IDs as the callers gather them: an array of Guids (ArrayList.ToArray).</summary>
        Public Function GetGroupsByID(ByVal Sort As SortCriteria(), ByVal IDs As Array) As GroupList
            Return GetGroupsByID(Sort, IDs.Cast(Of Guid).ToArray)
        End Function

        Public Function GetGroupsByID(ByVal Sort As SortCriteria(), ByVal ParamArray IDs As Guid()) As GroupList
            Return New GroupList(RecordsByID(Of Group)(Sort, IDs))
        End Function

        ''' <summary>The groups linked to a record (Entity is its TBL_RECORDLINK name).</summary>
        Friend Function GetLinkedGroups(ByVal Entity As String, ByVal RecordID As Guid) As GroupList
            Return New GroupList(LinkedRecords(Of Group)(Entity, RecordID))
        End Function

        ''' <summary>The group that holds every contact: queries for it are not narrowed to members.</summary>
        Public Function GetAllContactsGroup() As Group
            Dim t As DataTable = NewQuery().Run.Clone
            t.Rows.Add(t.NewRow)
            t.Rows(0)("ID") = Guid.Empty.ToString
            t.Rows(0)("TBL_GROUP.NAME") = "All Contacts"
            Dim g As New Group With {.IsAllContacts = True}
            g.Load(Framework, t.Rows(0))
            Return g
        End Function
    End Class

End Namespace
