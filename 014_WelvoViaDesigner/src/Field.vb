' Wraps one field of an Act framework entity or custom table as a PropertyDescriptor, so designer
' code can read, write and describe it. Two descriptors back it: FieldDescriptor, the runtime
' PropertyDescriptor that GetValue, SetValue and most type checks delegate to, and Field, the
' metadata FieldDescriptor whose attributes supply picklist, blank, tracking and length settings.
' Assigning either descriptor renames the base descriptor. Relationship decides whether the field
' points at another record, and its parent table name picks which framework manager Item uses to
' load that record by ID. Lookup and related-record values are cached per record ID, filled by
' GetValue and refreshed by SetValue, while Serialize and Deserialize move the field's settings
' and any attached Script to and from XML.
Imports System.ComponentModel
Imports System.Xml
Imports Act.Framework.Database
Imports Act.Framework.MutableEntities
Imports Act.Framework.CustomEntities
Imports Act.Framework.Contacts
Imports Act.Framework.PickLists
Imports Act.Framework
Imports Act.Framework.ComponentModel

Imports WelvoVia.Designer.Scripting
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Activities
Imports Act.Framework.Opportunities

''' ----------------------------------------------------------------------------
''' <summary>
''' A field of an entity or custom table, exposed as a property descriptor.
''' </summary>
''' ----------------------------------------------------------------------------
Public Class Field
    Inherits PropertyDescriptor

    ''' <summary>
    ''' Owner when the field belongs to a custom table; only the constructors set it. ActApp and
    ''' ParentEntityName fall back to it when Entity is Nothing.
    ''' </summary>
    Private _CustomTable As CustomTable
    ''' <summary>
    ''' Owning entity; when set, ActApp, SetDropdown and SetDefaultValue go through its ATM metadata
    ''' manager. FieldAlias takes the custom-entity alias path only while this is Nothing.
    ''' </summary>
    Private _Entity As ACTEntity

    ''' <summary>
    ''' Runtime descriptor that reads and writes values on a record; Name, DisplayName,
    ''' PropertyType, IsReadOnly and most of the Is... checks come from it.
    ''' </summary>
    Private _FieldDescriptor As PropertyDescriptor
    ''' <summary>
    ''' Metadata descriptor whose Attributes give the picklist and length settings and whose flags
    ''' give AllowBlank, IsTracked and IsCustom.
    ''' </summary>
    Private _Field As FieldDescriptor

    ''' <summary>
    ''' Link to a parent table; its ParentTableName drives IsActivityField, IsFieldType,
    ''' LookupTableName and the record lookup in Item.
    ''' </summary>
    Private _Relationship As Relationship

    ''' <summary>
    ''' Optional script that Serialize writes inside the Field element; Deserialize creates one from
    ''' a nested Script element.
    ''' </summary>
    Private _Script As Script

    ''' <summary>
    ''' Maps a record ID (Guid) to that record's value; used by GetValue for lookup and
    ''' related-record fields and trimmed by AddCachedValue.
    ''' </summary>
    Private _CachedValues As New Hashtable

#Region " Constructors "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Default constructor.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        ' The base name "field" is only the starting name; the FieldDescriptor and Field setters
        ' overwrite the base-class name fields by reflection.
        MyBase.New("field", New Attribute() {})

        _CachedValues = New Hashtable

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Constructor
    ''' </summary>
    ''' <param name="CustomTable">The custom table.</param>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal CustomTable As CustomTable)
        MyBase.New("field", New Attribute() {})

        _CustomTable = CustomTable

        _CachedValues = New Hashtable

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Constructor
    ''' </summary>
    ''' <param name="CustomTable">The custom table.</param>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal CustomTable As CustomTable, ByVal reader As XmlReader)
        MyBase.New("field", New Attribute() {})

        _CustomTable = CustomTable

        _CachedValues = New Hashtable

        ' The reader must be positioned on the Field element, and CustomTable must already be
        ' assigned because a nested Script uses it as owner while Entity is still Nothing.
        Deserialize(reader)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Once the cache holds more than 1000 entries, it removes the first 300 keys in Hashtable
    ''' enumeration order, which is not insertion order, so any entries may go. Example: with 1001
    ''' entries, 300 are removed, leaving 701 before the new one is added. An ID that is already
    ''' present keeps its old value here; UpdateCachedValue is the one that replaces values.
    ''' </summary>
    Private Sub AddCachedValue(ByVal ID As Guid, ByVal Value As Object)

        If _CachedValues.Count > 1000 Then
            Dim Count As Integer = 0
            ' Keys are collected first and removed in a second loop because a Hashtable cannot be
            ' changed while its Keys collection is being enumerated.
            Dim ToRemove As New ArrayList
            Dim Key As Guid

            For Each Key In _CachedValues.Keys
                Count += 1
                ' Count reaches 301 on the 301st key, so exactly 300 keys are gathered.
                If Count > 300 Then
                    Exit For
                Else
                    ToRemove.Add(Key)
                End If
            Next
            For Each Key In ToRemove
                _CachedValues.Remove(Key)
            Next
        End If

        If Not _CachedValues.ContainsKey(ID) Then _CachedValues.Add(ID, Value)

    End Sub

    ''' <summary>
    ''' A miss returns the sentinel string "*|NoData|*", so a cached Nothing can still be told apart
    ''' from an absent entry.
    ''' </summary>
    Private Function GetCachedValue(ByVal ID As Guid) As Object

        If _CachedValues.ContainsKey(ID) Then
            Return _CachedValues(ID)
        Else
            Return "*|NoData|*"
        End If

    End Function

    ''' <summary>
    ''' Overwrites or adds without the 1000-entry trim that AddCachedValue applies.
    ''' </summary>
    Private Sub UpdateCachedValue(ByVal ID As Guid, ByVal Value As Object)

        If _CachedValues.ContainsKey(ID) Then
            _CachedValues(ID) = Value
        Else
            _CachedValues.Add(ID, Value)
        End If

    End Sub

    ''' <summary>
    ''' Drops every cached value, so later GetValue calls read again through the descriptors.
    ''' </summary>
    Public Sub ClearCachedData()

        _CachedValues.Clear()

    End Sub

    ''' <summary>
    ''' The framework instance comes from the Entity's metadata manager, or else from CustomTable's,
    ''' so one of the two must be set.
    ''' </summary>
    Private ReadOnly Property ActApp() As ActFramework
        Get
            If Entity IsNot Nothing Then
                Return Entity.ATM.MetadataManager.ActFwk
            Else
                Return CustomTable.ATM.MetadataManager.ActFwk
            End If
        End Get
    End Property

    ''' <summary>
    ''' A RelatedEntityFieldDescriptor (exact type, not subclasses) takes its name from the
    ''' relationship: ChildTableFieldName, or ParentTableName when that is "N/A". Any other field
    ''' uses the custom table's display name, then the entity's, else an empty string.
    ''' FieldDescriptor must be set because its type is read first.
    ''' </summary>
    Public Overridable ReadOnly Property ParentEntityName() As String
        Get
            If FieldDescriptor.GetType Is GetType(RelatedEntityFieldDescriptor) Then
                Dim Relationship As String = DirectCast(FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.ChildTableFieldName

                If Relationship = "N/A" Then
                    Return DirectCast(FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.ParentTableName
                Else
                    Return DirectCast(FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.ChildTableFieldName
                End If
            Else
                If Me.CustomTable IsNot Nothing Then
                    Return Me.CustomTable.DisplayName

                ElseIf Entity IsNot Nothing Then
                    Return Entity.DisplayName
                Else
                    Return String.Empty
                End If

            End If

        End Get
    End Property

    Public Property Entity() As ACTEntity
        Get
            Return _Entity

        End Get
        Set(ByVal Value As ACTEntity)
            _Entity = Value

        End Set
    End Property

    Public ReadOnly Property CustomTable() As CustomTable
        Get
            Return _CustomTable

        End Get
    End Property

    Public Property FieldDescriptor() As PropertyDescriptor
        Get
            Return _FieldDescriptor

        End Get
        Set(ByVal Value As PropertyDescriptor)
            ' Value.Name is read below without a null check, so Value must not be Nothing.
            _FieldDescriptor = Value

            Dim fi As Reflection.FieldInfo

            ' For an instance of Field itself, BaseType.BaseType is MemberDescriptor, whose name
            ' fields have no public setter, so they are written by reflection. IgnoreCase lets the
            ' lowercase "displayname" match the field's actual casing.
            fi = Me.GetType.BaseType.BaseType.GetField("name", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            fi.SetValue(Me, Value.Name)

            fi = Me.GetType.BaseType.BaseType.GetField("displayname", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            ' Both the name and the display name take Value.Name, while the overridden DisplayName
            ' property still returns the descriptor's own DisplayName.
            fi.SetValue(Me, Value.Name)

            fi = Me.GetType.BaseType.BaseType.GetField("nameHash", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            ' The stored hash is set from the new name, so it stays consistent with the name
            ' written above.
            fi.SetValue(Me, Value.Name.GetHashCode)

        End Set
    End Property

    Public Property Field() As FieldDescriptor
        Get
            Return _Field

        End Get
        Set(ByVal Value As FieldDescriptor)
            ' Renames the base descriptor the same way as FieldDescriptor, but does nothing for
            ' Nothing; whichever setter runs last decides the base-class name.
            _Field = Value

            If Value IsNot Nothing Then
                Dim ti As Reflection.FieldInfo

                ti = Me.GetType.BaseType.BaseType.GetField("name", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                ti.SetValue(Me, Value.Name)

                ti = Me.GetType.BaseType.BaseType.GetField("displayname", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                ti.SetValue(Me, Value.Name)

                ti = Me.GetType.BaseType.BaseType.GetField("nameHash", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                ti.SetValue(Me, Value.Name.GetHashCode)

            End If

        End Set
    End Property

    Public Property Script() As Script
        Get
            Return _Script

        End Get
        Set(ByVal Value As Script)
            _Script = Value

        End Set
    End Property

    ''' <summary>
    ''' A null component gives "(none)". Lookup fields are read through a
    ''' CustomEntityLookupFieldDescriptor bound to this Field, and the result is cached per record
    ''' ID. Related-entity, contact, company, group and opportunity fields check the cache and fill
    ''' it on a miss, then fall through to the final descriptor read. Every other field reads
    ''' FieldDescriptor directly, with no caching.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        If component Is Nothing Then
            Return "(none)"
        End If
        If IsLookupField Then

            'Cache values for lookup fields, as it is a slow operation to find the value.
            Try
                ' component.ID is late-bound, so a component without an ID member throws, and the
                ' empty Catch moves on to a normal read.
                Dim lValue As Object = GetCachedValue(component.ID)
                ' A cached Nothing is returned as it is; only the sentinel string means a miss.
                If lValue Is Nothing OrElse lValue.ToString <> "*|NoData|*" Then Return lValue

            Catch
            End Try

            ' Built with an empty name and no attributes; the lookup descriptor works from the
            ' Field assigned on the next line.
            Dim conn As New CustomEntityLookupFieldDescriptor("", New Attribute() {})
            conn.Field = Me

            Dim lVal As Object = conn.GetValue(component)
            Try
                AddCachedValue(component.id, lVal)
            Catch
            End Try
            Return lVal

        ElseIf IsRelatedEntityField OrElse IsContactField OrElse IsCompanyField OrElse IsGroupField OrElse IsOpportunityField Then

            Try
                Dim lValue As Object = GetCachedValue(component.ID)
                If lValue Is Nothing OrElse lValue.ToString <> "*|NoData|*" Then Return lValue

            Catch
            End Try

            Dim val As Object = _FieldDescriptor.GetValue(component)

            Try
                AddCachedValue(component.id, val)
            Catch
            End Try

        End If

        ' Reached on a cache miss for related-record fields and for all non-lookup fields; in the
        ' related-record branch the value stored in the cache comes from the earlier read, and the
        ' value returned comes from this one.
        Dim lRecord As Object = _FieldDescriptor.GetValue(component)

        Return lRecord

    End Function

    Public Property Relationship() As Relationship
        Get
            Return _Relationship

        End Get
        Set(ByVal Value As Relationship)
            _Relationship = Value

        End Set
    End Property

    ''' <summary>
    ''' Name of the table a lookup field points to, or an empty string when there is no
    ''' Relationship.
    ''' </summary>
    Public ReadOnly Property LookupTableName() As String
        Get
            If Me.Relationship IsNot Nothing Then
                Return Me.Relationship.ParentTableName
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' With a FieldDescriptor and no Entity (a custom-table field), non-custom fields take the
    ''' inner CustomEntityFieldDescriptor's Alias, then Field.Alias, then its ColumnName, and custom
    ''' fields use the descriptor's Name. Otherwise the column name of a DBFieldDescriptor subclass
    ''' is used. Serialize writes this value as both Name and Alias.
    ''' </summary>
    Public ReadOnly Property FieldAlias() As String
        Get
            If FieldDescriptor IsNot Nothing AndAlso Entity Is Nothing Then
                If IsCustomField = False Then

                    ' The double cast requires FieldDescriptor to be an ACTFieldDescriptor that
                    ' wraps a CustomEntityFieldDescriptor; any other type raises
                    ' InvalidCastException.
                    Dim lFD As CustomEntityFieldDescriptor = DirectCast(DirectCast(Me.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, CustomEntityFieldDescriptor)
                    If lFD.Alias <> String.Empty Then
                        Return lFD.Alias
                    ElseIf Field IsNot Nothing AndAlso Field.Alias <> String.Empty Then
                        Return Field.Alias
                    Else
                        Return lFD.ColumnName
                    End If

                Else
                    Return Me.FieldDescriptor.Name
                End If
            Else
                Dim lDBFD As DBFieldDescriptor = Nothing

                If Me.FieldDescriptor.GetType.IsSubclassOf(GetType(DBFieldDescriptor)) Then
                    lDBFD = DirectCast(Me.FieldDescriptor, DBFieldDescriptor)
                End If

                Return lDBFD.ColumnName
            End If
        End Get
    End Property

    ''' <summary>
    ''' IsAssignableFrom is called on the descriptor's own type, so the result is False when that
    ''' type is CustomEntityFieldDescriptor, CustomEntityAccessorFieldDescriptor or
    ''' ACTFieldDescriptor, or a base type of one of them. Any other type counts as custom, and a
    ''' field with no descriptor gives False.
    ''' </summary>
    Public ReadOnly Property IsCustomField() As Boolean
        Get
            If FieldDescriptor IsNot Nothing Then
                Return Not ((FieldDescriptor.GetType.IsAssignableFrom(GetType(CustomEntityFieldDescriptor))) _
                OrElse (FieldDescriptor.GetType.IsAssignableFrom(GetType(CustomEntityAccessorFieldDescriptor))) _
                OrElse (FieldDescriptor.GetType.IsAssignableFrom(GetType(ACTFieldDescriptor))))
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Loads the record whose ID is the given Guid string from the manager that matches
    ''' Relationship.ParentTableName, returning the first match or Nothing. A string that does not
    ''' parse as a Guid returns Nothing before any lookup.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal ID As String) As Object
        Get
            Dim lID As Guid
            Try
                lID = New Guid(ID)
            Catch ex As Exception
                Return Nothing
            End Try
            If Not ID Is Nothing AndAlso ID.Length > 0 Then

                If IsActivityField Then
                    Dim lActivities As ActivityList = Nothing

                    lActivities = ActApp.Activities.GetActivityInstancesByActivityId(New Guid() {lID})

                    If lActivities.Count > 0 Then
                        Return lActivities(0)
                    End If

                ElseIf Me.IsFieldType("Opportunity") Then
                    Dim lOpportunity As OpportunityList = Nothing

                    lOpportunity = ActApp.Opportunities.GetOpportunities(New Guid() {lID}, Nothing)

                    If lOpportunity.Count > 0 Then
                        Return lOpportunity(0)
                    End If

                ElseIf Me.IsFieldType("Contact") Then
                    Dim lContacts As ContactList

                    lContacts = ActApp.Contacts.GetContactsByID(Nothing, New Guid() {lID})

                    If lContacts.Count > 0 Then
                        Return lContacts(0)
                    End If


                ElseIf Me.IsFieldType("Company") Then
                    Dim Company As CompanyList

                    Company = ActApp.Companies.GetCompaniesByID(Nothing, New Guid() {lID})

                    If Company.Count > 0 Then
                        Return Company(0)
                    End If

                ElseIf Me.IsFieldType("Group") Then
                    Dim Group As GroupList

                    Group = ActApp.Groups.GetGroupsByID(Nothing, New Guid() {lID})

                    If Group.Count > 0 Then
                        Return Group(0)
                    End If

                ElseIf Me.IsFieldType("History") Then

                Else
                    ' Any other parent table is treated as a custom sub-entity table named by
                    ' ParentTableName, so Relationship must be set on this path; a "History"
                    ' parent skips every lookup and returns Nothing.
                    Dim lCustomentities As CustomEntityList(Of CustomSubEntity)

                    lCustomentities = ActApp.CustomEntities.GetSubEntityManager(Of CustomSubEntity)(Me.Relationship.ParentTableName).GetCustomEntitiesByID(Nothing, New Guid() {lID})

                    If lCustomentities.Count > 0 Then
                        Return lCustomentities(0)
                    End If

                End If
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the Relationship's ParentTableDisplayField, or Nothing when there is no
    ''' Relationship.
    ''' </summary>
    Public Function LookupTableDisplayField() As Field

        If Me.Relationship IsNot Nothing Then
            Return Me.Relationship.ParentTableDisplayField
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Read from FieldDescriptor rather than from the base name fields, so it follows
    ''' FieldDescriptor and not Field.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            If FieldDescriptor IsNot Nothing Then
                Return FieldDescriptor.Name
            End If
            Return String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If FieldDescriptor IsNot Nothing Then
                Return FieldDescriptor.DisplayName
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Example: a parent named "Contact" and a display name "City" give "Contact.City".
    ''' </summary>
    Public ReadOnly Property FullDisplayName() As String
        Get
            Return ParentEntityName & "." & DisplayName
        End Get
    End Property

    ''' <summary>
    ''' The checks run in a fixed order: Relationship parent-table names first, then the Custom...FD
    ''' descriptor names, then the lookup test, and last the type stored on the underlying
    ''' descriptor. A field that matches none of them, including one without a FieldDescriptor,
    ''' reports Character. IsMemoField, IsBooleanField, SetValue and Serialize all depend on this
    ''' result.
    ''' </summary>
    Public ReadOnly Property ACTFieldType() As MetaDataManager.FieldDataTypes
        Get
            If IsActivityField Then
                Return MetaDataManager.FieldDataTypes.Activity
            ElseIf IsFieldType("Opportunity") Then
                Return MetaDataManager.FieldDataTypes.Opportunity
            ElseIf IsFieldType("Contact") Then
                Return MetaDataManager.FieldDataTypes.Contact
            ElseIf IsFieldType("Company") Then
                Return MetaDataManager.FieldDataTypes.Company
            ElseIf IsFieldType("Group") Then
                Return MetaDataManager.FieldDataTypes.Group
            ElseIf IsContactField Then
                Return MetaDataManager.FieldDataTypes.Contact
            ElseIf IsCompanyField Then
                Return MetaDataManager.FieldDataTypes.Company
            ElseIf IsGroupField Then
                Return MetaDataManager.FieldDataTypes.Group
            ElseIf IsOpportunityField Then
                Return MetaDataManager.FieldDataTypes.Opportunity
            ElseIf IsLookupField Then
                Return MetaDataManager.FieldDataTypes.Lookup
            ElseIf FieldDescriptor IsNot Nothing Then
                ' An ACT-type descriptor reports its inner descriptor's type, while
                ' DBFieldDescriptor subclasses carry their own ACTFieldType.
                If IsCustomField = False AndAlso FieldDescriptor.GetType.IsAssignableFrom(GetType(ACTFieldDescriptor)) Then
                    Return DirectCast(Me.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor.ACTFieldType
                ElseIf Me.FieldDescriptor.GetType.IsSubclassOf(GetType(DBFieldDescriptor)) Then
                    Return DirectCast(Me.FieldDescriptor, DBFieldDescriptor).ACTFieldType
                End If
            End If
            Return MetaDataManager.FieldDataTypes.Character
        End Get
    End Property

    ''' <summary>
    ''' A lookup field needs a Relationship, an ACT-type descriptor and a StringSizeAttribute of
    ''' exactly 36 on the inner descriptor; any other size, for example 50, makes it an ordinary
    ''' field.
    ''' </summary>
    Public ReadOnly Property IsLookupField() As Boolean
        Get
            If Me.Relationship IsNot Nothing AndAlso Me.FieldDescriptor IsNot Nothing _
            AndAlso FieldDescriptor.GetType.IsAssignableFrom(GetType(ACTFieldDescriptor)) Then
                Dim lAttr As System.Attribute = DirectCast(DirectCast(Me.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, MemberDescriptor).Attributes(GetType(StringSizeAttribute))

                If Not lAttr Is Nothing AndAlso DirectCast(lAttr, StringSizeAttribute).Size = 36 Then Return True
                Return False
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsMemoField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If ACTFieldType = MetaDataManager.FieldDataTypes.Memo Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property IsBooleanField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If ACTFieldType = MetaDataManager.FieldDataTypes.YesNo Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Contact, company, group and opportunity fields are recognised only by these exact descriptor
    ''' names, compared case-sensitively.
    ''' </summary>
    Public ReadOnly Property IsContactField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If Me.FieldDescriptor.Name = "CustomContactFD" Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property
    Public ReadOnly Property IsCompanyField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If Me.FieldDescriptor.Name = "CustomCompanyFD" Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property IsGroupField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If Me.FieldDescriptor.Name = "CustomGroupFD" Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property IsOpportunityField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If Me.FieldDescriptor.Name = "CustomOpportunityFD" Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Compared case-sensitively with "Activity".
    ''' </summary>
    Public ReadOnly Property IsActivityField() As Boolean
        Get
            If Me.Relationship IsNot Nothing Then
                If Me.Relationship.ParentTableName = "Activity" Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Needs an exact type match; subclasses of RelatedEntityFieldDescriptor do not count.
    ''' </summary>
    Public ReadOnly Property IsRelatedEntityField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If Me.FieldDescriptor.GetType Is GetType(RelatedEntityFieldDescriptor) Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property IsIdField() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                If Me.FieldDescriptor.GetType Is GetType(IDFieldDescriptor) Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Parameterised read-only property; for example, IsFieldType("Contact") is True only when
    ''' Relationship.ParentTableName equals "Contact" exactly.
    ''' </summary>
    Public ReadOnly Property IsFieldType(ByVal FieldType As String) As Boolean
        Get
            If Me.Relationship IsNot Nothing Then
                If Me.Relationship.ParentTableName = FieldType Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Reads the PickList entry from Field's attributes; an entry that is missing or fails the cast
    ''' gives Nothing through the Catch.
    ''' </summary>
    Public ReadOnly Property DropdownAttribute() As PickListAttribute
        Get
            If Me.Field IsNot Nothing Then
                Try
                    Return DirectCast(Field.Attributes(FieldProperty.PickList), PickListAttribute)
                Catch
                    Return Nothing
                End Try

            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' A picklist attribute that exists but is not bound counts as having no dropdown.
    ''' </summary>
    Public ReadOnly Property HasDropdown() As Boolean
        Get
            If DropdownAttribute IsNot Nothing AndAlso DropdownAttribute.IsBound Then
                Return True
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Without Field, blanks are reported as not allowed.
    ''' </summary>
    Public ReadOnly Property AllowBlank() As Boolean
        Get
            If Me.Field IsNot Nothing Then
                Return Me.Field.AllowEmpty
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property IsTracked() As Boolean
        Get
            If Me.Field IsNot Nothing Then
                Return Field.IsTracked
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' The getter reads StringSizeAttribute from the inner descriptor of an ACT-type descriptor,
    ''' otherwise from FieldDescriptor itself, and gives 0 when there is none; the second path needs
    ''' FieldDescriptor set. The setter instead stores a LengthAttribute on Field, so Field must be
    ''' set.
    ''' </summary>
    Public Property MaxLength() As Integer
        Get
            If FieldDescriptor IsNot Nothing AndAlso FieldDescriptor.GetType.IsAssignableFrom(GetType(ACTFieldDescriptor)) Then
                Dim lAttr As System.Attribute = DirectCast(DirectCast(Me.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, MemberDescriptor).Attributes(GetType(StringSizeAttribute))

                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, StringSizeAttribute).Size
                End If

                Return 0
            Else
                Dim lAttr As System.Attribute = Me.FieldDescriptor.Attributes(GetType(StringSizeAttribute))

                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, StringSizeAttribute).Size
                End If

                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            Field.Attributes(FieldProperty.Length) = New LengthAttribute(Value)

        End Set
    End Property

    ''' <summary>
    ''' Uses the same two-path lookup as MaxLength, here for DefaultFieldValueAttribute, and gives
    ''' an empty string when the attribute is absent.
    ''' </summary>
    Public ReadOnly Property DefaultValue() As String
        Get
            If FieldDescriptor IsNot Nothing AndAlso FieldDescriptor.GetType.IsAssignableFrom(GetType(ACTFieldDescriptor)) Then
                Dim lAttr As System.Attribute = DirectCast(DirectCast(Me.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, MemberDescriptor).Attributes(GetType(DefaultFieldValueAttribute))

                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, DefaultFieldValueAttribute).DefaultValue
                End If

                Return ""
            Else
                Dim lAttr As System.Attribute = Me.FieldDescriptor.Attributes(GetType(DefaultFieldValueAttribute))

                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, DefaultFieldValueAttribute).DefaultValue
                End If

                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Left value of DecimalPrecisionAttribute, or 0 when absent, found through the same two-path
    ''' lookup as MaxLength.
    ''' </summary>
    Public ReadOnly Property PrecisionLeft() As Integer
        Get

            If Me.FieldDescriptor IsNot Nothing AndAlso Me.FieldDescriptor.GetType.IsAssignableFrom(GetType(ACTFieldDescriptor)) Then
                Dim lAttr As System.Attribute = DirectCast(DirectCast(Me.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, MemberDescriptor).Attributes(GetType(DecimalPrecisionAttribute))
                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, DecimalPrecisionAttribute).Left
                End If

                Return 0
            Else
                Dim lAttr As System.Attribute = Me.FieldDescriptor.Attributes(GetType(DecimalPrecisionAttribute))
                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, DecimalPrecisionAttribute).Left
                End If

                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Right value of DecimalPrecisionAttribute, or 0 when absent, found the same way as
    ''' PrecisionLeft.
    ''' </summary>
    Public ReadOnly Property PrecisionRight() As Integer
        Get
            If Me.FieldDescriptor IsNot Nothing AndAlso Me.FieldDescriptor.GetType.IsAssignableFrom(GetType(ACTFieldDescriptor)) Then
                Dim lAttr As System.Attribute = DirectCast(DirectCast(Me.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, MemberDescriptor).Attributes(GetType(DecimalPrecisionAttribute))
                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, DecimalPrecisionAttribute).Right
                End If

                Return 0
            Else
                Dim lAttr As System.Attribute = Me.FieldDescriptor.Attributes(GetType(DecimalPrecisionAttribute))
                If Not lAttr Is Nothing Then
                    Return DirectCast(lAttr, DecimalPrecisionAttribute).Right
                End If

                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Delegates to the CTM of the Entity's metadata manager, so Entity must be set even for a
    ''' custom-table field; SaveChanges is passed through as given.
    ''' </summary>
    Public Sub SetDropdown(ByVal PickList As String, ByVal isLimitToList As Boolean, ByVal isMultiSelect As Boolean, ByVal isTypeAhead As Boolean, ByVal ShowDescription As Boolean, ByVal SaveChanges As Boolean)
        Entity.ATM.MetadataManager.CTM.AssignPicklist(Field, PickList, isLimitToList, isMultiSelect, isTypeAhead, ShowDescription, SaveChanges)
    End Sub

    ''' <summary>
    ''' Also goes through Entity, so Entity must be set; the value is applied to the Field metadata
    ''' descriptor.
    ''' </summary>
    Public Sub SetDefaultValue(ByVal DefaultValue As String, ByVal SaveChanges As Boolean)
        Entity.ATM.MetadataManager.CTM.SetDefaultValue(Field, DefaultValue, SaveChanges)
    End Sub

    ''' <summary>
    ''' Writes one Field element, and nothing at all for related-entity or ID fields. Boolean and
    ''' Integer values pass through implicit string conversion. An exception inside the body is
    ''' logged and the element is still closed, so the output may lack the remaining attributes.
    ''' </summary>
    Friend Sub Serialize(ByRef xw As XmlWriter)
        If IsRelatedEntityField Then Return
        If Me.FieldDescriptor.GetType Is GetType(IDFieldDescriptor) Then Return

        xw.WriteStartElement("Field")
        Try
            If Me.CustomTable IsNot Nothing Then
                xw.WriteAttributeString("Table", Me.CustomTable.Name)
            Else
                ' Without a CustomTable, the descriptor must be a DBFieldDescriptor to supply the
                ' table name.
                xw.WriteAttributeString("Table", DirectCast(Me.FieldDescriptor, DBFieldDescriptor).TableName)
            End If

            xw.WriteAttributeString("Name", Me.FieldAlias)
            xw.WriteAttributeString("Alias", Me.FieldAlias)
            xw.WriteAttributeString("DisplayName", Me.FieldDescriptor.DisplayName)
            xw.WriteAttributeString("SQLFieldName", Me.FieldDescriptor.Name)
            If Field IsNot Nothing Then
                xw.WriteAttributeString("IsCustom", Field.IsCustom)
                xw.WriteAttributeString("AllowBlank", Field.AllowEmpty)
            Else
                ' When there is no Field metadata, "CUST_" anywhere in the column name marks the
                ' field as custom.
                If Me.FieldDescriptor.Name.Contains("CUST_") Then
                    xw.WriteAttributeString("IsCustom", True)
                Else
                    xw.WriteAttributeString("IsCustom", False)
                End If
            End If
            xw.WriteAttributeString("ACTFieldType", Me.ACTFieldType)
            xw.WriteAttributeString("MaxLength", Me.MaxLength)
            xw.WriteAttributeString("DefaultValue", Me.DefaultValue)
            xw.WriteAttributeString("IsTracked", Me.IsTracked)
            xw.WriteAttributeString("PrecisionLeft", Me.PrecisionLeft)
            xw.WriteAttributeString("PrecisionRight", Me.PrecisionRight)

            ' Dropdown settings and items are written only for a bound picklist that the framework
            ' can still find by its ID.
            If Me.DropdownAttribute IsNot Nothing AndAlso Me.DropdownAttribute.IsBound Then
                Dim lPicklist As PickList = Me.ActApp.PickLists.GetPickList(Me.DropdownAttribute.PickListID)

                If lPicklist IsNot Nothing Then
                    xw.WriteAttributeString("Dropdown", True)
                    xw.WriteAttributeString("PicklistName", lPicklist.Name)
                    xw.WriteAttributeString("IsLimitToList", Me.DropdownAttribute.IsLimitToList)
                    xw.WriteAttributeString("IsMultiSelect", Me.DropdownAttribute.IsMultiSelect)
                    xw.WriteAttributeString("IsTypeAhead", Me.DropdownAttribute.IsTypeAhead)
                    xw.WriteAttributeString("ShowDescription", Me.DropdownAttribute.ShowDescription)

                    ' Items nest in a PicklistItems element, each writing the item's Value as Name
                    ' along with its Description.
                    xw.WriteStartElement("PicklistItems")

                    For Each lItem As PickListItem In Me.ActApp.PickLists.GetPickList(Me.DropdownAttribute.PickListID).Items
                        xw.WriteStartElement("PicklistItem")
                        xw.WriteAttributeString("Name", lItem.Value)
                        xw.WriteAttributeString("Description", lItem.Description)
                        xw.WriteEndElement()
                    Next
                    xw.WriteEndElement() '</PicklistItems>

                End If
            End If

            ' The script writes its own element inside Field, before the closing tag.
            If Script IsNot Nothing Then
                Script.Serialize(xw)
            End If

        Catch ex As Exception
            Log.WriteToLog("There was an error saving a field.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try

        ' Kept outside the Try so the element is closed even after a logged error.
        xw.WriteEndElement() '</Field>

    End Sub

    ''' <summary>
    ''' Acts only when the reader is on a Field element that has content. It reads node by node up
    ''' to the closing Field tag and builds a Script for each Script child; other elements are
    ''' passed over.
    ''' </summary>
    Friend Sub Deserialize(ByVal reader As XmlReader)

        If reader.LocalName = "Field" Then
            If Not reader.IsEmptyElement Then
                Do
                    reader.Read()
                    If reader.NodeType = XmlNodeType.Element Then
                        Select Case reader.LocalName
                            Case "Script"
                                ' The reader constructor sets only CustomTable, so the table stands in
                                ' for Entity when Entity is not set.
                                Dim lOwner As ACTEntity = Me.Entity
                                If lOwner Is Nothing Then lOwner = Me.CustomTable
                                ' The script is built on the owner's metadata manager, linked back
                                ' to this field and registered with that manager's ScriptManager,
                                ' so the field needs an Entity or a CustomTable at this point.
                                Dim lScript As New WelvoVia.Designer.Scripting.Script(lOwner.ATM.MetadataManager)

                                lScript.Deserialize(reader)

                                lScript.Field = Me

                                lOwner.ATM.MetadataManager.ScriptManager.AddScript(lScript)

                        End Select
                    End If
                Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "Field"

            End If
        End If

    End Sub

    ''' <summary>
    ''' Falls back to the base ToString when no descriptor is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        If FieldDescriptor IsNot Nothing Then
            Return FieldDescriptor.DisplayName
        Else
            Return MyBase.ToString
        End If
    End Function

    ''' <summary>
    ''' Always False, so a property grid offers no reset for these fields.
    ''' </summary>
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reported as MutableEntity for every field, whatever its owner.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    ''' <summary>
    ''' FieldDescriptor takes priority; Field's flag applies only when there is no descriptor.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                Return Me.FieldDescriptor.IsReadOnly
            Else
                If Me.Field IsNot Nothing Then
                    Return Me.Field.IsReadOnly
                End If

                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Defaults to String when there is no descriptor.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            If FieldDescriptor IsNot Nothing Then
                Return FieldDescriptor.PropertyType
            Else
                Return GetType(String)
            End If
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)
        FieldDescriptor.ResetValue(component)
    End Sub

    ''' <summary>
    ''' Nothing is passed straight through; any other value is converted to match ACTFieldType
    ''' first. Example: "12.5" on a Number field goes through CInt and becomes 12, because VB rounds
    ''' halves to even. Date text that does not parse leaves the record unchanged without an error.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        If value Is Nothing Then
            FieldDescriptor.SetValue(component, value)
        Else
            Select Case ACTFieldType
                Case MetaDataManager.FieldDataTypes.Decimal, MetaDataManager.FieldDataTypes.Currency
                    FieldDescriptor.SetValue(component, CDec(value))

                Case MetaDataManager.FieldDataTypes.Date, MetaDataManager.FieldDataTypes.DateTime, MetaDataManager.FieldDataTypes.Time
                    Dim dte As Date
                    If Date.TryParse(value, dte) Then FieldDescriptor.SetValue(component, dte)

                Case MetaDataManager.FieldDataTypes.Number
                    FieldDescriptor.SetValue(component, CInt(value))

                Case MetaDataManager.FieldDataTypes.YesNo
                    FieldDescriptor.SetValue(component, CBool(value))

                Case Else
                    FieldDescriptor.SetValue(component, CStr(value))

            End Select
        End If

        Try
            ' The cache keeps the value as it was given, before conversion, and a failed
            ' late-bound ID read is ignored.
            UpdateCachedValue(component.id, value)
        Catch
        End Try

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return FieldDescriptor.ShouldSerializeValue(component)
    End Function

#End Region


End Class
