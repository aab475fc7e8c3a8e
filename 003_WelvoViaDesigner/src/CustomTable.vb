' Wraps one custom table of the ACT! framework for the designer. Its descriptor and manager are
' looked up by table name on every access, and the in-memory Field list is built from the
' framework schema. It exposes row queries, row deletion, and field creation and deletion. Menu
' entries and parent-entity detail tabs are switched on and off through properties that call
' UIHelper and add or update Relationship objects held by the metadata manager. Availability
' depends on activation, the LockInfo licence checks and a manual disabled flag. Table settings,
' lock details, picture, fields and screens are written to and read back from a Table XML element.
#Region " Imports "
Imports System.Xml
Imports System.Text
Imports System.Reflection
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports System.Collections.Generic
Imports Act.UI.Core.Dialogs
Imports Act.Framework
Imports Act.Framework.Attributes
Imports Act.Framework.MutableEntities
Imports Act.Framework.CustomEntities
Imports Act.Framework.Database
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.Opportunities
Imports Act.Data
Imports Act.Data.ActDb
Imports Act.UI
Imports RelationshipResolution = Act.Framework.Database.RelationshipResolution
Imports WelvoVia.Designer.Layout
Imports WelvoVia.Designer.Store

#End Region

Public Class CustomTable
  Inherits ACTEntity
  Implements ILockableItem

#Region " Private Members "

  ''' <summary>
  ''' Key used for every lookup: descriptor, manager, menu item paths, relationship matching and
  ''' relationship names.
  ''' </summary>
  Private _Name As String
  Private _CustomTableManager As CustomTableManager
  Private _Descriptor As CustomEntityDescriptor
  Private _Manager As CustomEntityManager(Of CustomSubEntity)
  ''' <summary>
  ''' Backing values for the menu toggles. They change only when the table is not disabled, at the
  ''' moment the matching menu item is added or removed.
  ''' </summary>
  Private _ShowInLookupMenu As Boolean
  Private _ShowListView As Boolean
  Private _GridColumns As List(Of GridColumn)
  Private _GridGroups As List(Of GridColumn)
  Private _FilterFields As List(Of Field)
  ''' <summary>
  ''' Set only by callers through FilterFieldsUpdated; nothing in this class reads or resets it.
  ''' </summary>
  Private _FilterFieldsUpdated As Boolean = False
  Private _GridFilter As String
  Private _Image As Image

  ''' <summary>
  ''' Manual disabled flag, as opposed to the computed IsDisabled result. Serialize persists this
  ''' raw value.
  ''' </summary>
  Private _IsDisabled As Boolean
  ''' <summary>
  ''' Raw lock flag. The IsLocked property can report False even when this is True, if LockInfo
  ''' marks the item as manually unlocked.
  ''' </summary>
  Private _IsLocked As Boolean
  Private _LockInfo As LockInfo
  ''' <summary>
  ''' Cache filled by SetPermissions. The Permissions getter recomputes it on every read, so it
  ''' never outlives a change of lock or disabled state.
  ''' </summary>
  Private _Permissions As MetaDataManager.EntityPermissions

#End Region

#Region " Constructors "

  ''' <summary>
  ''' Loads a table from an XML reader positioned on its Table element. Unlike the name-based
  ''' constructor, it does not build the field list itself; Deserialize only rebuilds related fields
  ''' before reading attributes.
  ''' </summary>
  Public Sub New(ByVal CustomTableManager As CustomTableManager, ByVal reader As XmlReader)
    MyBase.New(CustomTableManager, MetaDataManager.EntityTypes.CustomEntity)
    Me._CustomTableManager = CustomTableManager
    _Name = reader("Name")
    Me.Deserialize(reader)
  End Sub

  ''' <summary>
  ''' Creates a table by name and builds its field list straight away. False skips the framework
  ''' schema refresh, so the list reflects the schema as currently loaded.
  ''' </summary>
  Public Sub New(ByVal CustomTableManager As CustomTableManager, ByVal Name As String)
    MyBase.New(CustomTableManager, MetaDataManager.EntityTypes.CustomEntity)
    Me._CustomTableManager = CustomTableManager
    _Name = Name

    RefreshFieldsLists(False)
  End Sub

#End Region

