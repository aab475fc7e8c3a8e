' Wraps one framework entity type (contact, company, group, opportunity, activity, history or
' note) so its fields, relationships and records can be listed and picked. Each instance keeps the
' table manager and entity type given to its constructor, and every framework call goes through
' ATM.MetadataManager.ActFwk. RefreshFieldDescriptorList has to run before GetField,
' FieldDescriptor, GetFieldDescriptorsByType or GetDefaultFieldList, because those only search the
' cached FieldDescriptors list that it fills. ACTTable adds XML serialization of that list and
' overrides GetRecords to fetch records by filter or by lookup criteria for the four record-backed
' types.
Imports Act.Framework
Imports Act.Framework.Activities
Imports Act.Framework.ComponentModel
Imports Act.Framework.Lookups
Imports Act.Framework.MutableEntities

''' <summary>
''' Base entity wrapper; its GetRecords overloads return Nothing, so record retrieval comes from
''' ACTTable.
''' </summary>
Public Class ACTEntity
    Private _ATM As ACTTableManager
    ''' <summary>
    ''' Cached Field wrappers built by RefreshFieldDescriptorList; ResetFieldDescriptorList swaps in
    ''' a new list rather than clearing this one, so callers still holding the old list keep its
    ''' contents.
    ''' </summary>
    Private _FieldDescriptors As New Generic.List(Of Field)
    Private _EntityType As MetaDataManager.EntityTypes
    ''' <summary>
    ''' Only read by EntityName, which falls back to the entity type's enum name when this holds no
    ''' text.
    ''' </summary>
    Private _EntityName As String

    Public Sub New(ByVal ATM As ACTTableManager, ByVal EntityType As MetaDataManager.EntityTypes)
        _ATM = ATM
        _EntityType = EntityType
    End Sub

    Public ReadOnly Property ATM() As ACTTableManager
        Get
            Return (_ATM)
        End Get
    End Property

    Public ReadOnly Property EntityType() As MetaDataManager.EntityTypes
        Get
            Return (_EntityType)
        End Get
    End Property

    ''' <summary>
    ''' Fetches one live framework record by its Guid text, using the lookup that matches EntityType
    ''' and taking the first element of the returned collection.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal sID As String) As Object
        Get
            ' The Guid is parsed before the Try, so a malformed string raises its exception to the
            ' caller instead of yielding Nothing.
            Dim ID As New Guid(sID)
            ' An ArgumentOutOfRangeException from a lookup becomes Nothing; any other exception
            ' propagates.
            Try
                Select Case EntityType
                    Case MetaDataManager.EntityTypes.Activity
                        Return ATM.MetadataManager.ActFwk.Activities.GetActivityInstancesByActivityId(New Guid() {ID})(0)
                    Case MetaDataManager.EntityTypes.Company
                        Return ATM.MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, New Guid() {ID})(0)
                    Case MetaDataManager.EntityTypes.Contact
                        Return ATM.MetadataManager.ActFwk.Contacts.GetContactsByID(Nothing, New Guid() {ID})(0)
                    Case MetaDataManager.EntityTypes.Group
                        Return ATM.MetadataManager.ActFwk.Groups.GetGroupsByID(Nothing, New Guid() {ID})(0)
                    Case MetaDataManager.EntityTypes.Opportunity
                        Return ATM.MetadataManager.ActFwk.Opportunities.GetOpportunities(New Guid() {ID}, Nothing)(0)
                End Select
            Catch ex As ArgumentOutOfRangeException
                Return Nothing
            End Try
            ' Reached for History, Note, CustomEntity and any other type with no case above.
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Matches the exact runtime type with Is, so a subclass of any listed type falls through to
    ''' CustomEntity; a Nothing argument fails on the GetType call.
    ''' </summary>
    Public Shared Function GetEntityType(ByVal Component As Object) As MetaDataManager.EntityTypes
        If Component.GetType() Is GetType(Activities.Activity) Then Return MetaDataManager.EntityTypes.Activity
        If Component.GetType() Is GetType(Companies.Company) Then Return MetaDataManager.EntityTypes.Company
        If Component.GetType() Is GetType(Contacts.Contact) Then Return MetaDataManager.EntityTypes.Contact
        If Component.GetType() Is GetType(Groups.Group) Then Return MetaDataManager.EntityTypes.Group
        If Component.GetType() Is GetType(Opportunities.Opportunity) Then Return MetaDataManager.EntityTypes.Opportunity
        If Component.GetType() Is GetType(Histories.History) Then Return MetaDataManager.EntityTypes.History
        If Component.GetType() Is GetType(Notes.Note) Then Return MetaDataManager.EntityTypes.Note
        Return MetaDataManager.EntityTypes.CustomEntity
    End Function

    ''' <summary>
    ''' Maps the four record-backed entity types to the framework RecordType; every other type gets
    ''' the sentinel CType(-1, RecordType), which callers compare against before asking the
    ''' framework for fields.
    ''' </summary>
    Public ReadOnly Property ACTRecordType() As Act.Framework.RecordType
        Get
            Select Case EntityType
                Case MetaDataManager.EntityTypes.Contact
                    Return RecordType.Contact
                Case MetaDataManager.EntityTypes.Company
                    Return RecordType.Company
                Case MetaDataManager.EntityTypes.Group
                    Return RecordType.Group
                Case MetaDataManager.EntityTypes.Opportunity
                    Return RecordType.Opportunity
            End Select
            Return CType(-1, RecordType)
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds FieldDescriptors: one Field per database descriptor from ACTFieldDescriptors, each
    ''' linked back to this entity, followed by one synthetic ID field.
    ''' </summary>
    Public Sub RefreshFieldDescriptorList()
        Log.WriteToLog("Refreshing field descriptors for " + EntityType.ToString, Log.DiagnosticLevel.InfoLog)
        ' Clearing first keeps repeated refreshes from appending duplicate Field entries.
        ResetFieldDescriptorList()
        Try
            If Not Me.ACTFieldDescriptors Is Nothing Then
                Dim [Lib] As Act.Framework.Database.FieldDescriptorCollection = Nothing
                ' Only contact, company, group and opportunity have a RecordType, so only their
                ' Fields get a framework FieldDescriptor attached; activity, history and note
                ' Fields keep that property unset.
                If ACTRecordType <> CType(-1, RecordType) Then
                    [Lib] = ATM.MetadataManager.ActFwk.Fields.GetFields(Me.ACTRecordType)
                End If
                For Each fd As DBFieldDescriptor In Me.ACTFieldDescriptors
                    Dim f As New Field
                    f.FieldDescriptor = fd
                    If Me.ACTRecordType <> CType(-1, RecordType) Then
                        ' Scans the whole collection without stopping, so if two descriptors share
                        ' a ColumnName the later one wins.
                        For Each des As Act.Framework.Database.FieldDescriptor In [Lib]
                            If des.ColumnName = fd.ColumnName Then
                                f.Field = des
                            End If
                        Next
                    End If
                    f.Entity = Me
                    Me.FieldDescriptors.Add(f)
                Next
                ' The ID field is appended after all real fields and only when the descriptor
                ' array was not Nothing.
                Dim f2 As New Field
                f2.FieldDescriptor = New IDFieldDescriptor("")
                Me.FieldDescriptors.Add(f2)
            End If
        Catch ex As Exception
            ' A failure leaves FieldDescriptors holding whatever was added before it; the error is
            ' logged, not rethrown.
            Log.WriteToLog("There was an error refreshing field descriptors", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        Log.WriteToLog("Finished refreshing field descriptors for " + EntityType.ToString, Log.DiagnosticLevel.InfoLog)
    End Sub

    Public ReadOnly Property FieldDescriptors() As Generic.List(Of Field)
        Get
            Return (_FieldDescriptors)
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw database field descriptors for the current type, with the activity set
    ''' trimmed before use.
    ''' </summary>
    Public ReadOnly Property ACTFieldDescriptors() As DBFieldDescriptor()
        Get
            Select Case EntityType
                Case MetaDataManager.EntityTypes.Contact
                    Return DirectCast(ATM.MetadataManager.ActFwk.Contacts, MutableEntityManager).GetFieldDescriptors()
                Case MetaDataManager.EntityTypes.Company
                    Return DirectCast(ATM.MetadataManager.ActFwk.Companies, MutableEntityManager).GetFieldDescriptors()
                Case MetaDataManager.EntityTypes.Group
                    Return DirectCast(ATM.MetadataManager.ActFwk.Groups, MutableEntityManager).GetFieldDescriptors()
                Case MetaDataManager.EntityTypes.Activity
                    Dim _FieldDescriptors As DBFieldDescriptor() = ATM.MetadataManager.ActFwk.Activities.GetFieldDescriptors()
                    Dim RT As New ArrayList
                    For Each fd As DBFieldDescriptor In _FieldDescriptors
                        ' An activity descriptor is kept only if it has a display name and its
                        ' ActivityField enum value is not in the excluded set below.
                        If fd.DisplayName <> "" Then
                            Select Case CInt(DirectCast(fd, ActivityFieldDescriptor).Field)
                                Case 14, 17, 22, 23, 28, 29
                                Case 30, 33, 34, 35, 37, 39
                                Case 43, 49, 52, 68, 77
                                Case Else
                                    RT.Add(fd)
                            End Select
                        End If
                    Next
                    ' The untyped ArrayList is turned back into a DBFieldDescriptor array so every
                    ' branch returns the same type.
                    Return CType(RT.ToArray(GetType(DBFieldDescriptor)), DBFieldDescriptor())
                Case MetaDataManager.EntityTypes.Opportunity
                    Return ATM.MetadataManager.ActFwk.Opportunities.GetFieldDescriptors()
                Case MetaDataManager.EntityTypes.History
                    Return ATM.MetadataManager.ActFwk.Histories.GetFieldDescriptors()
                Case MetaDataManager.EntityTypes.Note
                    Return ATM.MetadataManager.ActFwk.Notes.GetFieldDescriptors()
            End Select
            ' CustomEntity and other unlisted types give Nothing, which RefreshFieldDescriptorList
            ' treats as no fields, leaving the list empty.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on every call from the manager's relationships, keeping those whose parent
    ''' or child table name equals EntityName, compared case-insensitively with LCase.
    ''' </summary>
    Public Overridable ReadOnly Property Relationships() As Generic.List(Of Relationship)
        Get
            Dim _List As New Generic.List(Of Relationship)
            For Each r As Relationship In ATM.MetadataManager.Relationships
                If LCase(r.ParentTableName) = LCase(EntityName) OrElse LCase(r.ChildTableName) = LCase(EntityName) Then
                    _List.Add(r)
                End If
            Next
            Return _List
        End Get
    End Property
    Public Function GetFieldDescriptorsByType(ByVal Type As MetaDataManager.FieldDataTypes) As Generic.List(Of Field)
        Dim _list As New Generic.List(Of Field)
        If FieldDescriptors Is Nothing Then Return _list
        For Each fd As Field In FieldDescriptors
            ' Related-entity fields are skipped, so only this entity's own columns are matched by
            ' type.
            If Not fd.IsRelatedEntityField Then
                If fd.ACTFieldType = Type Then _list.Add(fd)
            End If
        Next
        Return _list
    End Function
    Public Overridable ReadOnly Property DisplayName() As String
        Get
            Return EntityName
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored name when there is one, otherwise the enum name, e.g. "Contact" for
    ''' EntityTypes.Contact.
    ''' </summary>
    Public Overridable ReadOnly Property EntityName() As String
        Get
            If _EntityName <> "" Then Return _EntityName
            Return EntityType.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Returns the first cached Field whose Name equals the descriptor's Name (case-sensitive), or
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property FieldDescriptor(ByVal fd As DBFieldDescriptor) As Field
        Get
            For Each f As Field In FieldDescriptors
                If fd.Name = f.Name Then Return f
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Case-sensitive lookup that accepts an alias, internal name or display name, returning the
    ''' first cached Field that matches any of them and skipping entries that have no descriptor.
    ''' </summary>
    Public ReadOnly Property FieldDescriptor(ByVal Name As String) As Field
        Get
            For Each f As Field In FieldDescriptors
                If Not f Is Nothing AndAlso Not f.FieldDescriptor Is Nothing Then
                    If f.FieldAlias = Name OrElse f.Name = Name OrElse f.DisplayName = Name Then Return f
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Function GetField(ByVal Name As String) As Field
        Return GetField(Name, Nothing)
    End Function
    ''' <summary>
    ''' Case-insensitive counterpart of FieldDescriptor(Name); with a relationship, it only
    ''' considers related-entity fields belonging to that exact relationship.
    ''' </summary>
    Public Function GetField(ByVal Name As String, ByVal Relationship As Relationship) As Field
        Name = Name.ToUpper
        ' Without a relationship, any cached field can match, related-entity fields included.
        If Relationship Is Nothing Then
            For Each f As Field In FieldDescriptors
                If Not f Is Nothing AndAlso Not f.FieldDescriptor Is Nothing Then
                    If f.FieldAlias.ToUpper = Name OrElse f.Name.ToUpper = Name OrElse f.DisplayName.ToUpper = Name Then Return f
                End If
            Next
            Return Nothing
        End If

        For Each f As Field In FieldDescriptors
            ' The check compares type names, so only descriptors whose runtime type name is
            ' exactly RelatedEntityFieldDescriptor qualify.
            If f.FieldDescriptor.GetType().Name = GetType(RelatedEntityFieldDescriptor).Name Then
                Dim _Relationship As Relationship = DirectCast(f.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship
                ' Relationship identity is by reference, so an equal but separately created
                ' Relationship object will not match.
                If _Relationship Is Relationship Then
                    If Not f Is Nothing AndAlso Not f.FieldDescriptor Is Nothing Then
                        If f.FieldAlias.ToUpper = Name OrElse f.Name.ToUpper = Name OrElse f.DisplayName.ToUpper = Name Then Return f
                    End If
                End If
            End If
        Next


        Return Nothing
    End Function

    Public Sub ResetFieldDescriptorList()
        _FieldDescriptors = New Generic.List(Of Field)
    End Sub

    ''' <summary>
    ''' Proposes a starting column set from the cached fields: one yes/no field, the Contact and
    ''' Company fields if present, one date, one currency, up to three character fields, and up to
    ''' two each of lookup, activity and opportunity fields.
    ''' </summary>
    Public Function GetDefaultFieldList() As Generic.List(Of Field)
        Dim tm As ACTEntity = Me
        Dim fReturnList As New Generic.List(Of Field)

        Dim Counter As Integer = 0
        For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.YesNo)
            ' The case-sensitive substring match drops any name containing CREATE, EDIT, PRIVATE
            ' or MANAGERUSERNAME, e.g. "CREATEUSER", and only the first yes/no field that survives
            ' is taken.
            Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE|MANAGERUSERNAME)")
            If Not r.IsMatch(fd.Name) Then
                fReturnList.Add(fd)
                Exit For
            End If
        Next
        ' Uses the exact-match lookup, so a field is added only if its alias, name or display name
        ' is exactly "Contact".
        Dim efd As Field = tm.FieldDescriptor("Contact")
        If Not efd Is Nothing Then
            fReturnList.Add(efd)
        End If

        efd = tm.FieldDescriptor("Company")
        If Not efd Is Nothing Then
            fReturnList.Add(efd)
        End If

        Dim AddedDate As Boolean = False
        ' One Date field is preferred, and DateTime fields are searched only when no Date field
        ' passed the filter.
        For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.Date)
            Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE|MANAGERUSERNAME)")
            If Not r.IsMatch(fd.Name) Then
                fReturnList.Add(fd)
                AddedDate = True
                Exit For
            End If
        Next
        If Not AddedDate Then
            For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.DateTime)
                Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE|MANAGERUSERNAME)")
                If Not r.IsMatch(fd.Name) Then
                    fReturnList.Add(fd)
                    Exit For
                End If
            Next
        End If


        Dim AddedCurrency As Boolean = False
        ' Currency works the same way as dates, falling back to the first eligible Decimal field.
        For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.Currency)
            Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE|MANAGERUSERNAME)")
            If Not r.IsMatch(fd.Name) Then
                fReturnList.Add(fd)
                AddedCurrency = True
                Exit For
            End If
        Next
        If Not AddedCurrency Then
            For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.Decimal)
                Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE|MANAGERUSERNAME)")
                If Not r.IsMatch(fd.Name) Then
                    fReturnList.Add(fd)
                    Exit For
                End If
            Next
        End If
        ' Takes at most three eligible character fields in list order, e.g. fields A, EDITBY, B,
        ' C, D give A, B, C.
        Counter = 0
        For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.Character)
            Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE|MANAGERUSERNAME)")
            If Not r.IsMatch(fd.Name) Then
                fReturnList.Add(fd)
                Counter += 1
                If Counter >= 3 Then
                    Exit For
                End If
            End If
        Next

        Counter = 0
        ' At most two lookup fields, filtered the same way as the character fields.
        For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.Lookup)
            Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE|MANAGERUSERNAME)")
            If Not r.IsMatch(fd.Name) Then
                fReturnList.Add(fd)
                Counter += 1
                If Counter >= 2 Then
                    Exit For
                End If
            End If
        Next

        Counter = 0
        For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.Activity)
            ' For activity and opportunity fields the pattern leaves out MANAGERUSERNAME, so names
            ' containing it can be chosen here.
            Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE)")
            If Not r.IsMatch(fd.Name) Then
                fReturnList.Add(fd)
                Counter += 1
                If Counter >= 2 Then
                    Exit For
                End If
            End If
        Next

        Counter = 0
        For Each fd As Field In tm.GetFieldDescriptorsByType(MetaDataManager.FieldDataTypes.Opportunity)
            Dim r As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE)")
            If Not r.IsMatch(fd.Name) Then
                fReturnList.Add(fd)
                Counter += 1
                If Counter >= 2 Then
                    Exit For
                End If
            End If
        Next

        ' The result keeps the order in which the groups above were added, which then sets the
        ' default column order.
        Return fReturnList
    End Function

    ''' <summary>
    ''' Base versions return Nothing; ACTTable overrides both overloads.
    ''' </summary>
    Public Overridable Function GetRecords(ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal filter() As Act.Framework.IFilterCriteria) As Object
        Return Nothing

    End Function

    Public Overridable Function GetRecords(ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal Criteria() As Criteria) As Object

        Return Nothing

    End Function
End Class
''' <summary>
''' Entity wrapper for one main table; adds XML persistence of its field list and real record
''' retrieval.
''' </summary>
Public Class ACTTable
    Inherits ACTEntity

    Public Sub New(ByVal ATM As ACTTableManager, ByVal EntityType As MetaDataManager.EntityTypes)
        MyBase.New(ATM, EntityType)
    End Sub

    ''' <summary>
    ''' Writes a MainEntity element with the entity's name and integer type, then lets each Field
    ''' write its own child content.
    ''' </summary>
    Friend Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("MainEntity")
        Try
            xw.WriteAttributeString("Name", Me.EntityName)
            xw.WriteAttributeString("EntityType", CInt(Me.EntityType))
            If Not FieldDescriptors Is Nothing Then
                For Each f As Field In FieldDescriptors
                    ' Each field is serialized in its own Try, so one failing field is logged and
                    ' skipped while the rest are still written.
                    Try
                        f.Serialize(xw)
                    Catch ex As Exception
                        Log.WriteToLog("There was an error saving a field", ex, Log.DiagnosticLevel.ErrorLog)
                    End Try
                Next
            End If
        Catch ex As Exception
            Log.WriteToLog("There was an error saving table settings.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        ' Kept outside the Try so the MainEntity element is closed even after an error, keeping
        ' the XML writer's nesting balanced.
        xw.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Fetches records with framework sort and filter criteria for the four record-backed types.
    ''' </summary>
    Public Overrides Function GetRecords(ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal filter() As Act.Framework.IFilterCriteria) As Object
        Select Case Me.EntityType
            Case MetaDataManager.EntityTypes.Contact
                Return ATM.MetadataManager.ActFwk.Contacts.GetContacts(Sort, filter)
            Case MetaDataManager.EntityTypes.Company
                Return ATM.MetadataManager.ActFwk.Companies.GetCompanies(Sort, filter)
            Case MetaDataManager.EntityTypes.Group
                Return ATM.MetadataManager.ActFwk.Groups.GetGroups(Sort, filter)
            Case MetaDataManager.EntityTypes.Opportunity
                Return ATM.MetadataManager.ActFwk.Opportunities.GetOpportunities(Sort, filter)
        End Select
        ' Activity, history, note and custom entities have no case here and get Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs a framework lookup built from the criteria and returns its sorted records, again only
    ''' for contact, company, group and opportunity; any other type gets Nothing.
    ''' </summary>
    Public Overrides Function GetRecords(ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal Criteria() As Act.Framework.Lookups.Criteria) As Object
        Select Case Me.EntityType
            Case MetaDataManager.EntityTypes.Contact
                Return ATM.MetadataManager.ActFwk.Lookups.LookupContactsReplace(Criteria, True, True).GetContacts(Sort)
            Case MetaDataManager.EntityTypes.Company
                Return ATM.MetadataManager.ActFwk.Lookups.LookupCompaniesReplace(Criteria).GetCompanies(Sort)
            Case MetaDataManager.EntityTypes.Group
                Return ATM.MetadataManager.ActFwk.Lookups.LookupGroupsReplace(Criteria).GetGroups(Sort)
            Case MetaDataManager.EntityTypes.Opportunity
                Return ATM.MetadataManager.ActFwk.Lookups.LookupOpportunitiesReplace(Criteria).GetOpportunities(Sort)
        End Select
        Return Nothing
    End Function
End Class
