''' <summary>
''' Builds and holds the standard entity tables for the connected database, offers lookups over
''' them, and provides helpers that change a field descriptor's attributes. The constructor fills
''' the list only when the metadata manager reports an edition that is not Nothing, not empty and
''' not "None", and it refreshes each table's field descriptors before adding it. Lookup by entity
''' type returns Nothing when no table matches, while lookup by name falls back to the custom-table
''' manager. The field helpers change the descriptor in memory and write it through the framework's
''' field store only when SaveChanges is True, so a caller making several edits can save once, on
''' the last call.
''' </summary>
Public Class ACTTableManager
    Private _MetadataManager As MetaDataManager
    Private _ACTEntities As New List(Of ACTEntity)

    Sub New(ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager

        ' With Nothing, an empty edition or "None", the list stays empty, so Item returns Nothing
        ' for every type and ACTMainEntities returns an empty list.
        If Not MetadataManager.Edition Is Nothing AndAlso MetadataManager.Edition <> "" AndAlso MetadataManager.Edition <> "None" Then
            ' The seven tables are built in a fixed order, and every lookup scans the list in that
            ' order and returns the first match.
            Dim ContactTable As New ACTTable(Me, MetaDataManager.EntityTypes.Contact)
            ' Descriptors are loaded before the table enters the list, so the table already has
            ' its field list when callers see it.
            ContactTable.RefreshFieldDescriptorList()
            ACTEntities.Add(ContactTable)

            Dim CompanyTable As New ACTTable(Me, MetaDataManager.EntityTypes.Company)
            CompanyTable.RefreshFieldDescriptorList()
            ACTEntities.Add(CompanyTable)

            Dim GroupTable As New ACTTable(Me, MetaDataManager.EntityTypes.Group)
            GroupTable.RefreshFieldDescriptorList()
            ACTEntities.Add(GroupTable)

            Dim ActivityTable As New ACTTable(Me, MetaDataManager.EntityTypes.Activity)
            ActivityTable.RefreshFieldDescriptorList()
            ACTEntities.Add(ActivityTable)

            Dim OpportunityTable As New ACTTable(Me, MetaDataManager.EntityTypes.Opportunity)
            OpportunityTable.RefreshFieldDescriptorList()
            ACTEntities.Add(OpportunityTable)

            Dim HistoryTable As New ACTTable(Me, MetaDataManager.EntityTypes.History)
            HistoryTable.RefreshFieldDescriptorList()
            ACTEntities.Add(HistoryTable)

            Dim NoteTable As New ACTTable(Me, MetaDataManager.EntityTypes.Note)
            NoteTable.RefreshFieldDescriptorList()
            ACTEntities.Add(NoteTable)

        End If

    End Sub
    Public ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list, not a copy, so callers that add or remove entries change what every
    ''' lookup here sees.
    ''' </summary>
    Public ReadOnly Property ACTEntities() As List(Of ACTEntity)
        Get
            Return _ACTEntities
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on each read, keeping only entities whose display name, ignoring case, is
    ''' contact, company, group or opportunity. With the seven standard tables, Activity, History
    ''' and Note are skipped and four remain, in list order.
    ''' </summary>
    Public ReadOnly Property ACTMainEntities() As List(Of ACTEntity)
        Get
            Dim tmpEntities As New List(Of ACTEntity)
            For Each Entity As ACTEntity In ACTEntities
                With Entity
                    ' The empty branches mark the accepted names, and any other name reaches Else
                    ' and is skipped.
                    If LCase(.DisplayName) = "contact" Then
                    ElseIf LCase(.DisplayName) = "company" Then
                    ElseIf LCase(.DisplayName) = "group" Then
                    ElseIf LCase(.DisplayName) = "opportunity" Then
                    Else
                        Continue For
                    End If
                    tmpEntities.Add(Entity)
                End With
            Next
            Return tmpEntities
        End Get
    End Property

    ''' <summary>
    ''' Default property, so manager(EntityTypes.Contact) works. It scans linearly and returns the
    ''' first table of that type.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal EntityType As MetaDataManager.EntityTypes) As ACTTable
        Get
            For Each Entity As ACTEntity In ACTEntities
                If Entity.EntityType = EntityType Then
                    Return Entity
                End If
            Next

            'Not Found
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Compares the enum name of the entity type, not the display name, ignoring case, so "CONTACT"
    ''' finds the Contact table. Names with no match go to the custom table manager, and its result
    ''' is returned as it is.
    ''' </summary>
    Public ReadOnly Property ACTEntity(ByVal EntityName As String) As ACTEntity
        Get
            For Each Entity As ACTEntity In ACTEntities
                If LCase(Entity.EntityType.ToString) = LCase(EntityName) Then
                    Return Entity
                End If
            Next

            'Not Found
            Return MetadataManager.CTM.CustomTable(EntityName)
        End Get
    End Property

#Region "Entity Field Functions"
    'Simulate what the Form Designer does the properly modify a field
    Public Sub AssignPicklist(ByVal Field As Act.Framework.Database.FieldDescriptor, ByVal PickList As String, ByVal isLimitToList As Boolean,
                            ByVal isMultiSelect As Boolean, ByVal isTypeAhead As Boolean, ByVal ShowDescription As Boolean, Optional ByVal SaveChanges As Boolean = False)
        ' When the named pick list exists, it is bound only to a field that accepts standard
        ' character pick lists; otherwise the field is left unchanged.
        Dim PL As Act.Framework.PickLists.PickList = MetadataManager.ActFwk.PickLists.GetPickList(PickList)
        If Not PL Is Nothing Then
            If Not Field Is Nothing AndAlso Field.CanBindTo(Act.Framework.PickLists.PickListType.CharacterStandard) Then
                ' All four flags go into a single attribute, so limit-to-list, multi-select,
                ' type-ahead and showing descriptions are replaced together.
                Field.Attributes(Act.Framework.Database.FieldProperty.Values) = New Act.Framework.Database.PickListAttribute(PL, isLimitToList, isMultiSelect, isTypeAhead, ShowDescription)
                If SaveChanges Then
                    MetadataManager.ActFwk.Fields.Save(Field)
                End If
            End If
        Else
            ' A name with no matching pick list removes any existing binding by assigning the None
            ' attribute.
            Field.Attributes(Act.Framework.Database.FieldProperty.Values) = Act.Framework.Database.PickListAttribute.None
            If SaveChanges Then
                MetadataManager.ActFwk.Fields.Save(Field)
            End If
        End If


    End Sub
    Public Sub SetDefaultValue(ByVal Field As Act.Framework.Database.FieldDescriptor, ByVal DefaultValue As String, Optional ByVal SaveChanges As Boolean = False)
        ' Default values are set only on fields that can bind to standard character pick lists,
        ' and other fields are left unchanged without an error.
        If Not Field Is Nothing AndAlso Field.CanBindTo(Act.Framework.PickLists.PickListType.CharacterStandard) Then
            Field.Attributes(Act.Framework.Database.FieldProperty.DefaultValue) = New Act.Framework.Database.DefaultValueAttribute(DefaultValue)
            If SaveChanges Then
                MetadataManager.ActFwk.Fields.Save(Field)
            End If
        End If

    End Sub
    Public Sub SetMaxLength(ByVal Field As Act.Framework.Database.FieldDescriptor, ByVal MaxLength As Integer, Optional ByVal SaveChanges As Boolean = False)
        If Not Field Is Nothing AndAlso Field.CanBindTo(Act.Framework.PickLists.PickListType.CharacterStandard) Then
            ' Uses the same character-field guard as SetDefaultValue, and the new length attribute
            ' replaces any earlier one.
            Field.Attributes(Act.Framework.Database.FieldProperty.Length) = New Act.Framework.Database.LengthAttribute(MaxLength)
            If SaveChanges Then
                MetadataManager.ActFwk.Fields.Save(Field)
            End If
        End If
    End Sub
    Public Sub SetRequired(ByVal Field As Act.Framework.Database.FieldDescriptor, ByVal Required As Boolean, Optional ByVal SaveChanges As Boolean = False)
        If Not Field Is Nothing Then
            ' The flag is stored inverted: Required = True sets AllowEmpty = False.
            Field.AllowEmpty = Not Required
            If SaveChanges Then
                MetadataManager.ActFwk.Fields.Save(Field)
            End If
        End If
    End Sub
    ''' <summary>
    ''' SaveChanges has no default here, unlike the other helpers that make it optional, so callers
    ''' must pass it.
    ''' </summary>
    Public Sub SetIsTracked(ByVal Field As Act.Framework.Database.FieldDescriptor, ByVal Tracked As Boolean, ByVal SaveChanges As Boolean)
        If Not Field Is Nothing Then
            Field.IsTracked = Tracked
            If SaveChanges Then
                MetadataManager.ActFwk.Fields.Save(Field)
            End If
        End If
    End Sub
    Public Sub SetPrecision(ByVal Field As Act.Framework.Database.FieldDescriptor, ByVal LeftPrecision As Integer, ByVal RightPrecision As Integer, Optional ByVal SaveChanges As Boolean = False)
        If Not Field Is Nothing Then
            ' Precision is set only on fields that accept character-numeric or system-numeric pick
            ' lists. For example, (10, 2) is passed unchanged as the left and right precision.
            If Field.CanBindTo(Act.Framework.PickLists.PickListType.CharacterNumeric) OrElse Field.CanBindTo(Act.Framework.PickLists.PickListType.SystemNumeric) Then
                Field.Attributes(Act.Framework.Database.FieldProperty.DecimalPrecision) = New Act.Framework.Database.DecimalPrecisionAttribute(LeftPrecision, RightPrecision)
                If SaveChanges Then
                    MetadataManager.ActFwk.Fields.Save(Field)
                End If
            End If
        End If

    End Sub
    Public Sub SetGenerateHistory(ByVal Field As Act.Framework.Database.FieldDescriptor, ByVal Enabled As Boolean, ByVal SaveChanges As Boolean)
        If Not Field Is Nothing Then
            ' Writes the same IsTracked flag as SetIsTracked, so whichever of the two runs last
            ' decides the value.
            Field.IsTracked = Enabled
            If SaveChanges Then
                MetadataManager.ActFwk.Fields.Save(Field)
            End If
        End If
    End Sub

#End Region

End Class