#Region " Properties "

  Public ReadOnly Property Name() As String
    Get
      Return _Name
    End Get
  End Property

  ''' <summary>
  ''' Falls back to an empty string when the framework has no descriptor for Name. Screens and
  ''' EntityName both depend on this value.
  ''' </summary>
  Public Overrides ReadOnly Property DisplayName() As String
    Get
      If Not Descriptor Is Nothing Then
        Return Descriptor.DisplayName
      Else
        Return ""
      End If
    End Get
  End Property

  ''' <summary>
  ''' Gives the reason text in the same order of checks as IsDisabled: activation first, then the
  ''' LockInfo licence checks, then the manual flag. The manual-disable message appears only when
  ''' there is no LockInfo. When LockInfo passes every licence check, this returns an empty string
  ''' whatever _IsDisabled holds.
  ''' </summary>
  Public ReadOnly Property DisabledReason() As String Implements ILockableItem.DisabledReason
    Get
      If Not Me.CustomTableManager.MetadataManager.IsActivated Then
        Return "Designer is not activated."
      End If

      If Not Me.LockInfo Is Nothing Then
        ' The item counts as usable only if its SKU is purchased, the current user is on that
        ' SKU's per-user licence list, and the purchase is compatible with the running
        ' ACT!/Designer version.
        Dim sp As New SolutionPlaceHelper(Me.CustomTableManager.MetadataManager)
        If sp.IsSKUPurchased(Me.LockInfo.ProductSKU) AndAlso sp.IsUserInPerUserLicenseList(Me.LockInfo.ProductSKU) Then
          Dim p As Purchase = sp.GetPurchase(Me.LockInfo.ProductSKU)
          If sp.IsCompatibleACTDesignerVersion(p) Then
            Return ""
          Else
            Return "The ACT! or Designer version is not compatible with this item."
          End If
        Else
          Return "You have not purchased this item"
        End If
      ElseIf Me._IsDisabled Then
        Return "This item has been manually disabled."
      End If
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' The computed disabled state. It is True when the designer is not activated or when a LockInfo
  ''' fails any licence check; otherwise it is the manual flag.
  ''' </summary>
  Public Property IsDisabled() As Boolean Implements ILockableItem.IsDisabled
    Get
      If Not Me.CustomTableManager.MetadataManager.IsActivated Then
        Return True    'Can't use it until they're activated! 
      End If

      If Not Me.LockInfo Is Nothing Then
        Dim sp As New SolutionPlaceHelper(Me.CustomTableManager.MetadataManager)
        If sp.IsSKUPurchased(Me.LockInfo.ProductSKU) AndAlso sp.IsUserInPerUserLicenseList(Me.LockInfo.ProductSKU) Then
          Dim p As Purchase = sp.GetPurchase(Me.LockInfo.ProductSKU)
          If sp.IsCompatibleACTDesignerVersion(p) Then
            Return Me._IsDisabled
          Else
            Return True
          End If
        Else
          Return True
        End If
      End If
      Return Me._IsDisabled
    End Get
    Set(ByVal value As Boolean)
      ' The menu and tab toggles must be cleared before _IsDisabled is stored. Each Show* setter
      ' does nothing once IsDisabled is True, so doing this in the other order would leave the
      ' menus and tabs in place.
      If value Then
        'Uncheck everything
        ShowInLookupMenu = False
        ShowListView = False
        ShowContactTab = False
        ShowCompanyTab = False
        ShowGroupTab = False
        ShowOpportunityTab = False
      End If
      Me._IsDisabled = value
    End Set
  End Property

  ''' <summary>
  ''' The manual unlock in LockInfo overrides the stored lock flag for readers of this property. Its
  ''' setter always writes the raw flag.
  ''' </summary>
  Friend Property IsLocked() As Boolean Implements ILockableItem.IsLocked
    Get
      If Not Me.LockInfo Is Nothing Then
        If Me.LockInfo.IsManuallyUnlocked Then
          Return False
        End If
      End If

      Return Me._IsLocked
    End Get
    Set(ByVal value As Boolean)
      Me._IsLocked = value
    End Set
  End Property

  ''' <summary>
  ''' Lets a caller choose the raw stored lock flag (True) or the effective value that honours a
  ''' manual unlock (False). Both are returned boxed as Object.
  ''' </summary>
  Public ReadOnly Property IsLocked(ByVal ShowRealValue As Boolean) As Object
    Get
      If ShowRealValue Then
        Return Me._IsLocked
      Else
        Return Me.IsLocked
      End If
    End Get
  End Property

  Public Property LockInfo() As LockInfo Implements ILockableItem.LockInfo
    Get
      Return Me._LockInfo
    End Get
    Set(ByVal value As LockInfo)
      Me._LockInfo = value
    End Set
  End Property

  ''' <summary>
  ''' The state is evaluated in priority order: disabled, then locked, then full access. For
  ''' example, a table that is both disabled and locked gets only DeleteTable.
  ''' </summary>
  Private Sub SetPermissions()
    If Me.IsDisabled Then
      Me._Permissions = MetaDataManager.EntityPermissions.DeleteTable
    ElseIf Me.IsLocked Then
      Me._Permissions = _
        CType(MetaDataManager.EntityPermissions.ModifyField Or _
              MetaDataManager.EntityPermissions.ModifyTable Or _
              MetaDataManager.EntityPermissions.DeleteField Or _
              MetaDataManager.EntityPermissions.Data_FieldsAdd Or _
              MetaDataManager.EntityPermissions.Data_FieldsDelete Or _
              MetaDataManager.EntityPermissions.Data_FieldsModify Or _
              MetaDataManager.EntityPermissions.Data_FieldsDefine Or _
              MetaDataManager.EntityPermissions.Data_NavBar _
        , MetaDataManager.EntityPermissions)
    Else
      Me._Permissions = MetaDataManager.EntityPermissions.Full
    End If
  End Sub

  Private ReadOnly Property Permissions() As MetaDataManager.EntityPermissions
    Get
      SetPermissions()
      Return Me._Permissions
    End Get
  End Property

  ''' <summary>
  ''' Grants everything when the current permission set contains all the bits of Full. Otherwise it
  ''' grants only when every bit of the requested Permission is in the set. Because Permissions is
  ''' recomputed on each access, the answer follows the current disabled and lock state.
  ''' </summary>
  Public Function CanI(ByVal Permission As MetaDataManager.EntityPermissions) As Boolean
    If ((Me.Permissions And MetaDataManager.EntityPermissions.Full) <> MetaDataManager.EntityPermissions.Full AndAlso (Me.Permissions And Permission) <> Permission) Then
      Return False
    End If

    Return True
  End Function

  Public Property Image() As Image
    Get
      Return Me._Image
    End Get
    Set(ByVal Value As Image)
      _Image = Value
    End Set
  End Property

  Public Overrides ReadOnly Property EntityName() As String
    Get
      Return DisplayName
    End Get
  End Property

  ''' <summary>
  ''' GridGroups, GridColumns and FilterFields create an empty list on first read, so callers never
  ''' see Nothing unless they assign it themselves.
  ''' </summary>
  Public Property GridGroups() As List(Of GridColumn)
    Get
      If _GridGroups Is Nothing Then
        _GridGroups = New List(Of GridColumn)
      End If
      Return _GridGroups
    End Get
    Set(ByVal value As List(Of GridColumn))
      _GridGroups = value
    End Set
  End Property

  Public Property GridColumns() As List(Of GridColumn)
    Get
      If _GridColumns Is Nothing Then
        _GridColumns = New List(Of GridColumn)
      End If
      Return _GridColumns
    End Get
    Set(ByVal value As List(Of GridColumn))
      _GridColumns = value
    End Set
  End Property

  Public Property FilterFields() As List(Of Field)
    Get
      If _FilterFields Is Nothing Then
        _FilterFields = New List(Of Field)
      End If
      Return _FilterFields
    End Get
    Set(ByVal value As List(Of Field))
      _FilterFields = value
    End Set
  End Property

  Public Property FilterFieldsUpdated() As Boolean
    Get
      Return _FilterFieldsUpdated
    End Get
    Set(ByVal value As Boolean)
      _FilterFieldsUpdated = value
    End Set
  End Property

  Public Property GridFilter() As String
    Get
      Return Me._GridFilter
    End Get
    Set(ByVal Value As String)
      _GridFilter = Value
    End Set
  End Property

#Region " Used by new Provider "

  ''' <summary>
  ''' Row lookup by ID string. New Guid throws a FormatException for text that is not a GUID. The
  ''' first entity returned by the manager for that ID is handed back.
  ''' </summary>
  Default Public Overrides ReadOnly Property Item(ByVal sID As String) As Object
    Get
      Dim ID As New Guid(sID)
      Return Me.Manager.GetCustomEntitiesByID(Nothing, ID)(0)
    End Get
  End Property

#End Region

#End Region

#Region " Menu Management "

#Region " List in Lookup Menu "

  ''' <summary>
  ''' Reading this gives the stored flag only. Writing it also adds or removes the "Lookup/" + Name
  ''' menu item, but only while the table is not disabled; otherwise the write is ignored.
  ''' </summary>
  Public Property ShowInLookupMenu() As Boolean
    Get
      Return _ShowInLookupMenu
    End Get
    Set(ByVal Value As Boolean)
      If Not IsDisabled Then 'Turn off if it is disabled....
        _ShowInLookupMenu = Value
        Dim helper As New UIHelper(Me.CustomTableManager.MetadataManager)
        If Value Then
          helper.AddMenuItem("Lookup/" + Name, DisplayName, AddressOf helper.mnuCSELookup, "Opport&unities")
        Else
          helper.RemoveMenuItem("Lookup/" + Name)
        End If
      End If
    End Set
  End Property

#End Region

#Region " List View in Views Menu "

  ''' <summary>
  ''' Same pattern as ShowInLookupMenu, using the "View/" + Name menu item, captioned with
  ''' DisplayName followed by " List".
  ''' </summary>
  Public Property ShowListView() As Boolean
    Get
      Return _ShowListView
    End Get
    Set(ByVal Value As Boolean)
      If Not IsDisabled Then
        _ShowListView = Value
        Dim helper As New UIHelper(Me.CustomTableManager.MetadataManager)
        If Value Then
          helper.AddMenuItem("View/" + Name, DisplayName + " List", AddressOf helper.mnuCSEList, "Mini-c&alendar")
        Else
          helper.RemoveMenuItem("View/" + Name)
        End If
      End If
    End Set
  End Property

#End Region

#End Region

#Region " Detail Screens/Tabs Management "

  ''' <summary>
  ''' ParentEntity is a flag set, so more than one AllowedLinkTo* can be True at once. Descriptor is
  ''' checked first because ParentEntity reads Descriptor without a null check.
  ''' </summary>
  Public ReadOnly Property AllowedLinkToContact() As Boolean
    Get
      If Not Descriptor Is Nothing Then
        If (Me.ParentEntity And ParentEntity.Contact) = ParentEntity.Contact Then
          Return True
        End If
      End If
      Return False
    End Get
  End Property

  Public ReadOnly Property AllowedLinkToCompany() As Boolean
    Get
      If Not Descriptor Is Nothing Then
        If (Me.ParentEntity And ParentEntity.Company) = ParentEntity.Company Then
          Return True
        End If
      End If
      Return False
    End Get
  End Property

  Public ReadOnly Property AllowedLinkToGroup() As Boolean
    Get
      If Not Descriptor Is Nothing Then
        If (Me.ParentEntity And ParentEntity.Group) = ParentEntity.Group Then
          Return True
        End If
      End If
      Return False
    End Get
  End Property

  Public ReadOnly Property AllowedLinkToOpportunity() As Boolean
    Get
      If Not Descriptor Is Nothing Then
        If (Me.ParentEntity And ParentEntity.Opportunity) = ParentEntity.Opportunity Then
          Return True
        End If
      End If
      Return False
    End Get
  End Property

#Region " Contact "

  ''' <summary>
  ''' The getter matches the parent name case-sensitively and the child name case-insensitively, and
  ''' returns True if any matching relationship shows its tab. The setter instead matches on a
  ''' lowercase parent name plus no child field, which is the form used by the main-entity
  ''' relationships this class creates.
  ''' </summary>
  Public Property ShowContactTab() As Boolean
    Get
      If IsDisabled Then
        Return False
      End If
      Dim r As Relationship
      For Each r In Relationships
        If r.ParentTableName = "Contact" AndAlso r.ChildTableName.ToUpper = Name.ToUpper Then
          If r.ShowLayoutTab Then
            Return True
          End If
        End If
      Next
      Return False
    End Get
    Set(ByVal Value As Boolean)
      If Not IsDisabled Then
        If AllowedLinkToContact Then
          ' A screen is made first when none exists, because a newly created relationship takes
          ' its screen name from Screens(0).
          If Me.Screens.Count = 0 Then
            Dim s As Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(Name)
            s.Table = Me
          End If

          Dim r As Relationship
          Dim found As Boolean = False
          ' Relationships builds a fresh list on each read, so moving relationships within the
          ' metadata manager during this loop does not disturb the iteration. Every match is
          ' updated, not just the first.
          For Each r In Relationships
            If LCase(r.ParentTableName) = "contact" AndAlso r.ChildTableField Is Nothing Then
              r.ShowLayoutTab = Value
              ATM.MetadataManager.MoveRelationshipToEnd(r)
              found = True
            End If
          Next

          ' With no existing parent link, this creates one named "Contact - " + Name that is keyed
          ' on the contact last-name field and shown on this table's first screen.
          If Not found Then
            'Create new tab
            Dim rel As New Relationship(Me.CustomTableManager.MetadataManager, _
                "Contact - " + Name, _
                "Contact", _
                Name, _
                ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptor("TBL_CONTACT.LASTNAME"), _
                Me.Screens(0).Name)
            rel.ShowLayoutTab = Value
            ATM.MetadataManager.AddRelationship(rel)
          End If
        End If
      End If
    End Set
  End Property

#End Region

#Region " Company "

  ''' <summary>
  ''' Company counterpart of ShowContactTab, keyed on TBL_COMPANY.NAME and guarded by
  ''' AllowedLinkToCompany.
  ''' </summary>
  Public Property ShowCompanyTab() As Boolean
    Get
      If IsDisabled Then
        Return False
      End If
      Dim r As Relationship
      For Each r In Relationships
        If r.ParentTableName = "Company" AndAlso r.ChildTableName.ToUpper = Name.ToUpper Then
          If r.ShowLayoutTab Then
            Return True
          End If
        End If
      Next
      Return False
    End Get
    Set(ByVal Value As Boolean)
      If Not IsDisabled Then
        If AllowedLinkToCompany Then
          If Me.Screens.Count = 0 Then
            Dim s As Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(Name)
            s.Table = Me
          End If

          Dim r As Relationship
          Dim found As Boolean = False
          For Each r In Relationships
            If LCase(r.ParentTableName) = "company" AndAlso r.ChildTableField Is Nothing Then
              r.ShowLayoutTab = Value
              ATM.MetadataManager.MoveRelationshipToEnd(r)
              found = True
            End If
          Next

          If Not found Then
            'Create new tab
            Dim rel As New Relationship( _
                Me.CustomTableManager.MetadataManager, _
                "Company - " + Name, _
                "Company", _
                Name, _
                ATM(MetaDataManager.EntityTypes.Company).FieldDescriptor("TBL_COMPANY.NAME"), _
                Me.Screens(0).Name)
            rel.ShowLayoutTab = Value
            ATM.MetadataManager.AddRelationship(rel)
          End If
        End If
      End If
    End Set
  End Property

#End Region

#Region " Group "

  ''' <summary>
  ''' Group counterpart of ShowContactTab, keyed on TBL_GROUP.NAME and guarded by
  ''' AllowedLinkToGroup.
  ''' </summary>
  Public Property ShowGroupTab() As Boolean
    Get
      If IsDisabled Then
        Return False
      End If
      Dim r As Relationship
      For Each r In Relationships
        If r.ParentTableName = "Group" AndAlso r.ChildTableName.ToUpper = Name.ToUpper Then
          If r.ShowLayoutTab Then
            Return True
          End If
        End If
      Next
      Return False
    End Get
    Set(ByVal Value As Boolean)
      If Not IsDisabled Then
        If AllowedLinkToGroup Then
          If Me.Screens.Count = 0 Then
            Dim s As Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(Name)
            s.Table = Me
          End If

          Dim r As Relationship
          Dim found As Boolean = False
          For Each r In Relationships
            If LCase(r.ParentTableName) = "group" AndAlso r.ChildTableField Is Nothing Then
              r.ShowLayoutTab = Value
              ATM.MetadataManager.MoveRelationshipToEnd(r)
              found = True
            End If
          Next

          If Not found Then
            'Create new tab
            Dim rel As New Relationship(Me.CustomTableManager.MetadataManager, _
                "Group - " + Name, _
                "Group", _
                Name, _
                ATM(MetaDataManager.EntityTypes.Group).FieldDescriptor("TBL_GROUP.NAME"), _
                Me.Screens(0).Name)
            rel.ShowLayoutTab = Value
            ATM.MetadataManager.AddRelationship(rel)
          End If
        End If
      End If
    End Set
  End Property

#End Region

#Region " Opportunity "

  ''' <summary>
  ''' Opportunity counterpart of ShowContactTab, keyed on TBL_OPPORTUNITY.NAME and guarded by
  ''' AllowedLinkToOpportunity.
  ''' </summary>
  Public Property ShowOpportunityTab() As Boolean
    Get
      If IsDisabled Then
        Return False
      End If
      Dim r As Relationship
      For Each r In Relationships
        If r.ParentTableName = "Opportunity" AndAlso r.ChildTableName.ToUpper = Name.ToUpper Then
          If r.ShowLayoutTab Then
            Return True
          End If
        End If
      Next
      Return False
    End Get
    Set(ByVal Value As Boolean)
      If Not IsDisabled Then
        If AllowedLinkToOpportunity Then
          If Me.Screens.Count = 0 Then
            Dim s As Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(Name)
            s.Table = Me
          End If

          Dim r As Relationship
          Dim found As Boolean = False
          For Each r In Relationships
            If LCase(r.ParentTableName) = "opportunity" AndAlso r.ChildTableField Is Nothing Then
              r.ShowLayoutTab = Value
              ATM.MetadataManager.MoveRelationshipToEnd(r)
              found = True
            End If
          Next

          If Not found Then
            'Create new tab
            Dim rel As New Relationship( _
                Me.CustomTableManager.MetadataManager, _
                "Opportunity - " + Name, _
                "Opportunity", _
                Name, _
                ATM(MetaDataManager.EntityTypes.Opportunity).FieldDescriptor("TBL_OPPORTUNITY.NAME"), _
                Me.Screens(0).Name)
            rel.ShowLayoutTab = Value
            ATM.MetadataManager.AddRelationship(rel)
          End If
        End If
      End If
    End Set
  End Property

#End Region

#End Region

#Region " Table Management "

  ''' <summary>
  ''' This throws when the framework has no descriptor for Name, so callers go through the
  ''' AllowedLinkTo* checks instead.
  ''' </summary>
  Public ReadOnly Property ParentEntity() As ParentEntity
    Get
      Return Descriptor.ParentEntity
    End Get
  End Property

  Private ReadOnly Property CustomTableManager() As CustomTableManager
    Get
      Return _CustomTableManager
    End Get
  End Property

  Private ReadOnly Property Descriptor() As CustomEntityDescriptor
    Get
      'descriptor can go stale - always get latest from manager
      Return CustomTableManager.GetCustomEntityDescriptor(Name)
    End Get
  End Property

  ''' <summary>
  ''' Resolved again from the current descriptor on each access, and cast to the sub-entity manager
  ''' type that provides the parent-scoped GetCustomSubEntities queries used by GetRows.
  ''' </summary>
  Public ReadOnly Property Manager() As CustomSubEntityManager(Of CustomSubEntity)
    Get
      Return CType(CustomTableManager.GetCustomEntityManager(Descriptor), CustomSubEntityManager(Of CustomSubEntity))
    End Get
  End Property


  ''' <summary>
  ''' A SchemaLoadException always yields Nothing. Only one whose message contains "Timeout Expired"
  ''' also shows a message box and writes a log entry. Any other exception type reaches the caller.
  ''' </summary>
  Public Function GetFields() As FieldDescriptorCollection
    Dim fdc As FieldDescriptorCollection
    Try
      fdc = ATM.MetadataManager.ActFwk.Fields.GetFields(Descriptor)
    Catch e As Act.Framework.MetaData.SchemaLoadException
      If (e.Message.Contains("Timeout Expired")) Then
        MsgBox("ACT! took too long to perform a query.  This could indicate that your database is not fully optimised or you have insufficient hardware.  Please try again later.", MsgBoxStyle.Information)
        Log.WriteToLog("ACT! took too long to perform a query.  Please try again later.", Log.DiagnosticLevel.ErrorLog, False)
      End If
      Return Nothing
    End Try
    Return fdc
  End Function

  ''' <summary>
  ''' The first descriptor whose Name or Alias equals the argument wins. AddField sets Name to the
  ''' display name, so a display name is also a valid key. Returns Nothing when GetFields fails.
  ''' </summary>
  Public Function GetDatabaseFieldDescriptor(ByVal Name As String) As FieldDescriptor
    Dim fd As FieldDescriptor
    Dim fdc As FieldDescriptorCollection = GetFields()
    If fdc Is Nothing Then Return Nothing
    For Each fd In fdc
      If fd.Name = Name OrElse fd.Alias = Name Then
        Return fd
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Searches the manager's column descriptors rather than the framework field list, matching on
  ''' ColumnName or Alias. The first match is returned.
  ''' </summary>
  Public Function GetComponentModelFieldDescriptor(ByVal Name As String) As Act.Framework.ComponentModel.DBFieldDescriptor
    Dim fd As CustomEntityFieldDescriptor
    For Each fd In Me.Manager.GetCustomEntityFieldDescriptors
      If fd.ColumnName = Name OrElse fd.Alias = Name Then
        Return fd
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Screens belong to this table when their TableDisplayName equals DisplayName. The result is a
  ''' new list on every call, so adding to it does not register a screen; use
  ''' LayoutManager.AddScreen for that.
  ''' </summary>
  Public ReadOnly Property Screens() As List(Of Screen)
    Get
      If Not Me.CustomTableManager.MetadataManager.LayoutManager.GetScreens Is Nothing Then
        Dim screenList As List(Of Screen) = New List(Of Screen)
        Dim r As Screen
        For Each r In Me.CustomTableManager.MetadataManager.LayoutManager.GetScreens
          If r.TableDisplayName = DisplayName Then
            screenList.Add(r)
          End If
        Next
        Return screenList
      Else
        Return New List(Of Screen)
      End If
    End Get
  End Property

  ''' <summary>
  ''' Includes relationships where this table is either the parent or the child, with names compared
  ''' case-insensitively. The copy lets callers reorder or add relationships in the metadata manager
  ''' while iterating.
  ''' </summary>
  Public Overrides ReadOnly Property Relationships() As List(Of Relationship)
    Get
      Dim relationshipList As List(Of Relationship) = New List(Of Relationship)
      Dim r As Relationship
      For Each r In ATM.MetadataManager.Relationships
        If LCase(r.ParentTableName) = LCase(Name) OrElse LCase(r.ChildTableName) = LCase(Name) Then
          relationshipList.Add(r)
        End If
      Next
      Return relationshipList
    End Get
  End Property

#Region " UI "

  ''' <summary>
  ''' Returns Nothing while disabled. Otherwise it returns a new entity from the manager; this
  ''' method does not save it.
  ''' </summary>
  Public Function CreateRow() As CustomSubEntity
    If Me.IsDisabled Then
      Return Nothing
    End If
    Dim cse As CustomSubEntity = Manager.CreateCustomEntity
    Return cse
  End Function

  ''' <summary>
  ''' Does nothing while disabled or when the metadata manager says the user cannot delete.
  ''' </summary>
  Public Sub DeleteRow(ByVal CSE As CustomSubEntity)
    If Me.IsDisabled Then
      Exit Sub
    End If

    If Not Me.CustomTableManager.MetadataManager.UserCanDelete Then
      Exit Sub
    End If

    Dim calcs As List(Of Calculation)

    Try

      calcs = ATM.MetadataManager.GetCalculations(Me)

      ' Calculations run before the delete, while the row still exists. Only calculations whose
      ' relationship has this exact instance as child table are included.
      For Each calc As Calculation In calcs
        If calc.Relationship.ChildTable Is Me Then
          calc.Calculate(CSE, True)
        End If
      Next

      If Not CSE Is Nothing Then
        ' A ProcessorException from the delete itself is logged here and not rethrown. A
        ' PermissionDeniedException raised anywhere in the outer block shows a message box
        ' instead; any other exception is logged.
        Try
          Manager.DeleteCustomEntity(CSE)
        Catch e As ProcessorException
          Call Log.WriteToLog("There was an error deleting the record.", e, Log.DiagnosticLevel.ErrorLog)
        End Try
      End If
    Catch e As PermissionDeniedException
      MsgBox("You do not have permissions to delete this record", MsgBoxStyle.OkCancel, "Not Allowed")
    Catch e As Exception
      Call Log.WriteToLog("Unable to Delete", e, Log.DiagnosticLevel.ErrorLog)
    End Try

  End Sub

