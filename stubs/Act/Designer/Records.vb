' Stand-in for the rest of ACT!'s record API that the Designer calls: the records linked to a
' company, group or custom record, the histories and activities it creates (written at once as
' rows), the events the record managers raise, phone numbers, opportunity stages, attachments
' (files copied into the workgroup's Attachments folder) and the field descriptors lists carry.
Imports System.ComponentModel
Imports System.IO
Imports Act.Framework.ComponentModel
Imports Act.Framework.MutableEntities

Namespace Act.Framework.Companies

    Partial Public Class Company
        Public Function GetContacts(ByVal Sort() As SortCriteria) As Contacts.ContactList
            Dim q As EntityQuery = Framework.Contacts.NewQuery
            q.AddWhere("TBL_CONTACT.COMPANYID = " & q.Param(ID.ToString))
            q.AddSorts(Sort)
            Return New Contacts.ContactList(q.Records(Of Contacts.Contact))
        End Function

        Public Function GetOpportunities(ByVal Sort() As SortCriteria) As Opportunities.OpportunityList
            Return Framework.Opportunities.GetOpportunities(LinkedIDs("OPPORTUNITY"), Sort)
        End Function
    End Class

End Namespace

Namespace Act.Framework.Groups

    Partial Public Class Group
        Public Function GetOpportunities(ByVal Sort() As SortCriteria) As Opportunities.OpportunityList
            Return Framework.Opportunities.GetOpportunities(LinkedIDs("OPPORTUNITY"), Sort)
        End Function
    End Class

End Namespace

Namespace Act.Framework.CustomEntities

    Partial Public Class CustomSubEntity
        Public Function GetContacts() As Contacts.ContactList
            Return GetContacts(Nothing)
        End Function
        Public Function GetCompanies() As Companies.CompanyList
            Return GetCompanies(Nothing)
        End Function
        Public Function GetGroups() As Groups.GroupList
            Return GetGroups(Nothing)
        End Function
        Public Function GetOpportunities(Optional ByVal Sort() As SortCriteria = Nothing) As Opportunities.OpportunityList
            Return Framework.Opportunities.GetOpportunities(LinkedIDs("OPPORTUNITY"), Sort)
        End Function
    End Class

    Partial Public Class CustomEntityList(Of T)
        ''' <summary>The fields a grid shows the records by.</summary>
        Public ReadOnly Property FieldDescriptors As New List(Of PropertyDescriptor)
    End Class

    Partial Public Class CustomEntityManager(Of T As CustomSubEntity)
        ''' <summary>The records linked to a contact, company, group or opportunity.</summary>
        Public Function GetCustomSubEntities(ByVal Parent As MutableEntity, ByVal Sort() As SortCriteria, Optional ByVal Filters() As IFilterCriteria = Nothing) As CustomEntityList(Of T)
            Dim q As EntityQuery = NewQuery()
            Dim parentEntity As String = CType(Parent, EntityRecord).Manager.EntityName
            Dim p As String = q.Param(parentEntity)
            Dim id As String = q.Param(Parent.ID.ToString)
            q.AddWhere(q.KeyColumn & " IN (SELECT RECORDID FROM TBL_RECORDLINK WHERE ENTITY = " & q.Param(EntityName) & " AND LINKEDENTITY = " & p & " AND LINKEDID = " & id & ")")
            q.AddFilters(Filters)
            q.AddSorts(Sort)
            Dim list As New CustomEntityList(Of T)
            For Each r As CustomSubEntity In q.Records(Of CustomSubEntity)()
                r.EntityName = EntityName
                list.Add(CType(CObj(r), T))
            Next
            Return list
        End Function
    End Class

End Namespace

