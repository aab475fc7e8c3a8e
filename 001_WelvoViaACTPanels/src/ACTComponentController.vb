' Builds the field lists that reports and panels use for each kind of ACT record, and resolves one
' related record for a field, such as the contact behind an opportunity. Each Get...Fields method
' wraps the platform's field descriptors in ACTField objects and appends DynamicACTField entries
' whose values come from private df callbacks, each given a field name and the record.
' GetSubComponent walks from a parent record to one related record, sometimes by calling itself
' through an intermediate type, and keeps results in a shared, size-limited list keyed by parent,
' types, table, field and tag. Sync fields parse the platform's sync event log and a sync preview
' report from the database; both are held in shared strings that their loaders reload after ten
' minutes. GetField rebuilds one type's list and picks a single field by name or display name.
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.Activities
Imports Act.Framework.Contacts
Imports Act.Framework.CustomEntities
Imports Act.Framework.Notes
Imports Act.Framework.Histories
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.Opportunities
Imports Act.Framework.Users

Imports DRARAVAN
Imports System.Reflection
Imports WelvoVia.Utils
Imports System.Configuration

''' <summary>
''' Every member is Shared, so the lookup cache, the two sync text caches and the notice flag below
''' are process-wide and seen by every caller.
''' </summary>
Public Class ACTComponentController

    '********************************************************************
    '* This Class does:
    '*
    '*      NOTE:   All GetField functions create fields dynamically
    '*              This allows us to add, change, remove fields
    '*              without us doing anything -- just by editing
    '*              fields in the User Manager. Making this class
    '*              special is that you pass in the Act.Framework
    '*              field object.  Doing this allows the class
    '*              to access the fielddescriptor name and the
    '*              display name.
    '*
    '*      1.  Retrieves Activity fields
    '*      2.  Retrieves Contact fields
    '*      3.  Retrieves History fields
    '*      4.  Retrieves Note fields
    '*      5.  Retrieves Customer fields
    '*      6.  Retrieves Product fields
    '*      7.  Retrieves Opportunity fields
    '*      8.  Retrieves User fields
    '*      9.  Retrieves SyncDB fields
    '*      10. Retrieves CustomSubEntity fields
    '*      11. Retrieves IconIdentifierMargin fields
    '*
    '*      And when needed, can be used to get a SubComponent
    '*      of a specific component, say the "Contact" component
    '*      for an Activity (since a usual activity can have
    '*      multiple contacts attached to it).
    '*
    '*      This eliminates a lot of code and it mucking up
    '*      the main code, and separates it into its own file.
    '********************************************************************

    Private Const DEFAULTCACHESIZE As Integer = 1000
    ''' <summary>
    ''' Kept as text and filled on the first AddToCache call, either from the LookupCacheSize app
    ''' setting or from DEFAULTCACHESIZE when that setting is absent; once it holds a value it is
    ''' not read again for the life of the process.
    ''' </summary>
    Private Shared CacheSize As String
    ''' <summary>
    ''' Lookup results in order of last use: AddToCache appends and GetResultFromCache moves a hit
    ''' to the end, so index 0 holds the entry least recently added or hit.
    ''' </summary>
    Private Shared Cache As New List(Of CachedItem)
    ''' <summary>
    ''' One GetSubComponent lookup: the parent record, the parent and sub types, table name, tag and
    ''' field descriptor that make up the key, plus the related record that was found. Entries are
    ''' matched only through the Hash string built in the constructor, never by comparing the fields
    ''' themselves.
    ''' </summary>
    Private Class CachedItem

        ''' <summary>
        ''' Result plays no part in the key, so a probe built with Nothing as its result finds an
        ''' entry stored with any result.
        ''' </summary>
        Public Sub New(ByVal Component As Object, ByVal ParentType As Globals.ComponentTypes, ByVal SubType As Globals.ComponentTypes, ByVal TableName As String, ByVal Tag As Object, ByVal FieldDescriptor As DBFieldDescriptor, ByVal Result As Object)
            Me.Component = Component
            Me.ParentType = ParentType
            Me.SubType = SubType
            Me.TableName = TableName
            Me.Tag = Tag
            Me.FieldDescriptor = FieldDescriptor
            Me.Result = Result
            If FieldDescriptor IsNot Nothing Then
                ' The key joins the parent's hash code, both type names, the table name and the
                ' field's display name. For example, a parent hashing to 12345, with Opportunity
                ' and Contact, table X and display name Stage, gives
                ' "12345OpportunityContactXStage". A missing descriptor puts "(none)" in place of
                ' the display name.
                Me.Hash = Component.GetHashCode & ParentType.ToString & SubType.ToString & TableName.ToString & FieldDescriptor.DisplayName
            Else
                Me.Hash = Component.GetHashCode & ParentType.ToString & SubType.ToString & TableName.ToString & "(none)"
            End If
            ' A tag, such as the Relationship set on custom-entity fields, appends its own hash
            ' code. The same parent and field reached through different relationships therefore
            ' get separate entries.
            If Not Tag Is Nothing Then
                Me.Hash &= Tag.GetHashCode
            End If
        End Sub

        ''' <summary>
        ''' The parent object stays referenced by the entry, although the key uses only its hash
        ''' code.
        ''' </summary>
        Public Component As Object
        Public ParentType As Globals.ComponentTypes
        Public SubType As Globals.ComponentTypes
        Public TableName As String
        Public FieldDescriptor As DBFieldDescriptor
        Public Tag As Object

        ''' <summary>
        ''' The related record that was found. It may be Nothing, and a Nothing result is served
        ''' from the cache like any other.
        ''' </summary>
        Public Result As Object
        ''' <summary>
        ''' This starting value is always replaced in the constructor by the composed key.
        ''' </summary>
        Public Hash As String = Rnd() * 1000000
    End Class
    ''' <summary>
    ''' Eviction is by count only. When the list already holds more than the limit, the single entry
    ''' at index 0, which is the least recently used, is removed before the new one is appended.
    ''' Duplicates are not checked here; GetSubComponent adds an entry only after its own lookup has
    ''' missed.
    ''' </summary>
    Private Shared Sub AddToCache(ByVal CachedItem As CachedItem)
        'THIS GETS CALLED A LOT - IT EATS UP A LOT OF CPU.

        'GET THE CACHE SIZE FROM THE CONFIG FILE IF NOT ALREADY GOTTEN
        If String.IsNullOrEmpty(CacheSize) Then
            Dim cfgFile As System.Configuration.Configuration
            ' Opens the .config file that belongs to the executing assembly's own file path, so
            ' the setting is read from that assembly's configuration.
            cfgFile = ConfigurationManager.OpenExeConfiguration(System.Reflection.Assembly.GetExecutingAssembly().Location)
            If cfgFile.AppSettings.Settings("LookupCacheSize") IsNot Nothing Then
                CacheSize = cfgFile.AppSettings.Settings("LookupCacheSize").Value
            Else
                CacheSize = DEFAULTCACHESIZE
            End If
        End If
        ' CacheSize is text, so this comparison converts it to a number. With the default of 1000,
        ' the list grows to 1001 entries and then stays there, because each later add first
        ' removes one entry.
        If Cache.Count > CacheSize Then
            Cache.RemoveAt(0)
        End If
        Cache.Add(CachedItem)
    End Sub
    ''' <summary>
    ''' Scans the whole list, comparing Hash strings; the probe item passed in carries no result and
    ''' is never stored. On a hit, the entry is moved to the end to mark it as recently used, and
    ''' the stored entry itself is returned so callers read its Result. On a miss, Nothing is
    ''' returned.
    ''' </summary>
    Private Shared Function GetResultFromCache(ByVal CachedItem As CachedItem) As Object
        Dim _CachedItem As CachedItem = Nothing
        For Each ci As CachedItem In Cache
            If ci.Hash = CachedItem.Hash Then
                _CachedItem = ci
                Exit For
            End If
        Next
        If _CachedItem IsNot Nothing Then
            Cache.Remove(_CachedItem)
            Cache.Add(_CachedItem)
            Return _CachedItem
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Entries never expire by time and are keyed by the parent's hash code. Besides count-based
    ''' eviction, this is the only way to forget lookups that were made before related records
    ''' changed.
    ''' </summary>
    Public Shared Sub ClearCache()
        Cache.Clear()
    End Sub
    ''' <summary>
    ''' Set the first time the missing-method notice is shown, so the log entry and the message box
    ''' appear once per process rather than once per field.
    ''' </summary>
    Private Shared UnsupportedDesignerErrorShown As Boolean = False
    ''' <summary>
    ''' Cached copy of the sync event log, with its separator runs collapsed, plus the time it was
    ''' read. dfNumSyncsCompleted reloads it when it is empty or more than ten minutes old.
    ''' </summary>
    Shared SyncEventLog As String = ""
    Shared SyncEventLogSetTime As DateTime
    ''' <summary>
    ''' Text of the sync preview report and the time it was last requested. GetSyncPreviewReport
    ''' refreshes it when it is empty or more than ten minutes old, and dfSyncRemoteInfo parses it.
    ''' </summary>
    Shared SyncPreviewReport As String
    Shared SyncPreviewSetTime As DateTime

    ''' <summary>
    ''' Works out the parent type from the exact runtime class and forwards to the overload that
    ''' takes that type. An object of a subclass matches none of these tests, so its parent type
    ''' stays at the enum's default value. Failures come back as text: "No Data" after a missing
    ''' method and "" after any other error, so callers can receive a string instead of a record.
    ''' </summary>
    Public Shared Function GetSubComponent(ByVal ACTField As ACTField, ByVal Component As Object, ByVal SubType As Globals.ComponentTypes, ByVal TableName As String, ByVal FieldDescriptor As DBFieldDescriptor) As Object
        Dim ParentType As Globals.ComponentTypes
        Try
            If Component.GetType Is GetType(Activities.Activity) Then
                ParentType = Globals.ComponentTypes.Activity
            ElseIf Component.GetType Is GetType(Contact) Then
                ParentType = Globals.ComponentTypes.Contact
            ElseIf Component.GetType Is GetType(History) Then
                ParentType = Globals.ComponentTypes.History
            ElseIf Component.GetType Is GetType(Note) Then
                ParentType = Globals.ComponentTypes.Note
            ElseIf Component.GetType Is GetType(Opportunity) Then
                ParentType = Globals.ComponentTypes.Opportunity
            ElseIf Component.GetType Is GetType(OpportunityProduct) Then
                ParentType = Globals.ComponentTypes.Product
            ElseIf Component.GetType Is GetType(Company) Then
                ParentType = Globals.ComponentTypes.Company
            ElseIf Component.GetType Is GetType(CustomSubEntity) Then
                ParentType = Globals.ComponentTypes.CustomSubEntity
            End If

            Return GetSubComponent(ACTField, Component, ParentType, SubType, TableName, FieldDescriptor)

        Catch mmEx As MissingMethodException
            'when trying to get a report for a designer report in an older version, we are calling methods that dont exist.
            If mmEx.Message.Contains("DRARAVAN.") Then
                ' Reached only when the exception message contains the checked namespace prefix;
                ' other missing methods just return "No Data". The flag limits the message box to
                ' a single showing.
                If UnsupportedDesignerErrorShown = False Then
                    Logging.WriteToLog("You have an unsupported version of WelvoVia Designer running.  Please upgrade to the latest version of WelvoVia Designer for compatibility: " & mmEx.ToString, Logging.DiagnosticLevel.OnlyCritical)
                    MsgBox("You have an unsupported version of WelvoVia Designer running.  Please upgrade to the latest version of WelvoVia Designer for compatibility.", MsgBoxStyle.Information)
                    UnsupportedDesignerErrorShown = True
                End If
            End If

            Return "No Data"

        Catch ex As Exception
            Logging.WriteToLog("There was an unexpected error retrieving field values: " & ex.ToString, Logging.DiagnosticLevel.OnlyCritical)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Resolves one related record of type SubType for a parent of type ParentType, checking the
    ''' shared cache first and caching whatever it ends with, including Nothing. Combinations not
    ''' handled below leave Component unchanged, so the parent itself is returned. Chained cases
    ''' call this method again, which caches each intermediate step too. The CustomSubEntity
    ''' branches that return early skip the caching at the end.
    ''' </summary>
    Public Shared Function GetSubComponent(ByVal ACTField As ACTField, ByVal Component As Object, ByVal ParentType As Globals.ComponentTypes, ByVal SubType As Globals.ComponentTypes, ByVal TableName As String, ByVal FieldDescriptor As DBFieldDescriptor) As Object
        Dim cachedItem As CachedItem
        ' The key uses the field's Tag when a field is given, matching the key that is stored at
        ' the end of this method.
        If ACTField IsNot Nothing Then
            cachedItem = GetResultFromCache(New CachedItem(Component, ParentType, SubType, TableName, ACTField.Tag, FieldDescriptor, Nothing))
        Else
            cachedItem = GetResultFromCache(New CachedItem(Component, ParentType, SubType, TableName, Nothing, FieldDescriptor, Nothing))
        End If
        ' A hit returns the stored result even when that result is Nothing. A lookup that found
        ' nothing is therefore not retried until its entry is evicted or ClearCache is called.
        If Not cachedItem Is Nothing Then
            Return cachedItem.Result
        End If

        ' Component is overwritten with the related record below. The original parent is kept here
        ' so the cache key can be built from the same parent that later calls will pass in.
        Dim LogicalParentBackup As Object = Component
        Try
            Select Case ParentType
                Case Globals.ComponentTypes.Opportunity
                    Select Case SubType
                        ' Takes the opportunity's first contact. With no contacts the index
                        ' throws, and the handler at the bottom turns that into a Nothing result.
                        Case Globals.ComponentTypes.Contact
                            'GET PRIMARY CONTACT FROM OPPORTUNITY
                            'subcomponent, say the "Contact" component
                            'for an Opportunity
                            Component = CType(Component, Act.Framework.Opportunities.Opportunity).Contacts(0)

                        Case Globals.ComponentTypes.Company
                            ' Companies come from the opportunity's associated-company list; the
                            ' first one is used, and an empty list gives Nothing.
                            Dim companies As Act.Framework.Companies.CompanyList = CType(Component, Act.Framework.Opportunities.Opportunity).GetAssociatedCompanies(Globals.ACTApp.Companies)
                            If companies.Count > 0 Then
                                Component = companies(0)
                            Else
                                Component = Nothing
                            End If

                        Case Globals.ComponentTypes.Activity
                            ' Two-step chain: the opportunity's first contact, then that contact's
                            ' next open activity through the Contact/Activity case below. A
                            ' Nothing contact makes the inner call throw while it builds its key,
                            ' and this call's handler then yields Nothing.
                            Dim Contact As Contact = GetSubComponent(ACTField, Component, ParentType, Globals.ComponentTypes.Contact, TableName, FieldDescriptor)
                            Dim Activity As Activities.Activity = GetSubComponent(ACTField, Contact, Globals.ComponentTypes.Contact, Globals.ComponentTypes.Activity, TableName, FieldDescriptor)
                            'GET Contact FROM Activity - Now that we have linked Activities
                            'to Contacts, let's get the Contact attached to the Activity
                            'that is attached to the Opportunity. :-)
                            Component = Activity

                    End Select

                Case Globals.ComponentTypes.Activity
                    Select Case SubType
                        Case Globals.ComponentTypes.Contact
                            ' Only the first attached contact is used: its key is looked up in the
                            ' contact manager and the first match is returned. An activity with no
                            ' contacts gives Nothing.
                            If CType(Component, Activities.Activity).ActivityContacts.Count > 0 Then
                                Dim ActivityContact As ActivityContact = CType(Component, Activities.Activity).ActivityContacts(0)
                                Component = Globals.ACTApp.Contacts.GetContactsByID(Nothing, New Guid() {ActivityContact.Key})(0)
                            Else
                                Component = Nothing
                            End If


                        Case Globals.ComponentTypes.Company
                            ' An activity's company is found through the activity's first contact
                            ' and then that contact's company ID, with each step cached
                            ' separately.
                            Dim Contact As Contact = GetSubComponent(ACTField, Component, ParentType, Globals.ComponentTypes.Contact, TableName, FieldDescriptor)
                            Component = GetSubComponent(ACTField, Contact, Globals.ComponentTypes.Contact, Globals.ComponentTypes.Company, TableName, FieldDescriptor)
                    End Select

                Case Globals.ComponentTypes.History
                    Select Case SubType
                        Case Globals.ComponentTypes.Contact
                            ' The history's contact is the first entry of its ContactList. An
                            ' empty list throws and ends as Nothing, while the Company and Group
                            ' cases below check for a missing or empty list first.
                            Component = CType(Component, Histories.History).ContactList(0)

                        Case Globals.ComponentTypes.Company
                            If Not CType(Component, Histories.History).CompanyList Is Nothing AndAlso _
                               CType(Component, Histories.History).CompanyList.Count > 0 Then
                                Component = CType(Component, Histories.History).CompanyList(0)
                            Else
                                Component = Nothing
                            End If

                        Case Globals.ComponentTypes.Group
                            If Not CType(Component, Histories.History).GroupList Is Nothing AndAlso _
                               CType(Component, Histories.History).GroupList.Count > 0 Then
                                Component = CType(Component, Histories.History).GroupList(0)
                            Else
                                Component = Nothing
                            End If
                    End Select

                Case Globals.ComponentTypes.Note
                    Select Case SubType
                        Case Globals.ComponentTypes.Contact
                            ' Same pattern as for histories: the first listed contact, or a
                            ' checked first company.
                            Component = CType(Component, Note).ContactList(0)

                        Case Globals.ComponentTypes.Company
                            If Not CType(Component, Note).CompanyList Is Nothing AndAlso _
                               CType(Component, Note).CompanyList.Count > 0 Then
                                Component = CType(Component, Note).CompanyList(0)
                            Else
                                Component = Nothing
                            End If
                    End Select

                Case Globals.ComponentTypes.Contact
                    Select Case SubType
                        Case Globals.ComponentTypes.Company
                            ' A contact with no company carries the empty GUID, and comparing the
                            ' text forms treats that as having no company. Otherwise the company
                            ' is fetched by ID and the first match is used.
                            Dim CompanyID As Guid = CType(Component, Contact).CompanyID
                            If CompanyID.ToString <> Guid.Empty.ToString Then
                                Component = Globals.ACTApp.Companies.GetCompaniesByID(Nothing, New Guid() {CompanyID})(0)
                            Else
                                Component = Nothing
                            End If

                        Case Globals.ComponentTypes.Activity
                            ' Sorted by ContactPrimaryID, not by StartTime, so the loop below
                            ' compares start times itself.
                            Dim ActivityCriteria As New ActivitySortCriteria(New ActivityFieldDescriptor(ActivityField.ContactPrimaryID), System.ComponentModel.ListSortDirection.Ascending)
                            ' The filter passes only activities whose ListDisplayCompleted value
                            ' equals "False", so completed activities never reach the loop below.
                            Dim ActivityFilter As IActivityFilterCriteria() = _
                                              {New ActivityComparisonFilterCriteria _
                                                         (New ActivityFieldDescriptor(ActivityField.ListDisplayCompleted), _
                                                          ComparisonFilterCriteria.Operation.Equals, _
                                                          "False")}
                            Dim ContactActivities As ActivityList = Globals.ACTApp.Activities.GetActivitiesForContact(ActivityCriteria, ActivityFilter, Component, FirstInstanceRestriction.UseFirstInstance)
                            If ContactActivities.Count > 0 Then
                                Dim FoundFirstActivityAfterToday As Boolean = False
                                ' Activities starting before today's midnight are skipped. Of
                                ' those starting today or later, the one with the earliest
                                ' StartTime is taken, whatever its place in the list.
                                For Each activity As Activities.Activity In ContactActivities
                                    If activity.StartTime >= New Date(Now.Year, Now.Month, Now.Day) Then
                                        ' When the first qualifying activity is found, Component
                                        ' still holds the contact; OrElse keeps the cast to
                                        ' Activity from running until an activity has been stored.
                                        ' Example: start times of yesterday 09:00, tomorrow 14:00
                                        ' and today 16:00 give this sequence: yesterday is
                                        ' skipped, tomorrow is stored, then today 16:00 replaces
                                        ' it as the earlier start.
                                        If Not FoundFirstActivityAfterToday OrElse activity.StartTime < CType(Component, Activities.Activity).StartTime Then
                                            Component = activity
                                            FoundFirstActivityAfterToday = True
                                        End If
                                    End If

                                Next
                                ' If there is no open activity from today onward, the result is
                                ' Nothing rather than the contact.
                                If Not FoundFirstActivityAfterToday Then
                                    Component = Nothing
                                End If

                            Else
                                Component = Nothing
                            End If
                    End Select

                Case Globals.ComponentTypes.Company
                    ' No sub types are resolved for a company parent, so the company itself is
                    ' returned and cached.
                    Select Case SubType
                    End Select

                Case Globals.ComponentTypes.Product
                    Select Case SubType
                        Case Globals.ComponentTypes.Opportunity
                            'get Opportunity object for an OpportunityProduct object
                            Dim OpportunityID As Guid = CType(Component, OpportunityProduct).OpportunityID
                            ' The product's OpportunityID is fetched with GetOpportunities and the
                            ' first match is taken. If nothing matches, the index throws and the
                            ' handler gives Nothing.
                            Component = Globals.ACTApp.Opportunities.GetOpportunities(New Guid() {OpportunityID}, Nothing)(0)

                        Case Globals.ComponentTypes.Contact
                            Dim OpportunityID As Guid = CType(Component, OpportunityProduct).OpportunityID
                            ' Same lookup as in the Opportunity case, but checked for an empty
                            ' list. The contact then comes from the Opportunity/Contact case,
                            ' which is the opportunity's first contact.
                            Dim Opportunities As Act.Framework.Opportunities.OpportunityList = Globals.ACTApp.Opportunities.GetOpportunities(New Guid() {OpportunityID}, Nothing)
                            Dim Opportunity As Act.Framework.Opportunities.Opportunity = Nothing
                            If Opportunities.Count > 0 Then
                                Opportunity = Opportunities(0)
                                Dim Contact As Contact = GetSubComponent(ACTField, Opportunity, Globals.ComponentTypes.Opportunity, Globals.ComponentTypes.Contact, TableName, FieldDescriptor)
                                Component = Contact
                            Else
                                Opportunity = Nothing
                                Component = Nothing
                            End If

                        Case Globals.ComponentTypes.Activity
                            ' Product to activity runs through the opportunity, its first contact
                            ' and that contact's next open activity. Each step is a recursive call
                            ' that is cached on its own.
                            Dim Opportunity As Opportunity = CType(GetSubComponent(ACTField, Component, Globals.ComponentTypes.Product, Globals.ComponentTypes.Opportunity, TableName, FieldDescriptor), Opportunity)
                            Dim Activity As Activities.Activity = GetSubComponent(ACTField, Opportunity, Globals.ComponentTypes.Opportunity, Globals.ComponentTypes.Activity, TableName, FieldDescriptor)
                            Component = Activity

                        Case Globals.ComponentTypes.Company
                            ' Product to company goes through the opportunity, its first contact
                            ' and that contact's company. It does not use the associated-company
                            ' list that the Opportunity/Company case reads.
                            Dim Opportunity As Opportunity = CType(GetSubComponent(ACTField, Component, Globals.ComponentTypes.Product, Globals.ComponentTypes.Opportunity, TableName, FieldDescriptor), Opportunity)
                            Dim Contact As Contact = GetSubComponent(ACTField, Opportunity, Globals.ComponentTypes.Opportunity, Globals.ComponentTypes.Contact, TableName, FieldDescriptor)
                            Dim Company As Company = GetSubComponent(ACTField, Contact, Globals.ComponentTypes.Contact, Globals.ComponentTypes.Company, TableName, FieldDescriptor)
                            Component = Company
                    End Select

                Case Globals.ComponentTypes.User
                    Select Case SubType
                        ' Nothing is looked up for a user, so the user itself comes back.
                        Case Globals.ComponentTypes.Activity
                            'usually not used
                    End Select

                Case Globals.ComponentTypes.CustomSubEntity
                    ' The parent must be a CustomSubEntity. Every case below reads ACTField.Tag
                    ' directly, so a field must be passed in; otherwise the handler yields
                    ' Nothing.
                    Dim SubEntity As CustomSubEntity = Component
                    Select Case SubType
                        Case Globals.ComponentTypes.Contact
                            'get the contact(s) that are attached to this customsubentity, if the linked to object is a contact, the line (== nothing) will be true
                            Dim Contacts As ContactList = Nothing
                            Dim rel As Relationship = ACTField.Tag
                            ' With no relationship, or when its child-table field is the contact
                            ' field itself, the entity's own attached contacts are used.
                            ' Otherwise, the child-table field holds a contact ID as text; it is
                            ' read from this entity, turned into a GUID and fetched directly. That
                            ' direct path returns at once and is not cached.
                            If rel Is Nothing OrElse rel.ChildTableField Is Nothing OrElse rel.ChildTableField.IsContactField = True Then
                                Contacts = SubEntity.GetContacts(Nothing)
                            Else
                                '********get related object from key
                                Dim CID As String = CType(rel.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor.GetValue(Component)
                                Component = Globals.ACTApp.Contacts.GetContactsByID(Nothing, New Guid() {New Guid(CID)})(0)
                                Return Component
                            End If

                            If Not Contacts Is Nothing AndAlso Contacts.Count > 0 Then
                                Component = Contacts(0)
                            Else
                                Component = Nothing
                            End If

                        Case Globals.ComponentTypes.Company
                            'get the contact(s) that are attached to this customsubentity, if the linked to object is a contact, the line (== nothing) will be true
                            Dim Companies As CompanyList = Nothing
                            Dim rel As Relationship = ACTField.Tag
                            ' Same pattern for companies: either the entity's own companies, or a
                            ' company ID read from the relationship's child-table field and
                            ' fetched directly without caching.
                            If rel Is Nothing OrElse rel.ChildTableField.IsCompanyField = True Then
                                Companies = SubEntity.GetCompanies(Nothing)
                            Else
                                '********get related object from key
                                Dim CID As String = CType(rel.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor.GetValue(Component)
                                Component = Globals.ACTApp.Companies.GetCompaniesByID(Nothing, New Guid() {New Guid(CID)})(0)
                                Return Component
                            End If

                            If Not Companies Is Nothing AndAlso Companies.Count > 0 Then
                                Component = Companies(0)
                            Else
                                Component = Nothing
                            End If

                        Case Globals.ComponentTypes.Group
                            'get the contact(s) that are attached to this customsubentity, if the linked to object is a contact, the line (== nothing) will be true
                            Dim Groups As GroupList = Nothing
                            Dim rel As Relationship = ACTField.Tag
                            ' Same pattern for groups: either the entity's own groups, or a group
                            ' ID read through the relationship and returned uncached.
                            If rel Is Nothing OrElse rel.ChildTableField.IsGroupField = True Then
                                Groups = SubEntity.GetGroups(Nothing)
                            Else
                                '********get related object from key
                                Dim GID As String = CType(rel.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor.GetValue(Component)
                                Component = Globals.ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(GID)})(0)
                                Return Component
                            End If

                            If Not Groups Is Nothing AndAlso Groups.Count > 0 Then
                                Component = Groups(0)
                            Else
                                Component = Nothing
                            End If

                        Case Globals.ComponentTypes.Activity
                            ' Activities and opportunities have no fallback to the entity's own
                            ' lists. The relationship is required, and its child-table field
                            ' supplies the ID, which is fetched and returned without caching. For
                            ' activities, the instances for that activity ID are fetched and the
                            ' first one is used.
                            Dim rel As Relationship = ACTField.Tag
                            Dim AID As String = CType(rel.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor.GetValue(Component)
                            Component = Globals.ACTApp.Activities.GetActivityInstancesByActivityId(New Guid() {New Guid(AID)})(0)
                            Return Component

                        Case Globals.ComponentTypes.Opportunity
                            Dim rel As Relationship = ACTField.Tag
                            Dim OID As String = CType(rel.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor.GetValue(Component)
                            Component = Globals.ACTApp.Opportunities.GetOpportunities(New Guid() {New Guid(OID)}, Nothing)(0)
                            Return Component

                        Case Globals.ComponentTypes.CustomSubEntity
                            'this means, this customsub relates custom sub to a table with the customfield attached to it.
                            'in the customsubreport relates to different pages
                            Dim result As Object = Nothing
                            Try
                                ' The field's own value is tried first; any error is swallowed and
                                ' treated as no value.
                                result = FieldDescriptor.GetValue(Component)
                            Catch
                            End Try
                            ' When the field gives no value, the related custom-table row is
                            ' looked up instead and returned directly, without caching. When it
                            ' does give a value, Component is left as the same entity, and that
                            ' entity is what gets cached and returned.
                            If result Is Nothing Then
                                Try
                                    Return GetSubComponentCustomTable(Component, ParentType, SubType, TableName, FieldDescriptor, ACTField)
                                Catch mmEx As MissingMethodException
                                    'when trying to get a report for a designer report in an older version, we are calling methods that dont exist.
                                    If UnsupportedDesignerErrorShown = False Then
                                        Logging.WriteToLog("You have an unsupported version of WelvoVia Designer running.  Please upgrade to the latest version of WelvoVia Designer for compatibility: " & mmEx.ToString, Logging.DiagnosticLevel.OnlyCritical)
                                        MsgBox("You have an unsupported version of WelvoVia Designer running.  Please upgrade to the latest version of WelvoVia Designer for compatibility.", MsgBoxStyle.Information)
                                        UnsupportedDesignerErrorShown = True
                                    End If
                                    Return "No Data"
                                End Try

                            End If
                    End Select
            End Select

        Catch ex As Exception
            ' Any failure in the branches above, including an empty list being indexed, is logged
            ' and becomes a Nothing result, which is still cached below.
            Logging.WriteToLog("There was an error in GetSubComponent: " & ex.ToString, Logging.DiagnosticLevel.OnlyCritical)
            Component = Nothing
        End Try

        ' The result is stored under the original parent, not the related record, so the next call
        ' with the same parent, types, table, field and tag finds it.
        If Not ACTField Is Nothing Then
            Dim CI As New CachedItem(LogicalParentBackup, ParentType, SubType, TableName, ACTField.Tag, FieldDescriptor, Component)
            AddToCache(CI)
        Else
            Dim CI As New CachedItem(LogicalParentBackup, ParentType, SubType, TableName, Nothing, FieldDescriptor, Component)
            AddToCache(CI)
        End If

        Return Component
    End Function
    ''' <summary>
    ''' Follows the relationship in the field's Tag. The child-table field's value on this entity is
    ''' taken as the ID of a row in the custom table named TableName, and that row is fetched from
    ''' the table's manager. No relationship, no ID or no matching row gives Nothing; an ID that is
    ''' not a GUID makes the Guid constructor throw to the caller.
    ''' </summary>
    Private Shared Function GetSubComponentCustomTable(ByVal Component As Object, ByVal ParentType As Globals.ComponentTypes, ByVal SubType As Globals.ComponentTypes, ByVal TableName As String, ByVal FieldDescriptor As DBFieldDescriptor, ByVal ACTField As ACTField) As Object
        'TableName is like C%Client
        Dim Rel As Relationship = Nothing
        Rel = ACTField.Tag
        If Not Rel Is Nothing Then
            Dim CID As String = CType(Rel.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor.GetValue(Component)
            If Not CID Is Nothing Then
                Dim SubEntities As CustomEntityList(Of CustomSubEntity) = DRARAVAN.Globals.CTM.CustomTable(TableName).Manager.GetCustomEntitiesByID(Nothing, New Guid() {New Guid(CID)})
                If SubEntities.Count > 0 Then
                    Return SubEntities(0)
                End If
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Wraps every activity descriptor except those with no display name, icon and image fields,
    ''' and a fixed set of time, date, priority and details fields. Details, OccurDate and StartTime
    ''' are then added back as dynamic fields whose callbacks reformat the stored value, so GetField
    ''' by name finds these versions. The whole list is rebuilt on every call.
    ''' </summary>
    Public Shared Function GetActivityFields() As ArrayList
        Dim FieldList As New ArrayList
        Dim ADFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Activities.GetFieldDescriptors
        For Each ADFD As Act.Framework.ComponentModel.DBFieldDescriptor In ADFDs
            If ADFD.DisplayName <> "" AndAlso ADFD.Name.IndexOf("Icon") = -1 AndAlso ADFD.ACTFieldType <> Act.Framework.Database.FieldDataType.Image AndAlso ADFD.Name <> "EndTime" AndAlso ADFD.Name <> "ListDisplayOccurTime" AndAlso ADFD.Name <> "ListDisplayOccurEndTime" AndAlso ADFD.Name <> "OccurEndTime" AndAlso ADFD.Name <> "OccurTime" AndAlso ADFD.Name <> "StartTime" AndAlso ADFD.Name <> "Priority" AndAlso ADFD.Name <> "DurationDaysUp" AndAlso ADFD.Name <> "OccurDate" AndAlso ADFD.DisplayName <> "Details" Then
                FieldList.Add(New ACTField(ADFD, Globals.ComponentTypes.Activity))
            End If
        Next

        'add dynamic fields
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "DayOfWeek", "Day", AddressOf dfActivityDayOfWeek, False, False, IField.DataTypes.None))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "Details", "Details", AddressOf dfDetails))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "OccurDate", "Date", AddressOf dfOccurDate, True, False, IField.DataTypes.Datetime))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "RegardingDetails", "Regarding & Details", AddressOf dfRegardingDetails))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "ScheduledContacts", "Scheduled Contacts", AddressOf dfScheduledContacts))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "DurationHours", "Duration (Hours)", AddressOf dfActivityDuration, False, True, IField.DataTypes.Decimal))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "StartDate", "Start Date", AddressOf dfOccurDate, True, False, IField.DataTypes.Date))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Activity, "StartTime", "Start Time", AddressOf dfActivityStartTime, False, False, IField.DataTypes.Time))

        Return FieldList
    End Function
    ''' <summary>
    ''' Gives the English weekday name of the activity's occur date from the DayOfWeek enumeration,
    ''' such as "Tuesday". A value that CDate cannot convert is logged and gives "".
    ''' </summary>
    Private Shared Function dfActivityDayOfWeek(ByVal Name As String, ByVal Obj As Object) As Object
        Try
            Return CDate(dfOccurDate("", Obj)).DayOfWeek.ToString
        Catch ex As Exception
            Logging.WriteToLog("Could not get the day of week", Logging.DiagnosticLevel.OnlyCritical)
        End Try

        Return ""
    End Function
    ''' <summary>
    ''' Joins contact display names with ";", as in "A;B". With no activity contacts, "" is
    ''' returned.
    ''' </summary>
    Private Shared Function dfScheduledContacts(ByVal Name As String, ByVal Obj As Object) As Object
        Dim Activity As Activities.Activity
        Dim Result As String = ""
        Activity = Obj
        For Each ac As ActivityContact In Activity.ActivityContacts
            Result &= ac.DisplayName & ";"
        Next
        If Result.Length > 0 Then
            Return Result.Substring(0, Result.Length - 1)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Reads the activity's Details value through its descriptor and converts it from rich text, so
    ''' reports show plain text.
    ''' </summary>
    Private Shared Function dfDetails(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Activities.GetFieldDescriptor("Details")
        Dim Result As String = WelvoVia.Globals.ConvertRTFToText(ADFD.GetValue(Obj))
        Return Result
    End Function
    ''' <summary>
    ''' Joins the Regarding value and the plain-text Details with " - ", for example "Call back -
    ''' Send quote". An empty Details still leaves the trailing " - ".
    ''' </summary>
    Private Shared Function dfRegardingDetails(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD1 As DBFieldDescriptor
        ADFD1 = Globals.ACTApp.Activities.GetFieldDescriptor("Regarding")
        Dim ADFD2 As DBFieldDescriptor
        ADFD2 = Globals.ACTApp.Activities.GetFieldDescriptor("Details")
        Dim Regarding As String = ADFD1.GetValue(Obj)
        Dim Details As String = WelvoVia.Globals.ConvertRTFToText(ADFD2.GetValue(Obj))
        Return Regarding & " - " & Details
    End Function
    ''' <summary>
    ''' Reads OccurDate rather than StartTime and returns its short time string in the current
    ''' culture, for example "2:30 PM". A value that does not parse yields a DateTime set to noon
    ''' instead of a string.
    ''' </summary>
    Private Shared Function dfActivityStartTime(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Activities.GetFieldDescriptor("OccurDate")
        Dim StartTime As String = ADFD.GetValue(Obj)
        Dim singleStartTime As DateTime
        If DateTime.TryParse(StartTime, singleStartTime) Then
            Return singleStartTime.ToShortTimeString
        End If
        Dim dt As New DateTime(2000, 1, 1, 12, 0, 0)
        Return dt
    End Function
    ''' <summary>
    ''' Only a timeless activity has its OccurDate text parsed into a DateTime. Other activities,
    ''' timeless ones whose text does not parse, and missing or empty values are returned exactly as
    ''' the descriptor gave them.
    ''' </summary>
    Private Shared Function dfOccurDate(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Activities.GetFieldDescriptor("OccurDate")
        Dim EditFieldValue As Object = ADFD.GetValue(Obj)
        If Not EditFieldValue Is Nothing AndAlso Not EditFieldValue.ToString = "" AndAlso CType(Obj, Act.Framework.Activities.Activity).IsTimeless Then
            Try
                EditFieldValue = DateTime.Parse(EditFieldValue)
            Catch
            End Try
        End If
        Return EditFieldValue
    End Function
    ''' <summary>
    ''' Turns the Duration text into hours by collecting digits and letters into number-and-unit
    ''' phrases; a phrase ends at the first space that follows some letters. Spaces before any
    ''' letters are skipped, so "30 minutes" and "30minutes" read the same. Example: "1 day 2 hours
    ''' 30 minutes" gives 1440 + 120 + 30 = 1590 minutes, returned as 26.5.
    ''' </summary>
    Private Shared Function dfActivityDuration(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Activities.GetFieldDescriptor("Duration")
        Dim Duration As String = ADFD.GetValue(Obj)
        Dim TotalMinutes As Long = 0

        Dim CurNum As String = ""
        Dim CurLet As String = ""
        For i As Integer = 0 To Duration.Length - 1
            If (IsNumeric(Duration(i))) Then
                CurNum &= Duration(i)
            ElseIf CStr(Duration(i)) = " " Then
                If CurLet <> "" Then
                    'AT END OF CURRENT PHRASE

                    Dim Phrase As String = CurNum & " " & CurLet

                    TotalMinutes += fdActivityDurationConvert(Phrase)

                    CurNum = ""
                    CurLet = ""
                End If
            Else
                CurLet &= Duration(i)
            End If
        Next
        ' The last phrase has no trailing space, so it is converted here. An empty Duration
        ' reaches the converter as a blank phrase and adds 0.
        TotalMinutes += fdActivityDurationConvert(CurNum & " " & CurLet)

        Return TotalMinutes / 60
    End Function
    ''' <summary>
    ''' Checks the text after the first space for "day", "hour" or "minute", in that order, so
    ''' plural forms match too, and multiplies the number before the space accordingly. For example,
    ''' "3 hours" gives 180 and "2 days" gives 2880. A phrase with none of these words, such as "5
    ''' weeks", adds 0.
    ''' </summary>
    Private Shared Function fdActivityDurationConvert(ByVal Part As String) As Long
        Part = Trim(Part)

        If Part.Substring(Part.IndexOf(" ") + 1).IndexOf("day") <> -1 Then
            Dim Number As Integer = CInt(Part.Substring(0, Part.IndexOf(" ")))
            Return Number * (60 * 24)
        ElseIf Part.Substring(Part.IndexOf(" ") + 1).IndexOf("hour") <> -1 Then
            Dim Number As Integer = CInt(Part.Substring(0, Part.IndexOf(" ")))
            Return Number * 60
        ElseIf Part.Substring(Part.IndexOf(" ") + 1).IndexOf("minute") <> -1 Then
            Dim Number As Integer = CInt(Part.Substring(0, Part.IndexOf(" ")))
            Return Number
        End If

        'DIDN'T HIT ANY KEYWORDS
        Return 0
    End Function
    ''' <summary>
    ''' Every contact descriptor is wrapped unchanged, and one dynamic field counting days since the
    ''' last edit is appended.
    ''' </summary>
    Public Shared Function GetContactFields() As ArrayList
        Dim FieldList As New ArrayList
        Dim ADFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Contacts.GetContactFieldDescriptors
        For Each ADFD As Act.Framework.ComponentModel.DBFieldDescriptor In ADFDs
            FieldList.Add(New ACTField(ADFD, Globals.ComponentTypes.Contact))
        Next

        'add dynamic fields
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Contact, "NumDaysSinceEdit", "# of Days Since Edit", AddressOf dfNumDaysSinceLastEdited))
        If WelvoVia.Globals.CheckCustomOption("PrideLor") OrElse WelvoVia.Globals.CheckCustomOption("WelvoVia") Then
        End If

        Return FieldList
    End Function
    ''' <summary>
    ''' Whole days between the contact's edit date and now, read through the TBL_CONTACT.EDITDATE
    ''' column descriptor; for example, an edit 2.8 days ago gives 2. An empty or unconvertible date
    ''' gives 0.
    ''' </summary>
    Private Shared Function dfNumDaysSinceLastEdited(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor = Globals.ACTApp.Contacts.GetFieldDescriptor("TBL_CONTACT.EDITDATE", True)
        Try
            Dim EditDate As Date = CDate(ADFD.GetValue(Obj))
            Return Now.Subtract(EditDate).Days
        Catch
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Counts referral associations in the contact's THE_ASSOCIATOR_GUIDS_BY_DC field, whose column
    ''' is found through the contact field list. The value holds entries separated by "|", each of
    ''' the form "id=name:type". An entry counts when its type, in lower case, is one of four
    ''' referral spellings. Example: "a=X:Referral|b=Y:Partner|" gives 1, and the trailing empty
    ''' entry is skipped. A missing descriptor gives "", an empty value 0.
    ''' </summary>
    Private Shared Function dfContactNumAssociations(ByVal Name As String, ByVal Obj As Object) As Object
        Dim Contact As Contact = CType(Obj, Contact)
        Dim ContactDataConnect As ContactFieldDescriptor
        ContactDataConnect = Globals.ACTApp.Contacts.GetContactFieldDescriptor(Globals.ACTApp.Fields.GetFields(RecordType.Contact)("THE_ASSOCIATOR_GUIDS_BY_DC").TableName & "." & Globals.ACTApp.Fields.GetFields(RecordType.Contact)("THE_ASSOCIATOR_GUIDS_BY_DC").ColumnName, True)
        If Not ContactDataConnect Is Nothing Then
            Dim DCString As String = ContactDataConnect.GetValue(Contact)

            If Not DCString Is Nothing AndAlso DCString.Length > 0 Then
                Dim gp() As String = DCString.Split("|")
                Dim NumAssociations As Integer = 0
                For Each g As String In gp
                    If g.Length > 0 Then
                        Dim gs() As String = g.Split("=")
                        Dim AssociationGuid As String = gs(0)
                        Dim NameType As String = gs(1)
                        Dim AssociationType As String = LCase(NameType.Split(":")(1))
                        If AssociationType = "referral" OrElse AssociationType = "refferal" OrElse AssociationType = "refferal(s)" OrElse AssociationType = "referral(s)" Then
                            NumAssociations += 1
                        End If
                    End If
                Next
                Return NumAssociations
            Else
                Return 0
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' History descriptors are wrapped, except the one displayed as Details, which is replaced by a
    ''' dynamic field returning plain text; a dynamic duration in hours is added as well.
    ''' </summary>
    Public Shared Function GetHistoryFields() As ArrayList
        Dim FieldList As New ArrayList
        Dim ADFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Histories.GetFieldDescriptors
        For Each ADFD As Act.Framework.ComponentModel.DBFieldDescriptor In ADFDs
            If ADFD.DisplayName <> "Details" Then
                FieldList.Add(New ACTField(ADFD, Globals.ComponentTypes.History))
            End If
        Next

        'add dynamic fields
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.History, "HistoryDurationHours", "Duration (Hours)", AddressOf dfHistoryDuration, False, True, IField.DataTypes.Decimal))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.History, "Details", "Details", AddressOf dfHistoryDetails))

        Return FieldList
    End Function
    Private Shared Function dfHistoryDetails(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Histories.GetFieldDescriptor("Details")
        Dim Result As String = WelvoVia.Globals.ConvertRTFToText(ADFD.GetValue(Obj))
        Return Result
    End Function
    ''' <summary>
    ''' Same phrase parsing as dfActivityDuration, applied to the history's Duration value; "45
    ''' minutes" gives 45 minutes, returned as 0.75 hours.
    ''' </summary>
    Private Shared Function dfHistoryDuration(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Histories.GetFieldDescriptor("Duration")
        Dim Duration As String = ADFD.GetValue(Obj)
        Dim TotalMinutes As Long = 0

        Dim CurNum As String = ""
        Dim CurLet As String = ""
        For i As Integer = 0 To Duration.Length - 1
            If (IsNumeric(Duration(i))) Then
                CurNum &= Duration(i)
            ElseIf CStr(Duration(i)) = " " Then
                If CurLet <> "" Then
                    'AT END OF CURRENT PHRASE

                    Dim Phrase As String = CurNum & " " & CurLet

                    TotalMinutes += fdHistoryDurationConvert(Phrase)

                    CurNum = ""
                    CurLet = ""
                End If
            Else
                CurLet &= Duration(i)
            End If
        Next
        TotalMinutes += fdHistoryDurationConvert(CurNum & " " & CurLet)

        Return TotalMinutes / 60
    End Function
    ''' <summary>
    ''' Same unit matching as fdActivityDurationConvert: day, then hour, then minute, looked for in
    ''' the text after the first space; "1 hour" gives 60.
    ''' </summary>
    Private Shared Function fdHistoryDurationConvert(ByVal Part As String) As Long
        Part = Trim(Part)

        If Part.Substring(Part.IndexOf(" ") + 1).IndexOf("day") <> -1 Then
            Dim Number As Integer = CInt(Part.Substring(0, Part.IndexOf(" ")))
            Return Number * (60 * 24)
        ElseIf Part.Substring(Part.IndexOf(" ") + 1).IndexOf("hour") <> -1 Then
            Dim Number As Integer = CInt(Part.Substring(0, Part.IndexOf(" ")))
            Return Number * 60
        ElseIf Part.Substring(Part.IndexOf(" ") + 1).IndexOf("minute") <> -1 Then
            Dim Number As Integer = CInt(Part.Substring(0, Part.IndexOf(" ")))
            Return Number
        End If

        'DIDN'T HIT ANY KEYWORDS
        Return 0
    End Function
    ''' <summary>
    ''' The descriptor displayed as Regarding is replaced by a dynamic field with the same display
    ''' name. That field reads NoteText and converts it from rich text to plain text.
    ''' </summary>
    Public Shared Function GetNoteFields() As ArrayList
        Dim FieldList As New ArrayList
        Dim ADFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Notes.GetFieldDescriptors
        For Each ADFD As Act.Framework.ComponentModel.DBFieldDescriptor In ADFDs
            If ADFD.DisplayName <> "Regarding" Then
                FieldList.Add(New ACTField(ADFD, Globals.ComponentTypes.Note))
            End If
        Next

        'add dynamic fields
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Note, "NoteText", "Regarding", AddressOf dfNoteRegarding))

        Return FieldList
    End Function
    Private Shared Function dfNoteRegarding(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Notes.GetFieldDescriptor("NoteText")
        Dim Result As String = WelvoVia.Globals.ConvertRTFToText(ADFD.GetValue(Obj))
        Return Result
    End Function
    ''' <summary>
    ''' Each descriptor is wrapped in its own Try, so a failing field is logged and skipped while
    ''' the others are kept; the outer Try returns whatever was collected before a later failure.
    ''' Status is replaced by a dynamic field with readable text. EstimatedCloseDate is typed as a
    ''' date, and Stage gets a comparer that orders by stage number.
    ''' </summary>
    Public Shared Function GetOpportunityFields() As ArrayList
        Dim FieldList As New ArrayList
        Try
            Dim ADFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Opportunities.GetFieldDescriptors
            For Each ADFD As Act.Framework.ComponentModel.DBFieldDescriptor In ADFDs
                Try
                    If ADFD.DisplayName <> "Status" Then
                        Dim ACTField As New ACTField(ADFD, Globals.ComponentTypes.Opportunity)
                        If UCase(ACTField.Name) = "ESTIMATEDCLOSEDATE" Then ACTField.SetDataType(IField.DataTypes.Date)
                        If UCase(ACTField.Name) = "STAGE" Then ACTField.SetCompareDelegate(AddressOf sStageSort)
                        FieldList.Add(ACTField)
                    End If
                Catch ex As Exception
                    Logging.WriteToLog("There was an error getting an opportunity field", Logging.DiagnosticLevel.OnlyCritical)
                End Try
            Next

            'add dynamic fields
            FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, "NumDaysTillClose", "# of Days Till Close", AddressOf dfNumDaysTillClose))
            FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, "DashProductNames", "Product Names", AddressOf dfProductNames))
            FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, "Status", "Status", AddressOf dfOppStatus))

            ' When either custom option is set and a SalesPeople pick list exists, four dynamic
            ' fields are added for each pick-list value, named after the value plus a suffix. For
            ' example, "East" gives EastSplitOut, EastBidOut, EastDollarEstClose and
            ' EastDollarClosed, displayed as "East Split Out" and so on. The callbacks strip the
            ' suffix off the name to get the value back.
            If WelvoVia.Globals.CheckCustomOption("Quamenix") OrElse WelvoVia.Globals.CheckCustomOption("WelvoVia") Then
                If Not Globals.ACTApp.PickLists.GetPickList("SalesPeople") Is Nothing Then
                    For Each Item As Act.Framework.PickLists.PickListItem In Globals.ACTApp.PickLists.GetPickList("SalesPeople").Items
                        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, Item.Value & "SplitOut", Item.Value & " Split Out", AddressOf dfQuamenixUsersSplitPct, False, True, IField.DataTypes.Decimal))
                        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, Item.Value & "BidOut", Item.Value & " Bid Out", AddressOf dfQuamenixUsersBidOut, False, True, IField.DataTypes.Currency))
                        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, Item.Value & "DollarEstClose", Item.Value & " $ Est Close", AddressOf dfQuamenixUsersEstClose, False, True, IField.DataTypes.Currency))
                        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, Item.Value & "DollarClosed", Item.Value & " $ Closed", AddressOf dfQuamenixUsersClosed, False, True, IField.DataTypes.Currency))
                    Next
                End If
            End If

        Catch ex As Exception
            Logging.WriteToLog("There was an error getting opportunity fields", Logging.DiagnosticLevel.OnlyCritical)
        End Try
        Return FieldList
    End Function
    ''' <summary>
    ''' Orders two Stage values by their Number within the opportunity's own process, which is found
    ''' by matching the process name. A stage name not found in that process counts as 0. Any error,
    ''' such as a component that is not an OpportunityInfo, makes the two equal. Example: Lead
    ''' numbered 1 against Proposal numbered 3 gives -1.
    ''' </summary>
    Private Shared Function sStageSort(ByVal Component As IDataComponent, ByVal Field As IField, ByVal First As Object, ByVal Second As Object) As Integer
        Dim _pos1st As Integer = 0
        Dim _pos2nd As Integer = 0
        Try
            Dim oppinfo As OpportunityInfo = Component

            'Find the processes
            For Each p As Act.Framework.Opportunities.Process In Globals.ACTApp.StageManager.Processes
                If oppinfo.Process = p.Name Then
                    'We have an opportinfo's process, now find the stage
                    For Each s As Act.Framework.Opportunities.Stage In p.Stages
                        If s.Name = First Then
                            _pos1st = s.Number
                        End If
                        If s.Name = Second Then
                            _pos2nd = s.Number
                        End If
                    Next
                End If
            Next
        Catch
            Return 0
        End Try

        If _pos1st > _pos2nd Then
            Return 1
        ElseIf _pos2nd > _pos1st Then
            Return -1
        ElseIf _pos1st = _pos2nd Then
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Whole days from now until the estimated close date, negative once the date has passed. The
    ''' fraction is dropped toward zero, so a close 36 hours away gives 1. An empty or unconvertible
    ''' date gives 0.
    ''' </summary>
    Private Shared Function dfNumDaysTillClose(ByVal Name As String, ByVal Obj As Object) As Object
        Dim ADFD As DBFieldDescriptor
        ADFD = Globals.ACTApp.Opportunities.GetFieldDescriptor("EstimatedCloseDate")
        Try
            Return CDate(ADFD.GetValue(Obj)).Subtract(Now).Days
        Catch
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Names of the opportunity's products joined with ";", for example "Widget;Support"; an
    ''' opportunity with no products gives "".
    ''' </summary>
    Private Shared Function dfProductNames(ByVal Name As String, ByVal Obj As Object) As Object
        Dim Result As String = ""
        Dim Opportunity As Opportunity

        Opportunity = CType(Obj, Opportunity)
        For Each p As OpportunityProduct In Opportunity.Products
            Result &= p.Name & ";"
        Next
        If Result.Length > 0 Then
            Return Result.Substring(0, Result.Length - 1)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Maps the four known statuses to display text; any other value falls back to its enumeration
    ''' name.
    ''' </summary>
    Private Shared Function dfOppStatus(ByVal Name As String, ByVal Obj As Object) As Object
        Dim Opportunity As Opportunity
        Opportunity = Obj

        Select Case Opportunity.Status
            Case OpportunityStatus.Open
                Return "Open"
            Case OpportunityStatus.ClosedWon
                Return "Closed - Won"
            Case OpportunityStatus.ClosedLost
                Return "Closed - Lost"
            Case OpportunityStatus.Inactive
                Return "Inactive"
            Case Else
                Return Opportunity.Status.ToString
        End Select
    End Function
    ''' <summary>
    ''' Equal share for one sales person. The suffix is removed from the field name to get the
    ''' person, the first four opportunity fields are read as assigned people, and every non-empty
    ''' one is counted. A person listed with one other person gets 100 / 2 / 100 = 0.5, and someone
    ''' not listed gets 0. A name repeated in two slots adds two to the count but still receives a
    ''' single share.
    ''' </summary>
    Private Shared Function dfQuamenixUsersSplitPct(ByVal Name As String, ByVal Obj As Object) As Object
        Dim UserName As String = Name.Replace("SplitOut", "").Replace("BidOut", "").Replace("DollarClosed", "").Replace("DollarEstClose", "")
        Dim Opportunity As Opportunity
        Opportunity = Obj
        Dim FoundUser As Boolean = False
        Dim UsersCount As Integer = 0
        For i As Integer = 0 To 3
            If Opportunity.OpportunityFields(i).ToString = UserName Then
                UsersCount += 1
                FoundUser = True
            ElseIf Opportunity.OpportunityFields(i).ToString.Length > 0 Then
                UsersCount += 1
            End If
        Next
        Return IIf(FoundUser, 100 / UsersCount / 100, 0)
    End Function
    ''' <summary>
    ''' The bid-out amount is the share times the opportunity's product total, for example 0.5 ×
    ''' 2000 = 1000; a zero share returns 0 directly.
    ''' </summary>
    Private Shared Function dfQuamenixUsersBidOut(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SplitPct As Single = dfQuamenixUsersSplitPct(Name, Obj)
        Dim Opportunity As Opportunity = Obj
        If SplitPct = 0 Then Return 0
        Return SplitPct * Opportunity.ProductTotal
    End Function
    ''' <summary>
    ''' The share of the weighted total, for example 0.25 of 4000 is 1000; a zero share returns 0.
    ''' </summary>
    Private Shared Function dfQuamenixUsersEstClose(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SplitPct As Single = dfQuamenixUsersSplitPct(Name, Obj)
        Dim Opportunity As Opportunity = Obj
        If SplitPct = 0 Then Return 0
        Dim WeightedTotal As Decimal = Opportunity.WeightedTotal
        Return SplitPct * WeightedTotal
    End Function
    ''' <summary>
    ''' The closed amount comes from the sixth opportunity field as text. A numeric value is
    ''' multiplied by the share, and anything else gives 0.
    ''' </summary>
    Private Shared Function dfQuamenixUsersClosed(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SplitPct As Single = dfQuamenixUsersSplitPct(Name, Obj)
        Dim Opportunity As Opportunity = Obj
        If SplitPct = 0 Then Return 0
        Dim Total As String = Opportunity.OpportunityFields(5)
        If IsNumeric(Total) Then
            Return SplitPct * CSng(Total)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Group descriptors are wrapped unchanged, with no dynamic additions.
    ''' </summary>
    Public Shared Function GetGroupFields() As ArrayList
        Dim FieldList As New ArrayList
        Dim MEFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Groups.GetFieldDescriptors
        For Each MEFD As Act.Framework.ComponentModel.DBFieldDescriptor In MEFDs
            FieldList.Add(New ACTField(MEFD, Globals.ComponentTypes.Group))
        Next

        Return FieldList
    End Function
    ''' <summary>
    ''' Also serves the Customer, Distributor and CompanyQuery lookups in GetField.
    ''' </summary>
    Public Shared Function GetCompanyFields() As ArrayList
        Dim FieldList As New ArrayList
        Dim MEFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Companies.GetFieldDescriptors
        For Each MEFD As Act.Framework.ComponentModel.DBFieldDescriptor In MEFDs
            FieldList.Add(New ACTField(MEFD, Globals.ComponentTypes.Company))
        Next

        Return FieldList
    End Function
    ''' <summary>
    ''' Product descriptors come from the opportunity-product set. The one displayed as Quantity has
    ''' its data type set to Number instead of the descriptor's own type.
    ''' </summary>
    Public Shared Function GetProductFields() As ArrayList
        Dim FieldList As New ArrayList
        Dim MEFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = Globals.ACTApp.Products.GetOpportunityProductFieldDescriptors
        For Each MEFD As Act.Framework.ComponentModel.DBFieldDescriptor In MEFDs
            Dim field As New ACTField(MEFD, Globals.ComponentTypes.Product)
            If field.DisplayName = "Quantity" Then
                field.SetDataType(IField.DataTypes.Number)
            End If
            FieldList.Add(field)
        Next
        Return FieldList
    End Function
    ''' <summary>
    ''' Users have no descriptor-based fields here; all six fields are dynamic and read properties
    ''' of the platform's User object.
    ''' </summary>
    Public Shared Function GetUserFields() As ArrayList
        Dim FieldList As New ArrayList
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.User, "UserName", "User Name", AddressOf dfUserName))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.User, "DisplayName", "Display Name", AddressOf dfDisplayName))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.User, "Status", "Status", AddressOf dfStatus))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.User, "Role", "Role", AddressOf dfRole))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.User, "LastLogonDate", "Last Logon Date", AddressOf dfLastLogonDate, True, False, IField.DataTypes.Date))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.User, "DaysSinceLastLogon", "# Days Since Last Logon", AddressOf dfDaysSinceLastLogon, False, True, IField.DataTypes.Number))
        Return FieldList
    End Function
    Private Shared Function dfUserName(ByVal Name As String, ByVal Obj As Object) As Object
        Dim User As Act.Framework.Users.User
        User = Obj
        Return User.UserLogOn
    End Function
    Private Shared Function dfDisplayName(ByVal Name As String, ByVal Obj As Object) As Object
        Dim User As Act.Framework.Users.User
        User = Obj
        Return User.DisplayName
    End Function
    Private Shared Function dfStatus(ByVal Name As String, ByVal Obj As Object) As Object
        Dim User As Act.Framework.Users.User
        User = Obj
        Return User.Status.ToString
    End Function
    Private Shared Function dfRole(ByVal Name As String, ByVal Obj As Object) As Object
        Dim User As Act.Framework.Users.User
        User = Obj
        Return User.Role.Name
    End Function
    ''' <summary>
    ''' A last logon equal to the default DateTime is treated as never logged on and shown as
    ''' "Never"; otherwise the date is returned as a DateTime.
    ''' </summary>
    Private Shared Function dfLastLogonDate(ByVal Name As String, ByVal Obj As Object) As Object
        Dim User As Act.Framework.Users.User
        User = Obj
        Dim LastLoggedIn As DateTime = User.LastLogOnDate
        If LastLoggedIn = Nothing Then
            Return "Never"
        Else
            Return LastLoggedIn
        End If
    End Function
    ''' <summary>
    ''' Uses -1 for a user who never logged on, so the value stays numeric; otherwise it gives whole
    ''' days since the last logon, so 50 hours ago gives 2.
    ''' </summary>
    Private Shared Function dfDaysSinceLastLogon(ByVal Name As String, ByVal Obj As Object) As Object
        Dim User As Act.Framework.Users.User
        User = Obj
        Dim LastLoggedIn As DateTime = User.LastLogOnDate
        If LastLoggedIn = Nothing Then
            Return -1
        Else
            Return Now.Subtract(LastLoggedIn).Days
        End If
    End Function
    ''' <summary>
    ''' Seven of these fields share dfSyncRemoteInfo, which chooses the value to return from the
    ''' field Name passed in, so those names must match its checks exactly.
    ''' </summary>
    Public Shared Function GetSyncFields() As ArrayList
        Dim FieldList As New ArrayList
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "RemoteName", "Remote Name", AddressOf dfRemoteName))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "DaysLeft", "# Days Left", AddressOf dfDaysLeftTillExpires, False, True, IField.DataTypes.Number))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "SyncsCompleted", "# Syncs Completed", AddressOf dfNumSyncsCompleted, False, True, IField.DataTypes.Number))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "Status", "Status", AddressOf dfSyncStatus))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "CreateDate", "Create Date", AddressOf dfSyncRemoteInfo, True, False, IField.DataTypes.Datetime))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "LastSuccessDate", "Last Success Date", AddressOf dfSyncRemoteInfo, True, False, IField.DataTypes.Datetime))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "LastAttemptDate", "Last Attempt Date", AddressOf dfSyncRemoteInfo, True, False, IField.DataTypes.Datetime))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "LastCompleteDate", "Last Complete Date", AddressOf dfSyncRemoteInfo, True, False, IField.DataTypes.Datetime))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "RecvSuccessDate", "Receive Success Date", AddressOf dfSyncRemoteInfo, True, False, IField.DataTypes.Datetime))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "RecvAttemptDate", "Receive Attempt Date", AddressOf dfSyncRemoteInfo, True, False, IField.DataTypes.Datetime))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Sync, "SyncDur", "Last Sync Duration", AddressOf dfSyncRemoteInfo, False, True, IField.DataTypes.Number))
        Return FieldList
    End Function
    Private Shared Function dfRemoteName(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SyncDB As Act.Framework.Synchronization.SyncDB
        SyncDB = Obj
        Return SyncDB.DBName
    End Function
    ''' <summary>
    ''' Returns the platform's own last successful sync date for the remote database.
    ''' </summary>
    Private Shared Function dfLastSuccessDate(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SyncDB As Act.Framework.Synchronization.SyncDB
        SyncDB = Obj
        Return SyncDB.LastSuccessSyncDate
    End Function
    ''' <summary>
    ''' Days left before the remote database expires: last successful sync plus ExpireDays, minus
    ''' now, truncated. For example, a sync 3.5 days ago with 30 expire days gives 26.5, returned as
    ''' 26. The result is negative once the database has expired.
    ''' </summary>
    Private Shared Function dfDaysLeftTillExpires(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SyncDB As Act.Framework.Synchronization.SyncDB
        SyncDB = Obj

        Dim LastSuccessDate As Date = SyncDB.LastSuccessSyncDate
        Dim DateSyncShouldExpires As Date = LastSuccessDate.AddDays(SyncDB.ExpireDays)
        Return DateSyncShouldExpires.Subtract(Now).Days
    End Function
    ''' <summary>
    ''' Any status other than Active or Disabled is reported as "Unknown".
    ''' </summary>
    Private Shared Function dfSyncStatus(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SyncDB As Act.Framework.Synchronization.SyncDB
        SyncDB = Obj

        If SyncDB.SyncDBStatus = Act.Framework.Synchronization.Utils.SyncDBStatus.Active Then
            Return "Active"
        ElseIf SyncDB.SyncDBStatus = Act.Framework.Synchronization.Utils.SyncDBStatus.Disabled Then
            Return "Disabled"
        End If

        Return "Unknown"
    End Function

    '    NOTES:  - Syncs are not accounted for if their queries
    '              are older than 30 days
    Private Shared Function dfNumSyncsCompleted(ByVal Name As String, ByVal Obj As Object) As Object
        Dim StartString As String = "Server establishing synchronization with remote database: "
        Dim SyncDB As Act.Framework.Synchronization.SyncDB
        SyncDB = Obj
        Dim EveLog As String = ""
        ' The log is fetched only when the cached copy is empty or older than ten minutes, so a
        ' report covering many remote databases reads it once.
        If SyncEventLog = "" OrElse SyncEventLogSetTime.AddMinutes(10) < Now Then
            EveLog = Globals.ACTApp.SynchronizationManager.EventLog
            EveLog = EveLog.Replace("========", "=")
            SyncEventLog = EveLog
            SyncEventLogSetTime = Now
        Else
            EveLog = SyncEventLog
        End If

        Dim SyncDates() As String = EveLog.Split("=")
        Dim NumSyncsCompleted As Long = 0
        ' Element 0 is the text before the first separator and is skipped. Each pass reads a
        ' header at i and its body at i + 1; the i += 1 makes the loop's own step land on the next
        ' header. A header whose date does not parse throws before that increment, so the next
        ' element is tried as a header.
        For i As Integer = 1 To SyncDates.Length - 1
            Try
                Dim s As String
                Dim d As DateTime

                s = SyncDates(i)
                s = s.Replace(" SYNC SESSION - ", "")
                d = DateTime.Parse(s)

                i += 1
                Dim SyncTo As String = SyncDates(i)
                Dim sIndex As Integer = SyncTo.IndexOf(StartString) + StartString.Length
                Dim Remote As String = SyncTo.Substring(sIndex, SyncTo.IndexOf(Chr(13), sIndex) - sIndex)

                Dim Complete As Boolean

                If LCase(Remote) = LCase(SyncDB.DBName) AndAlso SyncTo.IndexOf("Synchronization completion done. ") > -1 Then
                    Complete = True
                Else
                    Complete = False
                End If

                ' A session counts only if it started less than 30 days ago, so one 29 days old
                ' counts and one 31 days old does not.
                If Complete AndAlso d.AddDays(30) > Now Then NumSyncsCompleted += 1

            Catch
            End Try
        Next

        Return NumSyncsCompleted
    End Function

    ''' <summary>
    ''' Looks up one labelled value for this remote database in the sync preview report, chosen by
    ''' the field Name. This function loads the report only when it is empty; the ten-minute refresh
    ''' happens in GetSyncPreviewReport. Values come back as trimmed text, or as "" when the
    ''' database or label is not found.
    ''' </summary>
    Private Shared Function dfSyncRemoteInfo(ByVal Name As String, ByVal Obj As Object) As Object
        Dim SyncPrevRep As String
        If String.IsNullOrEmpty(SyncPreviewReport) Then
            GetSyncPreviewReport()
        End If
        SyncPrevRep = SyncPreviewReport


        Dim SyncDB As Act.Framework.Synchronization.SyncDB
        SyncDB = Obj

        Dim Start As Integer = 0
        ' Splits the report into pages, each running from one "SYNCDBID:" marker to the next
        ' marker or to the end, so the last page is included. Text before the first marker fails
        ' the prefix check and is ignored.
        While Start <> -1 AndAlso SyncPreviewReport.IndexOf("SYNCDBID:", Start) <> -1
            Dim Index As Integer = Start
            Start = SyncPreviewReport.IndexOf("SYNCDBID:", Start + 1)
            Dim SinglePage As String
            If Start = -1 Then
                SinglePage = SyncPreviewReport.Substring(Index)
            Else
                SinglePage = SyncPreviewReport.Substring(Index, Start - Index)
            End If
            If SinglePage.Substring(0, 8) = "SYNCDBID" Then
                Dim CurrentSyncDB As String = ""
                Dim Lines() As String = SinglePage.Split(Chr(13))
                Dim LineIndex As Integer = 0
                ' Walks the page's lines, split at carriage returns, until a line mentions
                ' TABLEDOMAIN. Labels are read only after the page's "  DATABASE:" line has
                ' matched this remote's name, so another database's page yields nothing.
                Do Until Lines(LineIndex).Contains("TABLEDOMAIN") OrElse LineIndex > 10000
                    Dim Part As String = Lines(LineIndex)
                    If CurrentSyncDB = "" OrElse CurrentSyncDB = SyncDB.DBName Then

                        If Part.Contains("SYNCDBID") Then
                            Dim SyncDBID As String = Trim(Part.Substring(Part.IndexOf(":") + 1, 5))
                        End If
                        If Part.Contains("  DATABASE:") Then
                            'FOUND END OF SECTION FOR X SYNCDB
                            If SyncDB.DBName = Trim(Part.Substring(Part.IndexOf(":") + 1)) Then
                                CurrentSyncDB = Trim(Part.Substring(Part.IndexOf(":") + 1))
                            End If
                        End If

                        If CurrentSyncDB <> "" Then
                            If Name = "CreateDate" AndAlso Lines(LineIndex).Contains("CREATE DATE") Then
                                Dim CreateDate As String = Trim(Part.Substring(Part.IndexOf(":") + 1))
                                Return CreateDate
                            ElseIf Name = "LastSuccessDate" AndAlso Lines(LineIndex).Contains("LAST SUCCESS DATE") Then
                                Dim LastSuccessDate As String
                                Dim sIndex As Integer = Part.IndexOf("LAST SUCCESS DATE")
                                ' Values sit at fixed offsets: skip the label plus two more
                                ' characters, then take 20. "LAST SUCCESS DATE" is 17 characters
                                ' long, so the value starts 19 characters in; "LAST COMPLETE DATE"
                                ' has 18, hence the offset of 20 below.
                                LastSuccessDate = Trim(Part.Substring(sIndex + 19, 20))
                                Return LastSuccessDate
                            ElseIf Name = "LastAttemptDate" AndAlso Lines(LineIndex).Contains("LAST ATTEMPT DATE") Then
                                Dim LastAttemptDate As String
                                Dim sIndex As Integer = Part.IndexOf("LAST ATTEMPT DATE")
                                LastAttemptDate = Trim(Part.Substring(sIndex + 19, 20))
                                Return LastAttemptDate
                            ElseIf Name = "LastCompleteDate" AndAlso Lines(LineIndex).Contains("LAST COMPLETE DATE") Then
                                Dim LastCompleteDate As String
                                Dim sIndex As Integer = Part.IndexOf("LAST COMPLETE DATE")
                                LastCompleteDate = Trim(Part.Substring(sIndex + 20, 20))
                                Return LastCompleteDate
                            ElseIf Name = "SyncDur" AndAlso Lines(LineIndex).Contains("SYNC DUR") Then
                                Dim SyncDur As String
                                Dim sIndex As Integer = Part.IndexOf("SYNC DUR")
                                ' "SYNC DUR" is 8 characters long; the value is everything from 10
                                ' characters past the start of the label to the end of the line.
                                SyncDur = Trim(Part.Substring(sIndex + 10))
                                Return SyncDur
                            ElseIf Name = "RecvSuccessDate" AndAlso Lines(LineIndex).Contains("RECV SUCCESS DATE") Then
                                Dim RecvSuccessDate As String
                                Dim sIndex As Integer = Part.IndexOf("RECV SUCCESS DATE")
                                RecvSuccessDate = Trim(Part.Substring(sIndex + 19, 20))
                                Return RecvSuccessDate
                            ElseIf Name = "RecvAttemptDate" AndAlso Lines(LineIndex).Contains("RECV ATTEMPT DATE") Then
                                Dim RecvAttemptDate As String
                                Dim sIndex As Integer = Part.IndexOf("RECV ATTEMPT DATE")
                                RecvAttemptDate = Trim(Part.Substring(sIndex + 19, 20))
                                Return RecvAttemptDate
                            End If
                        End If
                    End If
                    LineIndex += 1
                Loop
            End If
        End While

        Return ""
    End Function
    ''' <summary>
    ''' Returns the preview report text, re-running the PRC_Util_SyncPreviewReport procedure when
    ''' the text is empty or was fetched more than ten minutes ago; an unset report compares equal
    ''' to "" in Visual Basic. The first column of each returned row becomes one line ending in CR
    ''' LF, which is why the parsers split lines at Chr(13).
    ''' </summary>
    Public Shared Function GetSyncPreviewReport() As String
        If SyncPreviewReport = "" OrElse SyncPreviewSetTime.AddMinutes(10) < Now Then
            Logging.WriteToLog("Refreshing Sync Report", Logging.DiagnosticLevel.AdditionalInfo)
            ' Stamped before the query runs, so the ten minutes are counted from the start of the
            ' refresh.
            SyncPreviewSetTime = Now

            Dim ds As New DataSet
            ACTDB.CommandProcessor.Execute(ACTDB.CommandLoader.ConnectionString, "EXEC PRC_Util_SyncPreviewReport", "Preview", ds)
            SyncPreviewReport = ""
            For Each sdr As DataRow In ds.Tables(0).Rows
                SyncPreviewReport &= sdr(0) & vbCrLf
            Next

            Dim Start As Integer = 0
            ' Pages are taken between consecutive "SYNCDBID:" markers, so the text after the last
            ' marker is not walked by this loop. Each page's lines are scanned for the same
            ' labels, with the same offsets, as in dfSyncRemoteInfo.
            While SyncPreviewReport.IndexOf("SYNCDBID:", Start + 1) <> -1
                Dim Index As Integer = Start
                Start = SyncPreviewReport.IndexOf("SYNCDBID:", Start + 1)
                Dim SinglePage As String = SyncPreviewReport.Substring(Index, Start - Index)
                If SinglePage.Substring(0, 8) = "SYNCDBID" Then
                    Dim SyncDBID As String
                    Dim DBName As String
                    Dim CreateDate As String
                    Dim LastSuccessDate As String
                    Dim LastAttemptDate As String
                    Dim LastCompleteDate As String
                    Dim SyncDur As String
                    Dim RecvSuccessDate As String
                    Dim RecvAttemptDate As String
                    Dim Lines() As String = SinglePage.Split(Chr(13))
                    Dim LineIndex As Integer = 0
                    Do Until Lines(LineIndex).Contains("TABLEDOMAIN") OrElse LineIndex > 10000
                        Dim Part As String = Lines(LineIndex)
                        If Part.Contains("SYNCDBID") Then
                            SyncDBID = Trim(Part.Substring(Part.IndexOf(":") + 1, 5))
                        End If
                        If Part.Contains("  DATABASE") Then
                            DBName = Trim(Part.Substring(Part.IndexOf(":") + 1))
                        End If
                        If Lines(LineIndex).Contains("CREATE DATE") Then
                            CreateDate = Trim(Part.Substring(Part.IndexOf(":") + 1))
                        End If
                        If Lines(LineIndex).Contains("LAST SUCCESS DATE") Then
                            Dim sIndex As Integer = Part.IndexOf("LAST SUCCESS DATE")
                            LastSuccessDate = Trim(Part.Substring(sIndex + 19, 20))
                        End If
                        If Lines(LineIndex).Contains("LAST ATTEMPT DATE") Then
                            Dim sIndex As Integer = Part.IndexOf("LAST ATTEMPT DATE")
                            LastAttemptDate = Trim(Part.Substring(sIndex + 19, 20))
                        End If
                        If Lines(LineIndex).Contains("LAST COMPLETE DATE") Then
                            Dim sIndex As Integer = Part.IndexOf("LAST COMPLETE DATE")
                            LastCompleteDate = Trim(Part.Substring(sIndex + 20, 20))
                        End If
                        If Lines(LineIndex).Contains("SYNC DUR") Then
                            Dim sIndex As Integer = Part.IndexOf("SYNC DUR")
                            SyncDur = Trim(Part.Substring(sIndex + 10))
                        End If
                        If Lines(LineIndex).Contains("RECV SUCCESS DATE") Then
                            Dim sIndex As Integer = Part.IndexOf("RECV SUCCESS DATE")
                            RecvSuccessDate = Trim(Part.Substring(sIndex + 19, 20))
                        End If
                        If Lines(LineIndex).Contains("RECV ATTEMPT DATE") Then
                            Dim sIndex As Integer = Part.IndexOf("RECV ATTEMPT DATE")
                            RecvAttemptDate = Trim(Part.Substring(sIndex + 19, 20))
                        End If
                        LineIndex += 1
                    Loop
                End If
            End While
        End If

        Return SyncPreviewReport
    End Function
    ''' <summary>
    ''' Fields of a custom sub-entity manager, each wrapped as a CustomSubEntity field under the
    ''' managed entity's display name; a missing manager gives an empty list.
    ''' </summary>
    Public Shared Function GetCustomSubEntityFields(ByVal SubEntityManager As CustomSubEntityManager(Of CustomSubEntity)) As ArrayList
        Dim FieldList As New ArrayList
        If Not SubEntityManager Is Nothing Then
            Dim ADFDs As Act.Framework.ComponentModel.DBFieldDescriptor() = SubEntityManager.GetCustomEntityFieldDescriptors
            For Each ADFD As Act.Framework.ComponentModel.DBFieldDescriptor In ADFDs
                Dim ACTField As New ACTField(ADFD, Globals.ComponentTypes.CustomSubEntity, SubEntityManager.ManagedEntity.DisplayName)
                FieldList.Add(ACTField)
            Next
        End If
        Return FieldList
    End Function
    ''' <summary>
    ''' Fields of an entity reached through Relationship, each tagged with that relationship so
    ''' GetSubComponent can later follow it from the field's Tag. Descriptors whose exact type is
    ''' ACTFieldDescriptor are unwrapped and treated as custom sub-entity fields. Other
    ''' DBFieldDescriptor subclasses are typed by the entity's kind and grouped under the
    ''' relationship's child-table field name. Descriptors of any other entity kind, or of neither
    ''' type, are left out.
    ''' </summary>
    Public Shared Function GetCustomSubEntityFields(ByVal Relationship As Relationship, ByVal Entity As ACTEntity) As ArrayList
        Dim FieldList As New ArrayList
        If Not Entity Is Nothing Then
            Dim FieldDescriptors As List(Of DRARAVAN.Field) = Entity.FieldDescriptors
            For Each FD As DRARAVAN.Field In FieldDescriptors
                Dim ADFD As DBFieldDescriptor
                If FD.FieldDescriptor.GetType Is GetType(ACTFieldDescriptor) Then
                    ADFD = CType(FD.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor

                    Dim ACTField As New ACTField(ADFD, Globals.ComponentTypes.CustomSubEntity, Entity.DisplayName)
                    ACTField.Tag = Relationship
                    FieldList.Add(ACTField)
                ElseIf FD.FieldDescriptor.GetType.IsSubclassOf(GetType(DBFieldDescriptor)) Then
                    Dim ACTField As ACTField = Nothing
                    Select Case Entity.EntityType
                        Case DRARAVAN.Globals.EntityTypes.ACTEntityActivity
                            ACTField = New ACTField(CType(FD.FieldDescriptor, DBFieldDescriptor), Globals.ComponentTypes.Activity, Entity.DisplayName)
                        Case DRARAVAN.Globals.EntityTypes.ACTEntityContact
                            ACTField = New ACTField(CType(FD.FieldDescriptor, DBFieldDescriptor), Globals.ComponentTypes.Contact, Entity.DisplayName)
                        Case DRARAVAN.Globals.EntityTypes.ACTEntityCompany
                            ACTField = New ACTField(CType(FD.FieldDescriptor, DBFieldDescriptor), Globals.ComponentTypes.Company, Entity.DisplayName)
                        Case DRARAVAN.Globals.EntityTypes.ACTEntityGroup
                            ACTField = New ACTField(CType(FD.FieldDescriptor, DBFieldDescriptor), Globals.ComponentTypes.Group, Entity.DisplayName)
                        Case DRARAVAN.Globals.EntityTypes.ACTEntityOpportunity
                            ACTField = New ACTField(CType(FD.FieldDescriptor, DBFieldDescriptor), Globals.ComponentTypes.Opportunity, Entity.DisplayName)
                    End Select
                    If Not ACTField Is Nothing Then
                        ACTField.DisplayCategory = Relationship.ChildTableFieldName
                        ACTField.Tag = Relationship
                        FieldList.Add(ACTField)
                    End If
                End If
            Next
        End If
        Return FieldList
    End Function

    '*******************************************************************
    '*******************************************************************
    '*******************************************************************
    '*      Icon Identifier - defined margins
    '*******************************************************************
    '*******************************************************************
    '*******************************************************************
    Public Shared Function GetIconIdentityMarginFields() As ArrayList
        ' Margin fields for opportunities, computed from product lines whose ItemNumber is
        ' "Product", "Service" or either one.
        Dim FieldList As New ArrayList
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, "ProductMargin", "Product Margin", AddressOf dfProductMargin, False, False, IField.DataTypes.None))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, "ServiceMargin", "Service Margin", AddressOf dfServiceMargin, False, False, IField.DataTypes.None))
        FieldList.Add(New DynamicACTField(Nothing, Globals.ComponentTypes.Opportunity, "Total Margin", "Total Margin", AddressOf dfTotalMargin, False, False, IField.DataTypes.None))

        Return FieldList
    End Function
    ''' <summary>
    ''' Sums price and cost over lines whose ItemNumber is exactly "Product" and returns the margin
    ''' as a percentage of price, rounded to two places with a % sign; price 200 and cost 150 give
    ''' 25%. A zero total price returns "" before the division is reached.
    ''' </summary>
    Private Shared Function dfProductMargin(ByVal Name As String, ByVal Obj As Object) As Object
        Dim Cost, Price As Decimal
        Dim Result As String
        Dim Opportunity As Opportunity = CType(Obj, Act.Framework.Opportunities.Opportunity)
        For Each p As OpportunityProduct In Opportunity.Products
            If p.ItemNumber = "Product" Then
                Price += p.Price
                Cost += p.Cost
            End If
        Next
        If Price = 0 Then Return ""
        Result = Math.Round(((Price - Cost) / Price) * 100, 2) & "%"

        Return Result
    End Function
    ''' <summary>
    ''' Same calculation as dfProductMargin, restricted to lines whose ItemNumber is "Service".
    ''' </summary>
    Private Shared Function dfServiceMargin(ByVal Name As String, ByVal Obj As Object) As Object
        Dim Cost, Price As Decimal
        Dim Result As String
        Dim Opportunity As Opportunity = CType(Obj, Act.Framework.Opportunities.Opportunity)
        For Each p As OpportunityProduct In Opportunity.Products
            If p.ItemNumber = "Service" Then
                Price += p.Price
                Cost += p.Cost
            End If
        Next
        If Price = 0 Then Return ""
        Result = Math.Round(((Price - Cost) / Price) * 100, 2) & "%"

        Return Result
    End Function
    ''' <summary>
    ''' Both kinds together: product lines at 200 price and 150 cost plus service lines at 100 and
    ''' 40 give (300 − 190) / 300, shown as 36.67%.
    ''' </summary>
    Private Shared Function dfTotalMargin(ByVal Name As String, ByVal Obj As Object) As Object
        Dim Cost, Price As Decimal
        Dim Result As String
        Dim Opportunity As Opportunity = CType(Obj, Act.Framework.Opportunities.Opportunity)
        For Each p As OpportunityProduct In Opportunity.Products
            If p.ItemNumber = "Service" OrElse p.ItemNumber = "Product" Then
                Price += p.Price
                Cost += p.Cost
            End If
        Next
        If Price = 0 Then Return ""
        Result = Math.Round(((Price - Cost) / Price) * 100, 2) & "%"

        Return Result
    End Function

    '*******************************************************************
    '*      This is a shortcut Function used to pass
    '*      in a String Function (name) and get the Function back
    '*      instead of having to get ALL of the fields of a specific
    '*      ComponentType and going thru each of the fields and checking
    '*      to see if it equals the one what are wanting back
    '*******************************************************************
    Public Enum FieldNameType
        ''' <summary>
        ''' Selects whether GetField matches on the caption shown to users or on the internal field
        ''' name.
        ''' </summary>
        DisplayName
        Name
    End Enum
    ''' <summary>
    ''' Builds the full field list for the type on every call and returns the first field whose name
    ''' matches, ignoring case. Name matching also drops "$" and the "TBL_OPPORTUNITY." prefix from
    ''' the field's name, so "stage" matches "TBL_OPPORTUNITY.STAGE". Types with no list, such as
    ''' Partner, and names with no match are logged at verbose level and give Nothing.
    ''' </summary>
    Public Shared Function GetField(ByVal ComponentType As Globals.ComponentTypes, ByVal NameType As FieldNameType, ByVal Name As String) As IField
        Dim FieldList As System.Collections.ArrayList = Nothing
        Select Case ComponentType
            Case Globals.ComponentTypes.Activity
                FieldList = GetActivityFields()
            ' Company-like types share the company list, and Group and Somim008 share the group
            ' list.
            Case Globals.ComponentTypes.Company, Globals.ComponentTypes.CompanyQuery
                FieldList = GetCompanyFields()
            Case Globals.ComponentTypes.Customer
                FieldList = GetCompanyFields()
            Case Globals.ComponentTypes.Contact
                FieldList = GetContactFields()
            Case Globals.ComponentTypes.Distributor
                FieldList = GetCompanyFields()
            Case Globals.ComponentTypes.Group
                FieldList = GetGroupFields()
            Case Globals.ComponentTypes.Somim008
                FieldList = GetGroupFields()
            Case Globals.ComponentTypes.History
                FieldList = GetHistoryFields()
            Case Globals.ComponentTypes.Note
                FieldList = GetNoteFields()
            Case Globals.ComponentTypes.Opportunity
                FieldList = GetOpportunityFields()
            Case Globals.ComponentTypes.Partner
            Case Globals.ComponentTypes.Product
                FieldList = GetProductFields()
            Case Globals.ComponentTypes.User
                FieldList = GetUserFields()
            Case Globals.ComponentTypes.Sync
                FieldList = GetSyncFields()
        End Select
        If FieldList IsNot Nothing Then
            For Each ACTField As IField In FieldList
                If NameType = FieldNameType.DisplayName AndAlso LCase(ACTField.DisplayName) = LCase(Name) Then
                    Return ACTField
                ElseIf NameType = FieldNameType.Name AndAlso LCase(ACTField.Name.Replace("$", "").Replace("TBL_OPPORTUNITY.", "")) = LCase(Name) Then
                    Return ACTField
                End If
            Next
        Else
            Logging.WriteToLog("Cannot find field: " & ComponentType.ToString & "." & Name, Logging.DiagnosticLevel.Verbose)
            Return Nothing
        End If
        Logging.WriteToLog("Cannot find field: " & ComponentType.ToString & "." & Name, Logging.DiagnosticLevel.Verbose)
        Return Nothing
    End Function
End Class