#End Region

#End Region

#Region " Field Management "

  ''' <summary>
  ''' Creates the field on this table's current descriptor.
  ''' </summary>
  Public Function AddField(ByVal FieldName As String, ByVal FieldAlias As String, ByVal DisplayName As String, ByVal FieldDataType As FieldDataType, ByVal SaveChanges As Boolean) As FieldDescriptor
    Return AddField(FieldName, FieldAlias, DisplayName, Descriptor, FieldDataType, SaveChanges)
  End Function

  ''' <summary>
  ''' Builds a field descriptor for the given entity descriptor and saves it to the framework only
  ''' when SaveChanges is True. Otherwise the caller gets an unsaved descriptor to save later.
  ''' </summary>
  Public Function AddField(ByVal FieldName As String, ByVal FieldAlias As String, ByVal DisplayName As String, ByVal CustomEntityDescriptor As CustomEntityDescriptor, ByVal FieldDataType As FieldDataType, ByVal SaveChanges As Boolean) As FieldDescriptor
    Try

      '11.0/5.4 - Change imageFields to attachments
      Select Case FieldDataType
        ' Picture fields are created as attachments, so a caller asking for Picture receives an
        ' Attachment-typed descriptor.
        Case MetaDataManager.FieldDataTypes.Picture
          FieldDataType = FieldDataType.Attachment
      End Select


      Dim tfd As New FieldDescriptor(FieldName, FieldAlias, CustomEntityDescriptor, FieldDataType)
      ' Name holds the display name, which is why GetDatabaseFieldDescriptor can match on either
      ' Name or Alias.
      tfd.Name = DisplayName

      If SaveChanges Then
        ATM.MetadataManager.ActFwk.Fields.Save(tfd)
      End If

      Return tfd
    Catch e As ArgumentException
      ' Every ArgumentException returns Nothing. The invalid-characters case shows a message,
      ' any other is logged. Other exceptions reach the caller.
      If e.Message.Contains("invalid characters") Then
        MsgBox("The field name contains invalid characters.  Field not created", MsgBoxStyle.Information)
        Return Nothing
      End If
      Log.WriteToLog("There was an error creating the field", e, Log.DiagnosticLevel.ErrorLog)
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' Ignores a missing Field or one with no framework descriptor. A failed framework delete is
  ''' logged, and the owning table's field list is still reloaded with a schema refresh.
  ''' </summary>
  Public Sub DeleteField(ByVal Field As Field)
    If Field Is Nothing OrElse Field.Field Is Nothing Then
      Exit Sub
    End If

    Try
      ATM.MetadataManager.ActFwk.Fields.Delete(Field.Field)
    Catch e As Exception
      Log.WriteToLog("There was an error deleting the field", e, Log.DiagnosticLevel.ErrorLog)
    End Try

    Field.CustomTable.RefreshFieldsLists()
    Field = Nothing
  End Sub

  ''' <summary>
  ''' Adds one field without rebuilding the whole list. Reloading the schema metadata first lets the
  ''' manager's column descriptors include a column that was just saved. If several columns share
  ''' the name, the last one supplies the ACTFieldDescriptor.
  ''' </summary>
  Public Function AddFieldToList(ByVal fd As FieldDescriptor) As Field
    ATM.MetadataManager.ActFwk.SchemaMetaData.Reload(False)
    Dim f As New Field(Me)
    f.Field = fd

    Dim cfd As CustomEntityFieldDescriptor
    For Each cfd In CType(Me.Manager, CustomEntityManager(Of CustomSubEntity)).GetCustomEntityFieldDescriptors
      If cfd.ColumnName = fd.ColumnName Then
        f.FieldDescriptor = New ACTFieldDescriptor(cfd)
      End If
    Next

    Me.FieldDescriptors.Add(f)

    Return f
  End Function

  Public Sub RefreshFieldsLists()
    Me.RefreshFieldsLists(True) 'default
  End Sub

  ''' <summary>
  ''' Rebuilds FieldDescriptors from scratch in this order: table columns, relationship links,
  ''' screen control rebinding, one pseudo-field for each allowed parent link, and finally the ID
  ''' field. If Manager is Nothing, the list is simply left empty after the reset.
  ''' </summary>
  Public Sub RefreshFieldsLists(ByVal ReloadSchema As Boolean)
    If ReloadSchema Then
      ATM.MetadataManager.ActFwk.Fields.RefreshSchema(False)
    End If

    ResetFieldDescriptorList()

    If Not Manager Is Nothing Then
      Dim cfd As CustomEntityFieldDescriptor
      For Each cfd In Manager.GetCustomEntityFieldDescriptors
        Dim f As New Field(Me)
        f.FieldDescriptor = New ACTFieldDescriptor(cfd)

        ' fill in real fd
        Dim fd As FieldDescriptor
        ' The last matching column wins, and ac stays Nothing when the framework has no column
        ' of that name, or when GetFields returns Nothing after a schema load error.
        Dim fdc As FieldDescriptorCollection = GetFields()
        If fdc IsNot Nothing Then
          For Each fd In fdc
            'matching is now on column name
            If fd.ColumnName = cfd.ColumnName Then
              f.Field = fd
            End If
          Next
        End If

        Me.FieldDescriptors.Add(f)
      Next

      Dim r As Relationship
      ' Relationships whose ChildTableFieldName is "N/A" carry no field link. Each of the others
      ' is tied two ways to the first field whose parent entity (case-insensitive) and display
      ' name both match.
      For Each r In Relationships
        If r.ChildTableFieldName <> "N/A" Then
          'Find matching field and link
          Dim f As Field
          For Each f In FieldDescriptors
            If r.ChildTableName.ToUpper = f.ParentEntityName.ToUpper AndAlso r.ChildTableFieldName = f.DisplayName Then
              r.ChildTableField = f
              f.Relationship = r
              Exit For
            End If
          Next
        End If
      Next

      'For each screen control fix the reference to the datafield
      Dim sc As Screen
      ' The reset replaced every Field object, so screen controls still point at old instances.
      ' They are rebound by display name, and the last matching field wins.
      For Each sc In Me.Screens
        Dim ci As ControlItem
        For Each ci In sc.Controls
          If Not ci.Field Is Nothing Then
            Dim f1 As Field
            For Each f1 In FieldDescriptors
              If ci.Field.DisplayName = f1.DisplayName Then
                ci.Field = f1
              End If
            Next
          End If
        Next
      Next

      ' One pseudo-field per allowed parent link lets layouts show the linked contact, company,
      ' group or opportunity.
      If AllowedLinkToContact Then
        Dim fe As New Field(Me)
        fe.FieldDescriptor = New CustomEntityContactFieldDescriptor("")

        FieldDescriptors.Add(fe)
      End If

      If AllowedLinkToCompany Then
        Dim fe As New Field(Me)
        fe.FieldDescriptor = New CustomEntityCompanyFieldDescriptor("")

        FieldDescriptors.Add(fe)
      End If

      If AllowedLinkToGroup Then
        Dim fe As New Field(Me)
        fe.FieldDescriptor = New CustomEntityGroupFieldDescriptor("")

        FieldDescriptors.Add(fe)
      End If

      If AllowedLinkToOpportunity Then
        Dim fe As New Field(Me)
        fe.FieldDescriptor = New CustomEntityOpportunityFieldDescriptor("")

        FieldDescriptors.Add(fe)
      End If

      ' The ID field is always appended last, whatever parent links are allowed.
      Dim f2 As New Field(Me)
      f2.FieldDescriptor = New IDFieldDescriptor("")
      FieldDescriptors.Add(f2)
    End If
  End Sub

  ''' <summary>
  ''' Replaces every related-entity field with fresh ones built from the parent tables of this
  ''' table's relationships. Any error is logged and may leave the list partly rebuilt.
  ''' </summary>
  Public Sub RefreshRelatedFields()
    'Remove all related fields from the list
    Try
      Dim s As Field
      Dim l As New List(Of Field)

      For Each s In FieldDescriptors
        ' Matching is by type name, not type identity. Removal is done in a second pass because a
        ' list cannot be changed while For Each walks it.
        If Not s.FieldDescriptor Is Nothing AndAlso s.FieldDescriptor.GetType.Name = GetType(RelatedEntityFieldDescriptor).Name Then
          l.Add(s)
        End If
      Next

      For Each s In l
        FieldDescriptors.Remove(s)
      Next

      Dim r As Relationship
      For Each r In Relationships
        ' Relationships where this table is the parent, or where the parent has no field list, are
        ' skipped.
        If Not r.ParentTable Is Nothing AndAlso Not r.ParentTable Is Me AndAlso Not r.ParentTable.FieldDescriptors Is Nothing Then
          Dim f As Field
          For Each f In r.ParentTable.FieldDescriptors
            ' Fields that are already related-entity fields or have a blank display name are not
            ' wrapped again. This keeps links one level deep.
            If Not f.IsRelatedEntityField AndAlso f.DisplayName <> "" Then
              Dim new_f As New Field(f.CustomTable)
              Dim fd As New RelatedEntityFieldDescriptor("", Nothing)
              fd.Relationship = r
              fd.Field = f
              new_f.FieldDescriptor = fd
              FieldDescriptors.Add(new_f)
            End If
          Next
        End If
      Next
    Catch e As Exception
      Log.WriteToLog("Error Refreshing Related Fields", Log.DiagnosticLevel.ErrorLog)
    End Try
  End Sub

#End Region

#Region " GetRows "


  ''' <summary>
  ''' Routes the generic record request to the filtered GetRows overload.
  ''' </summary>
  Public Overrides Function GetRecords(ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal filter() As Act.Framework.IFilterCriteria) As Object
    Return GetRows(Sort, filter)
  End Function


  ''' <summary>
  ''' All GetRows overloads return Nothing while the table is disabled or has no manager. Each turns
  ''' an empty sort array into Nothing before calling the manager, so an empty array and no sort
  ''' behave the same.
  ''' </summary>
  Public ReadOnly Property GetRows(ByVal Sort() As Act.Shared.Collections.SortCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Me.Manager Is Nothing Then
        Return Nothing
      End If

      If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
        Sort = Nothing
      End If
      Return Manager.GetCustomEntities(Sort)
    End Get
  End Property

  Public ReadOnly Property GetRows(ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal ParamArray fc() As IFilterCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Me.Manager Is Nothing Then
        Return Nothing
      End If

      If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
        Sort = Nothing
      End If
      Return Manager.GetCustomEntities(Sort, fc)
    End Get
  End Property

  ''' <summary>
  ''' Scopes the rows to one contact. This overload passes a Nothing contact on to the manager,
  ''' while the filtered contact overload returns Nothing for it.
  ''' </summary>
  Public ReadOnly Property GetRows(ByVal Contact As Contact, ByVal Sort() As Act.Shared.Collections.SortCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Contact, Sort)
      End If
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property GetRows(ByVal Contact As Contact, ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal fc() As IFilterCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing AndAlso Not Contact Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Contact, Sort, fc)
      End If
      Return Nothing
    End Get
  End Property


  Public ReadOnly Property GetRows(ByVal Company As Company, ByVal Sort() As Act.Shared.Collections.SortCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing AndAlso Not Company Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Company, Sort)
      End If
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Unlike the two-argument Company overload, this one does not check Company for Nothing before
  ''' calling the manager. The Group and Opportunity filtered overloads behave the same way.
  ''' </summary>
  Public ReadOnly Property GetRows(ByVal Company As Company, ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal fc() As IFilterCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Company, Sort, fc)
      End If
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property GetRows(ByVal Group As Group, ByVal Sort() As Act.Shared.Collections.SortCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing AndAlso Not Group Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Group, Sort)
      End If
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property GetRows(ByVal Group As Group, ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal fc() As IFilterCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Group, Sort, fc)
      End If
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property GetRows(ByVal Opportunity As Opportunity, ByVal Sort() As Act.Shared.Collections.SortCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing AndAlso Not Opportunity Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Opportunity, Sort)
      End If
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property GetRows(ByVal Opportunity As Opportunity, ByVal Sort() As Act.Shared.Collections.SortCriteria, ByVal fc() As IFilterCriteria) As CustomEntityList(Of CustomSubEntity)
    Get
      If IsDisabled Then
        Return Nothing
      End If

      If Not Me.Manager Is Nothing Then
        If Not Sort Is Nothing AndAlso Sort.Length = 0 Then
          Sort = Nothing
        End If
        Return Manager.GetCustomSubEntities(Opportunity, Sort, fc)
      End If
      Return Nothing
    End Get
  End Property

#End Region

#Region " Serialization "

  ''' <summary>
  ''' Writes one Table element. Each field and screen is wrapped in its own Try, so one failure is
  ''' logged without dropping the others. The outer Catch still lets WriteEndElement run, which
  ''' keeps the XML element balanced.
  ''' </summary>
  Friend Sub Serialize(ByRef xw As XmlWriter)
    xw.WriteStartElement("Table")
    Try
      xw.WriteAttributeString("Name", Name)
      ' Booleans are written through their string conversion ("True"/"False"), which
      ' Boolean.TryParse in Deserialize reads back.
      xw.WriteAttributeString("ShowInLookupMenu", ShowInLookupMenu)
      xw.WriteAttributeString("ShowListViewInMenu", ShowListView)
      xw.WriteAttributeString("DisplayName", DisplayName)
      xw.WriteAttributeString("Contact", AllowedLinkToContact)
      xw.WriteAttributeString("Company", AllowedLinkToCompany)
      xw.WriteAttributeString("Group", AllowedLinkToGroup)
      xw.WriteAttributeString("Opportunity", AllowedLinkToOpportunity)
      ' The public getter also returns True when the designer is not activated or a licence check
      ' fails. Saving that value would make those states look like a manual disable on the next
      ' load.
      xw.WriteAttributeString("IsDisabled", Me._IsDisabled) 'uses the private var NOT the public one
      xw.WriteAttributeString("IsLocked", Me._IsLocked)
      If Not Me.LockInfo Is Nothing Then
        xw.WriteStartElement("LockInfo")
        xw.WriteAttributeString("ProductSKU", Me.LockInfo.ProductSKU)
        xw.WriteAttributeString("Company", Me.LockInfo.Company)
        xw.WriteAttributeString("Name", Me.LockInfo.Name)
        xw.WriteAttributeString("Phone", Me.LockInfo.Phone)
        xw.WriteAttributeString("Website", Me.LockInfo.Website)
        xw.WriteAttributeString("Password", Me.LockInfo.Password)
        xw.WriteAttributeString("ProductVersion", Me.LockInfo.ProductVersion)
        xw.WriteEndElement()
      End If

      ' The image is saved in its own raw format. If that fails, a Picture element is still
      ' written, carrying whatever bytes reached the stream.
      If Not Image Is Nothing Then
        Dim ms As New IO.MemoryStream
        Try
          Dim imgFormat As System.Drawing.Imaging.ImageFormat = Image.RawFormat
          Image.Save(ms, imgFormat)
        Catch e As Exception
          Log.WriteToLog("Unable to save picture (.NET)", e, Log.DiagnosticLevel.ErrorLog)
        End Try

        Try
          xw.WriteStartElement("Picture")
          xw.WriteBase64(ms.GetBuffer, 0, ms.Length)
          xw.WriteEndElement()
        Catch e As Exception
          Log.WriteToLog("Unable to save picture. Write to File.", e, Log.DiagnosticLevel.ErrorLog)
        End Try
      End If

      If Not Me.FieldDescriptors Is Nothing Then
        Dim f As Field
        For Each f In FieldDescriptors
          Try
            ' Related-entity fields are skipped because RefreshRelatedFields rebuilds them from
            ' other tables.
            If Not f.IsRelatedEntityField Then
              f.Serialize(xw)
            End If
          Catch e As Exception
            Call Log.WriteToLog("There was an error saving a field", e, Log.DiagnosticLevel.ErrorLog)
          End Try
        Next
      End If

      If Not Me.Screens Is Nothing Then
        Dim s As Screen
        For Each s In Me.Screens
          Try
            s.Serialize(xw)
          Catch e As Exception
            Call Log.WriteToLog("There was an error saving a screen", e, Log.DiagnosticLevel.ErrorLog)
          End Try
        Next
      End If
    Catch e As Exception
      Call Log.WriteToLog("There was an error saving table settings.", e, Log.DiagnosticLevel.ErrorLog)
    End Try
    xw.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Only acts when the reader sits on a Table element. Related fields are rebuilt first, then the
  ''' flag attributes are applied, then child elements are walked.
  ''' </summary>
  Friend Sub Deserialize(ByVal reader As XmlReader)
    RefreshRelatedFields()

    If reader.LocalName = "Table" Then
      Dim temp As String

      temp = reader("ShowInLookupMenu")
      ' Passing a property ByRef makes VB read it, let TryParse fill the temporary, then write the
      ' result back through the setter. The menu setters therefore add or remove menu items here.
      ' They run before IsDisabled and LockInfo are restored, so at this point only activation can
      ' block them.
      If Not Boolean.TryParse(temp, ShowInLookupMenu) Then
        ShowInLookupMenu = False
      End If

      temp = reader("ShowListViewInMenu")
      If Not Boolean.TryParse(temp, ShowListView) Then
        ShowListView = False
      End If

      temp = reader("IsDisabled")
      ' When the stored value is True, the setter first clears the menus and tabs; _IsDisabled is
      ' still False at that moment, so the clears take effect. Clearing the tabs can also create a
      ' screen and hidden parent relationships.
      If Not Boolean.TryParse(temp, IsDisabled) Then
        IsDisabled = False
      End If

      temp = reader("IsLocked")
      If Not Boolean.TryParse(temp, IsLocked) Then
        IsLocked = False
      End If

      DeserializeInternal(reader)
    End If
  End Sub

  ''' <summary>
  ''' Reads child nodes until the closing Table element. Each recognised element is applied to this
  ''' table, and the main-entity relationships are checked at the end.
  ''' </summary>
  Public Sub DeserializeInternal(ByVal reader As XmlReader)
    Dim skipRead As Boolean

    Do
      skipRead = False
      reader.Read() 'so we can call it recursively without the (possible) endelement problem

      If reader.NodeType = XmlNodeType.Element Then

        Select Case reader.LocalName
          Case "Picture" 'Deserialize Image
            skipRead = True
            Dim imgStr As String
            Try
              imgStr = reader.ReadElementString("Picture")
              Dim bytes As Byte() = System.Convert.FromBase64String(imgStr)
              Me.Image = Image.FromStream(New IO.MemoryStream(bytes))
            Catch e As Exception
              Call Log.WriteToLog("Unable to load picture.", e, Log.DiagnosticLevel.ErrorLog)
            End Try

          ' Collects every FilterField element up to the closing FilterFields tag and resolves
          ' each one through GetField by its Field attribute.
          Case "FilterFields" 'Deserialize filter fields
            skipRead = False
            If Not reader.IsEmptyElement Then
              Do
                reader.Read()
                If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "FilterField" Then
                  Me.FilterFields.Add(Me.GetField(reader("Field")))
                End If

              Loop While Not (reader.NodeType = XmlNodeType.EndElement _
              AndAlso reader.LocalName = "FilterFields")
            End If

          ' Field elements trigger no action here; the field list comes from the framework schema
          ' instead.
          Case "Field"
            skipRead = False

          ' Each Screen element registers a new screen with the layout manager under its Name
          ' attribute and lets that screen read its own content.
          Case "Screen"
            skipRead = False
            Dim newScreen As Screen = CustomTableManager.MetadataManager.LayoutManager.AddScreen(reader("Name"))
            newScreen.Deserialize(reader)

          Case "LockInfo"
            skipRead = False
            Me.LockInfo = New LockInfo
            Me.LockInfo.ProductSKU = reader("ProductSKU")
            Me.LockInfo.Company = reader("Company")
            Me.LockInfo.Name = reader("Name")
            Me.LockInfo.Phone = reader("Phone")
            Me.LockInfo.Website = reader("Website")
            Me.LockInfo.Password = reader("Password")
            Dim temp As String = reader("ProductVersion")
            Dim ver As Decimal
            ' Decimal.TryParse uses the current culture. A missing or unparsable version becomes
            ' 0.
            If Decimal.TryParse(temp, ver) Then
              Me.LockInfo.ProductVersion = ver
            Else
              Me.LockInfo.ProductVersion = 0D
            End If
        End Select

      End If
    Loop While Not (reader.NodeType = XmlNodeType.EndElement AndAlso _
            reader.LocalName = "Table")

    VerifyMainEntityRelationships()
  End Sub

  ''' <summary>
  ''' Makes sure each allowed parent type has a main relationship, meaning one with no child field.
  ''' Missing ones are created hidden. Unlike the Show*Tab setters, it creates no screen. An empty
  ''' Screens list makes Screens(0) throw, and the empty Catch then ends the method silently,
  ''' skipping the remaining parent types.
  ''' </summary>
  Private Sub VerifyMainEntityRelationships()
    Try
      Dim found As Boolean

      If Me.AllowedLinkToContact Then
        found = False
        For Each r As Relationship In Relationships
          If LCase(r.ParentTableName) = "contact" AndAlso r.ChildTableField Is Nothing Then
            found = True
          End If
        Next
        If Not found Then
          'Create new tab
          Dim rel As New Relationship( _
              Me.CustomTableManager.MetadataManager, _
              "Contact - " + Name, _
              "Contact", _
              Name, _
              Me.CustomTableManager.MetadataManager.ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptor("TBL_CONTACT.LASTNAME"), _
              Me.Screens(0).Name)
          rel.ShowLayoutTab = False
          Me.CustomTableManager.MetadataManager.AddRelationship(rel)
        End If
      End If

      If Me.AllowedLinkToCompany Then
        found = False
        For Each r As Relationship In Relationships
          If LCase(r.ParentTableName) = "company" AndAlso r.ChildTableField Is Nothing Then
            found = True
          End If
        Next
        If Not found Then
          'Create new tab
          Dim rel As New Relationship( _
              Me.CustomTableManager.MetadataManager, _
              "Company - " + Name, _
              "Company", _
              Name, _
              Me.CustomTableManager.MetadataManager.ATM(MetaDataManager.EntityTypes.Company).FieldDescriptor("TBL_COMPANY.NAME"), _
              Me.Screens(0).Name)
          rel.ShowLayoutTab = False
          Me.CustomTableManager.MetadataManager.AddRelationship(rel)
        End If
      End If

      If Me.AllowedLinkToGroup Then
        found = False
        For Each r As Relationship In Relationships
          If LCase(r.ParentTableName) = "group" AndAlso r.ChildTableField Is Nothing Then
            found = True
          End If
        Next
        If Not found Then
          'Create new tab
          Dim rel As New Relationship( _
              Me.CustomTableManager.MetadataManager, _
              "Group - " + Name, _
              "Group", _
              Name, _
              Me.CustomTableManager.MetadataManager.ATM(MetaDataManager.EntityTypes.Group).FieldDescriptor("TBL_GROUP.NAME"), _
              Me.Screens(0).Name)
          rel.ShowLayoutTab = False
          Me.CustomTableManager.MetadataManager.AddRelationship(rel)
        End If
      End If

      If Me.AllowedLinkToOpportunity Then
        found = False
        For Each r As Relationship In Relationships
          If LCase(r.ParentTableName) = "opportunity" AndAlso r.ChildTableField Is Nothing Then
            found = True
          End If
        Next
        If Not found Then
          'Create new tab
          Dim rel As New Relationship( _
              Me.CustomTableManager.MetadataManager, _
              "Opportunity - " + Name, _
              "Opportunity", _
              Name, _
              Me.CustomTableManager.MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity).FieldDescriptor("TBL_OPPORTUNITY.NAME"), _
              Me.Screens(0).Name)
          rel.ShowLayoutTab = False
          Me.CustomTableManager.MetadataManager.AddRelationship(rel)
        End If
      End If

    Catch
    End Try
  End Sub

#End Region


End Class