Namespace Act.Framework.Activities

    Partial Public Class Activity
        Public ReadOnly Property ActivityId As Guid
            Get
                Return ID
            End Get
        End Property
        Public ReadOnly Property Regarding As String
            Get
                Return Convert.ToString(Item("Regarding"))
            End Get
        End Property
    End Class

    Partial Public Class ActivityFieldDescriptor
        ''' <summary>The field's number among the activity's fields.</summary>
        Public ReadOnly Property Field As Integer
            Get
                Return Fields.Names.ToList.IndexOf(Name)
            End Get
        End Property
    End Class

    Partial Public Class ActivityList
        Public ReadOnly Property FieldDescriptorCollection As New List(Of PropertyDescriptor)
    End Class

    Public Delegate Sub ActivityEventHandler(ByVal Activity As IActivity)

    Partial Public Class ActivityManager
        Public Event CreateActivityComplete As ActivityEventHandler
        Public Event ActivityCleared As ActivityEventHandler

        ''' <summary>The activities scheduled with the contact.</summary>
        Public Function GetActivitiesForContact(ByVal Contact As Contacts.Contact, ByVal Restriction As FirstInstanceRestriction) As ActivityList
            Return GetActivitiesForContact(Nothing, Nothing, Contact, Restriction)
        End Function

        Public Function GetActivityInstancesByActivityId(ByVal ID As Guid) As ActivityList
            Return GetActivityInstancesByActivityId(New Guid() {ID})
        End Function
    End Class

End Namespace

Namespace Act.Framework.Histories

    Partial Public Class HistoryType
        Public Property ID As Integer
    End Class

    Partial Public Class History
        ''' <summary>The file kept with the history.</summary>
        Public Property Attachment As SupplementalFiles.Attachment
        Public Property CreateUserID As Guid
    End Class

    Public Delegate Sub HistoryEventHandler(ByVal History As History)

    Partial Public Class HistoryManager
        Public Event CreateHistoryComplete As HistoryEventHandler
        Public Event HistoryDeleted As EventHandler

        Public Function GetHistoryType(ByVal Name As String) As HistoryType
            Dim t As DataTable = Framework.Query("SELECT * FROM TBL_HISTORYTYPE WHERE NAME = @p0", Name)
            If t.Rows.Count = 0 Then Return Nothing
            Return New HistoryType With {.ID = CInt(t.Rows(0)("HISTORYTYPEID")), .Name = CStr(t.Rows(0)("NAME"))}
        End Function

        ''' <summary>A new history row, written at once; its properties write through.</summary>
        Public Function CreateHistory() As History
            Dim id As Guid = Guid.NewGuid
            Framework.Execute("INSERT INTO TBL_HISTORY (HISTORYID, STARTTIME, ENDTIME, MANAGERUSERNAME) VALUES (@p0, datetime('now'), datetime('now'), @p1)", id.ToString, Framework.CurrentUser.DisplayName)
            Return Find(Of History)({id}, Nothing, Nothing)(0)
        End Function

        ''' <summary>A history of the contact, written at once.</summary>
        Public Function CreateHistory(ByVal Contact As Contacts.Contact, ByVal UserID As Guid, ByVal Type As HistoryType, ByVal IsPrivate As Boolean, ByVal StartTime As Date, ByVal EndTime As Date, ByVal Regarding As String, ByVal Details As String) As History
            Dim d As New DBFieldDescriptor("StartTime", "", "Date Time", "DATETIME", Nothing)
            Dim id As Guid = Guid.NewGuid
            ' This stub stores neither UserID nor IsPrivate: the history's manager is always the
            ' current user's display name, and the history is never private, unlike ACT!, which
            ' keeps the given user and privacy.
            Framework.Execute("INSERT INTO TBL_HISTORY (HISTORYID, HISTORYTYPEID, REGARDING, DETAILS, STARTTIME, ENDTIME, MANAGERUSERNAME) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                              id.ToString, If(Type Is Nothing, Nothing, CObj(Type.ID)), Regarding, Details, d.ToDatabase(StartTime), d.ToDatabase(EndTime), Framework.CurrentUser.DisplayName)
            If Contact IsNot Nothing Then Framework.Execute("INSERT INTO TBL_RECORDLINK VALUES ('HISTORY', @p0, 'CONTACT', @p1)", id.ToString, Contact.ID.ToString)
            Dim history As History = Find(Of History)({id}, Nothing, Nothing)(0)
            RaiseEvent CreateHistoryComplete(history)
            Return history
        End Function
    End Class

End Namespace

Namespace Act.Framework.Opportunities

    Public Delegate Sub OpportunityAddedEventHandler(ByVal OpportunityName As String, ByVal OpportunityID As Guid)

    Partial Public Class OpportunityList
        Public ReadOnly Property OpportunityFieldDescriptors As New List(Of PropertyDescriptor)
    End Class

    Partial Public Class OpportunityManager
        Public Event AddOpportunity As OpportunityAddedEventHandler
        Public Event OpportunityDeleted As EventHandler

        ''' <summary>A field found as for any entity (TBL_OPPORTUNITY.NAME...), as the opportunities' own field of that display name if there is one.</summary>
        Friend Overrides Function FindField(ByVal Name As String) As DBFieldDescriptor
            Dim fd As DBFieldDescriptor = MyBase.FindField(Name)
            Return If(fd Is Nothing, Nothing, If(GetFieldDescriptors.FirstOrDefault(Function(f) f.DisplayName = fd.DisplayName), fd))
        End Function

        ''' <summary>A new opportunity of the contacts at the stage, written at once (the private flag is not kept).</summary>
        Public Function CreateOpportunity(ByVal Name As String, ByVal Contacts As Contacts.ContactList, ByVal Status As OpportunityStatus, ByVal Stage As Stage,
                                          Optional ByVal Total As Decimal = 0, Optional ByVal EstimatedCloseDate As Date = Nothing, Optional ByVal IsPrivate As Boolean = False) As Opportunity
            Dim id As Guid = Guid.NewGuid
            Framework.Execute("INSERT INTO TBL_OPPORTUNITY (OPPORTUNITYID, NAME, STAGEID, STATUSNUM, PROBABILITY, TOTAL, ESTCLOSEDATE, MANAGERUSERNAME, CREATEDATE) VALUES (@p0, @p1, @p2, @p3, 0, @p4, @p5, @p6, datetime('now'))",
                              id.ToString, Name, If(Stage Is Nothing, Nothing, Stage.ID.ToString), CInt(Status), Total,
                              If(EstimatedCloseDate = Nothing, Nothing, EstimatedCloseDate.ToString("yyyy-MM-dd HH:mm:ss")), Framework.CurrentUser.DisplayName)
            If Contacts IsNot Nothing Then
                For Each c As Contacts.Contact In Contacts
                    Framework.Execute("INSERT INTO TBL_RECORDLINK VALUES ('OPPORTUNITY', @p0, 'CONTACT', @p1)", id.ToString, c.ID.ToString)
                Next
            End If
            RaiseEvent AddOpportunity(Name, id)
            Return GetOpportunities({id}, Nothing)(0)
        End Function
    End Class

    ''' <summary>A field of the opportunities (the stand-in's GetFieldDescriptor gives the plain DBFieldDescriptor).</summary>
    Public Class OpportunityFieldDescriptor
        Inherits DBFieldDescriptor
        Friend Sub New(ByVal Field As DBFieldDescriptor)
            MyBase.New(Field)
        End Sub
    End Class

    Partial Public Class Process
        ''' <summary>The process's stage at the position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Stage
            Get
                Return Stages(Index)
            End Get
        End Property
    End Class

    Partial Public Class StageManager
        ''' <summary>The sales processes in use.</summary>
        Public ReadOnly Property ActiveProcesses As Process()
            Get
                Return Processes
            End Get
        End Property
    End Class

End Namespace

Namespace Act.Framework.Phones

    ''' <summary>A phone number as typed, and its digits.</summary>
    Public Class PhoneNumber
        Public Sub New(ByVal Number As String)
            Me.Number = Number
        End Sub
        Public ReadOnly Property Number As String
        Public ReadOnly Property RawNumber As String
            Get
                Return New String(If(Number, "").Where(Function(c) Char.IsDigit(c)).ToArray)
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return Number
        End Function
    End Class

    ''' <summary>Country calling codes; the user's own country is that of the My Record contact.</summary>
    Public Class PhoneManager
        Private ReadOnly Framework As ActFramework
        ''' <summary>
        ''' This stub knows only these five countries, with the United States and Canada sharing
        ''' "1"; any other country, or Nothing, gives Nothing from GetCountryCodeFromCountry,
        ''' whereas ACT!'s own list covers far more countries.
        ''' </summary>
        Private Shared ReadOnly Codes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"United States", "1"}, {"Canada", "1"}, {"United Kingdom", "44"}, {"Germany", "49"}, {"France", "33"}}

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public Function GetCountryCodeFromCountry(ByVal Country As String) As String
            Dim code As String = Nothing
            Codes.TryGetValue(If(Country, ""), code)
            Return code
        End Function

        Public Sub SetMyRecordCountryName(ByVal Country As String)
            Framework.Execute("UPDATE TBL_CONTACT SET BUSINESS_COUNTRYNAME = @p0 WHERE CONTACTID = @p1", Country, Framework.CurrentUser.MyRecord.ToString)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.SupplementalFiles

    Public Enum AttachmentMate
        History
        Activity
        Note
    End Enum

    ''' <summary>A file kept in the workgroup's Attachments folder.</summary>
    Public Class Attachment
        Public Sub New(ByVal FileName As String, ByVal DisplayName As String)
            Me.FileName = FileName
            Me.DisplayName = DisplayName
        End Sub
        Public ReadOnly Property FileName As String
        Public ReadOnly Property DisplayName As String
    End Class

    Partial Public Class SupplementalFileManager
        ''' <summary>Copies (or moves) the file into Attachments and returns it.</summary>
        Public Function CreateAttachment(ByVal Mate As AttachmentMate, ByVal SourceFile As String, ByVal DisplayName As String, ByVal Move As Boolean) As Attachment
            Dim folder As String = Path.Combine(Workgroup.Path, "Attachments")
            Directory.CreateDirectory(folder)
            Dim target As String = Path.Combine(folder, Path.GetFileName(SourceFile))
            File.Copy(SourceFile, target, True)
            If Move Then File.Delete(SourceFile)
            Return New Attachment(target, DisplayName)
        End Function
    End Class

End Namespace

Namespace Act.Framework.Features

    ''' <summary>The things a role may be allowed to do.</summary>
    Public Enum FeatureManager
        DataExchange_ExportToExcel_ListViewsOnly
        DataExchange_Export
    End Enum

End Namespace

Namespace Act.Framework.MetaData

    ''' <summary>The schema could not be read (for example the database timed out).</summary>
    Public Class SchemaLoadException
        Inherits Exception
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Users

    Partial Public Class Role
        ''' <summary>Administrators and managers may do everything; other roles may export lists only.</summary>
        Public Function CanI(ByVal User As User, ByVal Feature As Features.FeatureManager) As Boolean
            ' This stub ignores the User argument and decides by the role's name alone, so any
            ' role other than Administrator or Manager may only export list views to Excel; ACT!
            ' checks the permissions set for the role instead.
            Select Case Name
                Case "Administrator", "Manager" : Return True
                Case Else : Return Feature = Features.FeatureManager.DataExchange_ExportToExcel_ListViewsOnly
            End Select
        End Function
    End Class

End Namespace

Namespace Act.Framework

    Partial Public Class ActFramework
        Public ReadOnly Property PhoneManager As Phones.PhoneManager
            Get
                Return New Phones.PhoneManager(Me)
            End Get
        End Property

        Public ReadOnly Property Templates As New Database.TemplateManager
    End Class

End Namespace

Namespace Act.Framework.Database

    ''' <summary>The field templates (phone formats) saved.</summary>
    Public Class TemplateManager
        Private ReadOnly Saved As New List(Of PhoneTemplate)
        Public Sub Save(ByVal Template As PhoneTemplate)
            Saved.RemoveAll(Function(t) t.FieldName = Template.FieldName AndAlso t.RecordType = Template.RecordType)
            Saved.Add(Template)
        End Sub
    End Class

    Partial Public Class FieldManager
        Public Function GetFields(ByVal Entity As CustomEntities.CustomEntityDescriptor) As FieldDescriptorCollection
            Return GetFieldsOf(Entity.Name)
        End Function
    End Class

End Namespace
