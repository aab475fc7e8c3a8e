' Wraps one Act framework custom entity, identified by its table name, so the designer can read
' its rows, manage its fields, show its layout screens and its Contact, Company and Group tabs,
' and add its menu entries. The descriptor, the entity manager, the screens and the relationships
' are never cached: each access looks them up again from the CustomTableManager and the metadata
' manager by Name or by display name. RefreshFieldsLists rebuilds the field list from the entity's
' custom fields, rebinds relationships and layout controls to the new Field objects, and appends
' the fixed link and ID fields. RefreshRelatedFields adds copies of the parent tables' fields.
' Loading runs from the XML constructor through Deserialize and DeserializeInternal to
' VerifyMainEntityRelationships, and Serialize writes the matching Table element.
Imports Act.Shared.Collections
Public Class CustomTable
    Inherits ACTEntity
    ''' <summary>
    ''' Key for every lookup in this class: the descriptor, the menu paths and relationship matching
    ''' all derive from it, so it must be set before any of them is used.
    ''' </summary>
    Private _Name As String
    Private _CustomTableManager As CustomTableManager
    Private _Descriptor As Act.Framework.CustomEntities.CustomEntityDescriptor
    Private _Manager As Act.Framework.CustomEntities.CustomEntityManager(Of Act.Framework.CustomEntities.CustomSubEntity)
    ''' <summary>
    ''' Backing value only; the public setter also adds or removes a menu entry, so assign here to
    ''' change the flag without touching the menu.
    ''' </summary>
    Private _ShowInLookupMenu As Boolean
    Private _ShowListView As Boolean
    Private _GridColumns As List(Of GridColumn)
    Private _GridGroups As List(Of GridColumn)
    ''' <summary>
    ''' Filled while loading from FilterField elements; nothing in this class clears it, so repeated
    ''' loads append to it.
    ''' </summary>
    Private _FilterFields As List(Of Field)
    Private _FilterFieldsUpdated As Boolean = False
    Private _GridFilter As String
    Private _Image As Image

    ''' <summary>
    ''' Expects the reader positioned on the Table start element. Name is read first because
    ''' Deserialize reaches Descriptor, Screens and Relationships, which all key on it. Unlike the
    ''' name constructor, this one does not call RefreshFieldsLists.
    ''' </summary>
    Public Sub New(ByVal CustomTableManager As CustomTableManager, ByVal reader As System.Xml.XmlReader)
        MyBase.New(CustomTableManager, MetaDataManager.EntityTypes.CustomEntity)

        _CustomTableManager = CustomTableManager
        _Name = reader.Item("Name")
        Me.Deserialize(reader)
    End Sub

    ''' <summary>
    ''' Builds the field list without reloading the framework schema, which is faster when the
    ''' schema is already current.
    ''' </summary>
    Public Sub New(ByVal CustomTableManager As CustomTableManager, ByVal Name As String)
        MyBase.New(CustomTableManager, MetaDataManager.EntityTypes.CustomEntity)

        _CustomTableManager = CustomTableManager
        _Name = Name

        Me.RefreshFieldsLists(False)
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when the framework has no descriptor for Name, and Screens then
    ''' matches only screens whose table display name is also empty.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If Me.Descriptor IsNot Nothing Then
                Return Me.Descriptor.DisplayName
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Image() As Image
        Get
            Return _Image
        End Get
        Set(ByVal value As Image)
            _Image = value
        End Set
    End Property

    ''' <summary>
    ''' Reports the descriptor's display name, not Name, so callers that use EntityName see the
    ''' user-facing label.
    ''' </summary>
    Public Overrides ReadOnly Property EntityName() As String
        Get
            Return Me.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' Created on first read, so callers never get Nothing unless they assign it.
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
            Return _GridFilter
        End Get
        Set(ByVal value As String)
            _GridFilter = value
        End Set
    End Property

    ''' <summary>
    ''' New Guid throws FormatException when sID is not a GUID string; the first element of the
    ''' returned list is taken as the record.
    ''' </summary>
    Default Public Overloads Overrides ReadOnly Property GetRecordByID(ByVal sID As String) As Object
        Get
            Dim mID As Guid = New Guid(sID)
            Return Me.Manager.GetCustomEntitiesByID(Nothing, New System.Guid() {mID})(0)
        End Get
    End Property

    ''' <summary>
    ''' The setter adds or removes the menu entry, so assigning the same value twice adds it twice
    ''' or removes it again.
    ''' </summary>
    Public Property ShowInLookupMenu() As Boolean
        Get
            Return _ShowInLookupMenu
        End Get
        Set(ByVal value As Boolean)
            _ShowInLookupMenu = value
            Dim uihelper As New UIHelper(Me.CustomTableManager.MetadataManager)
            If value = True Then
                ' The menu key is built from Name and the caption from DisplayName, so
                ' RemoveMenuItem finds the same key even after the display name changes.
                uihelper.AddMenuItem("Lookup/" & Me.Name, Me.DisplayName, AddressOf uihelper.mnuCSELookup, "Opport&unities")
            Else
                uihelper.RemoveMenuItem("Lookup/" & Me.Name)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as ShowInLookupMenu, under the View menu with a "List" caption.
    ''' </summary>
    Public Property ShowListView() As Boolean
        Get
            Return _ShowListView
        End Get
        Set(ByVal value As Boolean)
            _ShowListView = value
            Dim uihelper As New UIHelper(Me.CustomTableManager.MetadataManager)
            If value = True Then
                uihelper.AddMenuItem("View/" & Me.Name, Me.DisplayName & " List", AddressOf uihelper.mnuCSEList, "Mini-c&alendar")
            Else
                uihelper.RemoveMenuItem("View/" & Me.Name)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ParentEntity is a flag set, so And isolates one bit. For example, Contact plus Company And
    ''' Contact gives Contact, so the result is True. The Descriptor check comes first so
    ''' ParentEntity is never read when the descriptor is missing.
    ''' </summary>
    Public ReadOnly Property AllowedLinkToContact() As Boolean
        Get
            If Not Me.Descriptor Is Nothing AndAlso _
             (Me.ParentEntity And Act.Framework.CustomEntities.ParentEntity.Contact) = _
             Act.Framework.CustomEntities.ParentEntity.Contact Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property AllowedLinkToCompany() As Boolean
        Get
            If Not Me.Descriptor Is Nothing AndAlso _
             (Me.ParentEntity And Act.Framework.CustomEntities.ParentEntity.Company) = _
             Act.Framework.CustomEntities.ParentEntity.Company Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property AllowedLinkToGroup() As Boolean
        Get
            If Not Me.Descriptor Is Nothing AndAlso _
             (Me.ParentEntity And Act.Framework.CustomEntities.ParentEntity.Group) = _
             Act.Framework.CustomEntities.ParentEntity.Group Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Always False here, so the Opportunity field and link branches elsewhere never run.
    ''' </summary>
    Public ReadOnly Property AllowedLinkToOpportunity() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Looks for a relationship from Contact to this table with its tab visible. ParentTableName is
    ''' compared with its case kept, while the child table name is compared ignoring case.
    ''' </summary>
    Public Property ShowContactTab() As Boolean
        Get
            For Each rs As Relationship In Me.Relationships
                If rs.ParentTableName = "Contact" AndAlso _
                rs.ChildTableName.ToUpper = Me.Name.ToUpper Then
                    If rs.ShowLayoutTab Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Does nothing unless the entity's flags allow a Contact parent.
            If Me.AllowedLinkToContact Then
                ' Relationship creation below needs Screens(0), so a screen is added when none
                ' exists. This relies on the new screen then matching the Screens display-name
                ' filter.
                If Me.Screens.Count = 0 Then
                    Dim screen As Layout.Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(Me.Name)
                    screen.Table = Me
                End If
                Dim foundIt As Boolean = False
                For Each rs As Relationship In Me.Relationships
                    ' ChildTableField Is Nothing selects table-level links rather than field-level
                    ' lookups. Every match is updated and moved to the end of the metadata
                    ' manager's relationship list.
                    If LCase(rs.ParentTableName) = "contact" AndAlso _
                    rs.ChildTableField Is Nothing Then
                        rs.ShowLayoutTab = value
                        Me.ATM.MetadataManager.MoveRelationshipToEnd(rs)
                        foundIt = True
                    End If
                Next
                If Not foundIt Then
                    ' With no existing link, one is created on the contact last-name field and the
                    ' table's first screen, and the requested visibility is applied to it.
                    Dim R3 As New Relationship(Me.CustomTableManager.MetadataManager, _
                                "Contact - " & Me.Name, "Contact", Me.Name, _
                             ATM.Item(MetaDataManager.EntityTypes.Contact).FieldDescriptor("TBL_CONTACT.LASTNAME"), _
                             Me.Screens(0).Name)
                    R3.ShowLayoutTab = value
                    Me.ATM.MetadataManager.AddRelationship(R3)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as ShowContactTab, keyed on "Company" and the company name field.
    ''' </summary>
    Public Property ShowCompanyTab() As Boolean
        Get
            For Each rs As Relationship In Me.Relationships
                If rs.ParentTableName = "Company" AndAlso _
                rs.ChildTableName.ToUpper = Me.Name.ToUpper Then
                    If rs.ShowLayoutTab Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Ignored unless the descriptor allows a Company parent; the screen and relationship
            ' steps then mirror ShowContactTab.
            If Me.AllowedLinkToCompany Then
                If Me.Screens.Count = 0 Then
                    Dim screen As Layout.Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(Me.Name)
                    screen.Table = Me
                End If
                Dim foundIt As Boolean = False
                For Each rs As Relationship In Me.Relationships
                    If LCase(rs.ParentTableName) = "company" AndAlso _
                    rs.ChildTableField Is Nothing Then
                        rs.ShowLayoutTab = value
                        Me.ATM.MetadataManager.MoveRelationshipToEnd(rs)
                        foundIt = True
                    End If
                Next
                If Not foundIt Then
                    Dim R3 As New Relationship(Me.CustomTableManager.MetadataManager, _
                                              "Company - " & Me.Name, "Company", Me.Name, _
                                              ATM.Item(MetaDataManager.EntityTypes.Company).FieldDescriptor("TBL_COMPANY.NAME"), _
                                              Me.Screens(0).Name)
                    R3.ShowLayoutTab = value
                    Me.ATM.MetadataManager.AddRelationship(R3)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as ShowContactTab, keyed on "Group" and the group name field.
    ''' </summary>
    Public Property ShowGroupTab() As Boolean
        Get
            For Each rs As Relationship In Me.Relationships
                If rs.ParentTableName = "Group" AndAlso _
                rs.ChildTableName.ToUpper = Me.Name.ToUpper Then
                    If rs.ShowLayoutTab Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Ignored unless the descriptor allows a Group parent; the screen and relationship
            ' steps then mirror ShowContactTab.
            If Me.AllowedLinkToGroup Then
                If Me.Screens.Count = 0 Then
                    Dim screen As Layout.Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(Me.Name)
                    screen.Table = Me
                End If
                Dim foundIt As Boolean = False
                For Each rs As Relationship In Me.Relationships
                    If LCase(rs.ParentTableName) = "group" AndAlso _
                    rs.ChildTableField Is Nothing Then
                        rs.ShowLayoutTab = value
                        Me.ATM.MetadataManager.MoveRelationshipToEnd(rs)
                        foundIt = True
                    End If
                Next
                If Not foundIt Then
                    Dim R3 As New Relationship(Me.CustomTableManager.MetadataManager, _
                                               "Group - " & Me.Name, "Group", Me.Name, _
                                               ATM.Item(MetaDataManager.EntityTypes.Group).FieldDescriptor("TBL_GROUP.NAME"), _
                                               Me.Screens(0).Name)
                    R3.ShowLayoutTab = value
                    Me.ATM.MetadataManager.AddRelationship(R3)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always reports False, and assigning has no effect.
    ''' </summary>
    Public Property ShowOpportunityTab() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Reads through Descriptor, which is Nothing when the framework has no entity named Name; the
    ''' AllowedLinkTo properties check that first.
    ''' </summary>
    Public ReadOnly Property ParentEntity() As Act.Framework.CustomEntities.ParentEntity
        Get
            Return Me.Descriptor.ParentEntity
        End Get
    End Property

    Private ReadOnly Property CustomTableManager() As CustomTableManager
        Get
            Return _CustomTableManager
        End Get
    End Property

    ''' <summary>
    ''' Fetched from the manager on every access, so renames or schema reloads in the framework are
    ''' seen at once.
    ''' </summary>
    Private ReadOnly Property Descriptor() As Act.Framework.CustomEntities.CustomEntityDescriptor
        Get
            Return Me.CustomTableManager.GetCustomEntityDescriptor(Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' Resolved from the current descriptor on every access. Callers here check it for Nothing
    ''' before reading rows or fields.
    ''' </summary>
    Public ReadOnly Property Manager() As Act.Framework.CustomEntities.CustomSubEntityManager(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            Return Me.CustomTableManager.GetCustomEntityManager(Me.Descriptor)
        End Get
    End Property

    ''' <summary>
    ''' Only SchemaLoadException is caught. A timeout also informs the user and logs, but every
    ''' caught case returns Nothing, which callers must handle. Other exceptions propagate.
    ''' </summary>
    Public Function GetFields() As Act.Framework.Database.FieldDescriptorCollection
        Try
            Return Me.ATM.MetadataManager.ActFwk.Fields.GetFields(Me.Descriptor)
        Catch ex As Act.Framework.MetaData.SchemaLoadException
            If ex.Message.Contains("Timeout Expired") Then
                MsgBox("ACT! took too long to perform a query.  This could indicate that your database is not fully optimised or you have insufficient hardware.  Please try again later.", MsgBoxStyle.Information)
                Log.WriteToLog("ACT! took too long to perform a query.  Please try again later.", Log.DiagnosticLevel.ErrorLog, False)
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches the whole collection on each call and returns the first field whose Name or Alias
    ''' equals the argument. Because AddField sets Name to the display name, a field can be found by
    ''' display name or alias.
    ''' </summary>
    Public Function GetDatabaseFieldDescriptor(ByVal Name As String) As Act.Framework.Database.FieldDescriptor
        Dim dbFields As Act.Framework.Database.FieldDescriptorCollection = GetFields()
        If dbFields Is Nothing Then Return Nothing
        For Each Field As Act.Framework.Database.FieldDescriptor In dbFields
            If Field.Name = Name OrElse Field.Alias = Name Then
                Return Field
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches the entity manager's descriptors by column name or alias; the first match wins, and
    ''' Nothing means none matched.
    ''' </summary>
    Public Function GetComponentModelFieldDescriptor(ByVal Name As String) As Act.Framework.ComponentModel.DBFieldDescriptor
        For Each Field As Act.Framework.CustomEntities.CustomEntityFieldDescriptor In Me.Manager.GetCustomEntityFieldDescriptors
            If Field.ColumnName = Name OrElse Field.Alias = Name Then
                Return Field
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a new list on each call from all layout screens whose table display name equals
    ''' DisplayName, so adding to the result does not register a screen.
    ''' </summary>
    Public ReadOnly Property Screens() As List(Of Layout.Screen)
        Get
            If Not Me.CustomTableManager.MetadataManager.LayoutManager.GetScreens Is Nothing Then
                Dim output As New List(Of Layout.Screen)
                For Each screen As Layout.Screen In Me.CustomTableManager.MetadataManager.LayoutManager.GetScreens
                    If screen.TableDisplayName = Me.DisplayName Then
                        output.Add(screen)
                    End If
                Next
                Return output
            End If
            Return New List(Of Layout.Screen)
        End Get
    End Property

    ''' <summary>
    ''' Case-insensitive match on either end, so the result holds both links where this table is the
    ''' child and links where it is the parent. A fresh list is built each time.
    ''' </summary>
    Public Overrides ReadOnly Property Relationships() As List(Of Relationship)
        Get
            Dim output As New List(Of Relationship)
            For Each R As Relationship In ATM.MetadataManager.Relationships
                If LCase(R.ParentTableName) = LCase(Me.Name) OrElse LCase(R.ChildTableName) = LCase(Me.Name) Then
                    output.Add(R)
                End If
            Next
            Return output
        End Get
    End Property

    ''' <summary>
    ''' Delegates to the entity manager; nothing in this class stores the new row.
    ''' </summary>
    Public Function CreateRow() As Act.Framework.CustomEntities.CustomSubEntity
        Dim output As Act.Framework.CustomEntities.CustomSubEntity

        output = Me.Manager.CreateCustomEntity

        Return output
    End Function

    ''' <summary>
    ''' Does nothing, and reports nothing, when the metadata manager says the user cannot delete.
    ''' </summary>
    Public Sub DeleteRow(ByVal CSE As Act.Framework.CustomEntities.CustomSubEntity)
        If Me.CustomTableManager.MetadataManager.UserCanDelete Then
            Try
                'Delete calculated elements
                Dim calcs As List(Of Calculation) = Me.ATM.MetadataManager.GetCalculations(Me)
                ' Calculations whose relationship has this table as child are run with the row
                ' before DeleteCustomEntity removes it. They run even when CSE is Nothing.
                For Each calc As Calculation In calcs
                    If calc.Relationship.ChildTable Is Me Then
                        calc.Calculate(CSE, True)
                    End If
                Next
                ' A framework processor error is logged here and does not reach the outer
                ' handlers, so the user sees no message for it.
                If Not CSE Is Nothing Then
                    Try
                        Manager.DeleteCustomEntity(CSE)
                    Catch ex As Act.Data.ProcessorException
                        Log.WriteToLog("There was an error deleting the record.", ex, Log.DiagnosticLevel.ErrorLog)
                    End Try
                End If
            Catch ex As Act.Framework.PermissionDeniedException
                ' Permission failures raised by the calculations or the delete end up here.
                MsgBox("You do not have permissions to delete this record", MsgBoxStyle.OkCancel, "Not Allowed")
            Catch ex As Exception
                Log.WriteToLog("Unable to Delete", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses the table's current descriptor, so the field is created on this entity.
    ''' </summary>
    Public Function AddField(ByVal FieldName As String, ByVal FieldAlias As String, ByVal DisplayName As String, ByVal FieldDataType As Act.Framework.Database.FieldDataType, ByVal SaveChanges As Boolean) As Act.Framework.Database.FieldDescriptor
        Return AddField(FieldName, FieldAlias, DisplayName, Me.Descriptor, FieldDataType, SaveChanges)
    End Function

    Public Function AddField(ByVal FieldName As String, ByVal FieldAlias As String, ByVal DisplayName As String, ByVal CustomEntityDescriptor As Act.Framework.CustomEntities.CustomEntityDescriptor, ByVal FieldDataType As Act.Framework.Database.FieldDataType, ByVal SaveChanges As Boolean) As Act.Framework.Database.FieldDescriptor
        Try
            ' Data type codes 100, 101, 103, 104 and 105 are all rewritten to 1 before the
            ' descriptor is built; any other value passes through unchanged.
            Select Case FieldDataType
                Case 100
                    FieldDataType = 1
                Case 101
                    FieldDataType = 1
                Case 103
                    FieldDataType = 1
                Case 104
                    FieldDataType = 1
                Case 105
                    FieldDataType = 1
            End Select
            Dim fd As New Act.Framework.Database.FieldDescriptor(FieldName, FieldAlias, CustomEntityDescriptor, FieldDataType)
            ' Name is set to the display name after construction, which is what
            ' GetDatabaseFieldDescriptor and field matching compare against.
            fd.Name = DisplayName
            ' With SaveChanges False the descriptor exists only in memory and the caller must save
            ' it.
            If SaveChanges Then
                Me.ATM.MetadataManager.ActFwk.Fields.Save(fd)
            End If
            Return fd
        Catch ex As System.ArgumentException
            ' An invalid-name error shows a message and returns Nothing. Other ArgumentExceptions
            ' are logged and also return Nothing, while other exception types propagate.
            If ex.Message.Contains("invalid characters") Then
                MsgBox("The field name contains invalid characters.  Field not created", MsgBoxStyle.Information)
                Return Nothing
            End If
            Log.WriteToLog("There was an error creating the field", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A missing Field or a missing database descriptor ends the call silently.
    ''' </summary>
    Public Sub DeleteField(ByVal Field As Field)
        If Field Is Nothing OrElse Field.ae Is Nothing Then
            Exit Sub
        End If
        Try
            Me.ATM.MetadataManager.ActFwk.Fields.Delete(Field.ae)
        Catch ex As Exception
            Log.WriteToLog("There was an error deleting the field", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        ' Runs even when the delete failed and was logged. It refreshes the field's own table with
        ' a schema reload, rebuilding its field list from what the framework now reports.
        Field.CustomTable.RefreshFieldsLists()
        Field = Nothing
    End Sub

    ''' <summary>
    ''' Appends one new field without rebuilding the list, which is cheaper than RefreshFieldsLists
    ''' after a single AddField.
    ''' </summary>
    Public Function AddFieldToList(ByVal fd As Act.Framework.Database.FieldDescriptor) As Field
        ' Reloads schema metadata so the new column is visible among the entity manager's field
        ' descriptors.
        Me.ATM.MetadataManager.ActFwk.SchemaMetaData.Reload(False)
        Dim F As New Field(Me)
        F.ae = fd

        ' Matches by column name; if no descriptor matches, the Field keeps only its database
        ' descriptor and FieldDescriptor stays unset.
        For Each cefd As Act.Framework.CustomEntities.CustomEntityFieldDescriptor In Manager.GetCustomEntityFieldDescriptors
            If cefd.ColumnName = fd.ColumnName Then
                F.FieldDescriptor = New ACTFieldDescriptor(cefd)
            End If
        Next
        ' Goes to the end of the list, after any fixed link and ID fields placed there by
        ' RefreshFieldsLists.
        FieldDescriptors.Add(F)
        Return F
    End Function

    Public Sub RefreshFieldsLists()
        RefreshFieldsLists(True)
    End Sub

    ''' <summary>
    ''' Order matters: the custom fields are built first so the relationship and layout control
    ''' passes can rebind to these new Field objects.
    ''' </summary>
    Public Sub RefreshFieldsLists(ByVal ReloadSchema As Boolean)
        ' The schema refresh is skipped when False, as the name constructor does.
        If ReloadSchema Then Me.ATM.MetadataManager.ActFwk.Fields.RefreshSchema(False)

        ' The list is cleared first; if the Manager is Nothing it stays empty.
        ResetFieldDescriptorList()
        If Not Manager Is Nothing Then
            For Each fd As Act.Framework.CustomEntities.CustomEntityFieldDescriptor In Manager.GetCustomEntityFieldDescriptors
                Dim field As New Field(Me)
                field.FieldDescriptor = New ACTFieldDescriptor(fd)

                'OK,now we need to get the respective database field descriptor
                Dim dbFields As Act.Framework.Database.FieldDescriptorCollection = GetFields()
                If dbFields IsNot Nothing Then
                    For Each dfd As Act.Framework.Database.FieldDescriptor In dbFields
                        If dfd.ColumnName = fd.ColumnName Then
                            field.ae = dfd
                        End If
                    Next
                End If
                FieldDescriptors.Add(field)
            Next

            'We wanna fix up the parentage here for relationships too...
            For Each relationship As Relationship In Relationships

                ' "N/A" marks a relationship with no child field, so no field is rebound for it.
                If relationship.ChildTableFieldName <> "N/A" Then
                    For Each f As Field In FieldDescriptors
                        ' The table name is compared ignoring case, the display name exactly, and
                        ' the first match is taken. The link is set in both directions so the
                        ' Field and the Relationship refer to each other.
                        If relationship.ChildTableName.ToUpper = f.ParentEntityName.ToUpper AndAlso _
                        relationship.ChildTableFieldName = f.DisplayName Then
                            relationship.ChildTableField = f
                            f.Relationship = relationship
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Layout controls still point at Field objects from before the reset, so each one is
            ' pointed at the new Field with the same display name. The last match wins.
            For Each screen As Layout.Screen In Me.Screens
                For Each control As Layout.ControlItem In screen.Controls
                    If Not control.Field Is Nothing Then
                        For Each f As Field In FieldDescriptors
                            ' A control whose display name matches no new field keeps its old
                            ' Field object.
                            If control.Field.DisplayName = f.DisplayName Then
                                control.Field = f
                            End If
                        Next
                    End If
                Next
            Next

            'Add 'fixed' fields - Contact, Company, Group, Opportunity and ID
            If AllowedLinkToContact Then
                ' Fixed fields are added in a set order: Contact, Company, Group, Opportunity,
                ' then ID, which is always last. For example, a table linked to Contact and Group
                ' with three custom fields ends with 3 + 2 + 1 = 6 entries.
                Dim f As New Field(Me)
                f.FieldDescriptor = New CustomEntityContactFieldDescriptor("", New Attribute() {})
                FieldDescriptors.Add(f)
            End If

            If AllowedLinkToCompany Then
                Dim f As New Field(Me)
                f.FieldDescriptor = New CustomEntityCompanyFieldDescriptor("", New Attribute() {})
                FieldDescriptors.Add(f)
            End If

            If AllowedLinkToGroup Then
                Dim f As New Field(Me)
                f.FieldDescriptor = New CustomEntityGroupFieldDescriptor("", New Attribute() {})
                FieldDescriptors.Add(f)
            End If

            If AllowedLinkToOpportunity Then
                Dim f As New Field(Me)
                f.FieldDescriptor = New CustomEntityOpportunityFieldDescriptor("", New Attribute() {})
                FieldDescriptors.Add(f)
            End If

            ' The ID field is added whenever the Manager exists, whatever the link flags.
            Dim ID As New Field(Me)
            ID.FieldDescriptor = New IDFieldDescriptor("", New Attribute() {})
            FieldDescriptors.Add(ID)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the fields mirrored from parent tables. It needs this table's own fields to be
    ''' current, but it does not touch them.
    ''' </summary>
    Public Sub RefreshRelatedFields()
        Dim relatedfields As New List(Of Field)
        For Each f As Field In Me.FieldDescriptors
            ' Compares type names as strings, so only descriptors whose runtime type has exactly
            ' that name are removed.
            If f.FieldDescriptor.GetType.Name = GetType(RelatedEntityFieldDescriptor).Name Then
                relatedfields.Add(f)
            End If
        Next
        ' Removal happens in a second pass because removing from a List while a For Each runs over
        ' it throws InvalidOperationException.
        For Each f As Field In relatedfields
            Me.FieldDescriptors.Remove(f)
        Next

        ' Only links where another table is the parent contribute. Skipping fields that are
        ' already related stops parents' mirrored fields being mirrored again, and fields with no
        ' display name are skipped too.
        For Each relationship As Relationship In Me.Relationships
            If relationship.ParentTable IsNot Me Then
                For Each f As Field In relationship.ParentTable.FieldDescriptors
                    If Not f.IsRelatedEntityField AndAlso _
                    f.DisplayName <> "" Then

                        'create a related field
                        Dim f2 As New Field(f.CustomTable)
                        ' The copy belongs to the parent field's table but is added to this
                        ' table's list. It carries both the relationship and the source field so
                        ' values can be read across the link.
                        Dim rf As New RelatedEntityFieldDescriptor("", Nothing)
                        rf.Relationship = relationship
                        rf.Field = f
                        f2.FieldDescriptor = rf
                        Me.FieldDescriptors.Add(f2)
                    End If
                Next
            End If
        Next
    End Sub

    'Data retrieval

    Public Overrides Function GetRecords(ByVal Sort() As SortCriteria, ByVal filter() As Act.Framework.IFilterCriteria) As Object
        ' Base-class entry point; passes through to the sort and filter overload of GetRows.
        Return GetRows(Sort, filter)
    End Function

    ''' <summary>
    ''' An empty sort array is turned into Nothing before it reaches the framework. A Nothing
    ''' Manager gives Nothing instead of a list, and the other overloads follow the same pattern.
    ''' </summary>
    Public ReadOnly Property GetRows(ByVal Sort() As SortCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomEntities(Sort)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetRows(ByVal Sort() As SortCriteria, ByVal fc() As Act.Framework.IFilterCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomEntities(Sort, fc)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Rows linked to one contact; a Nothing Contact is passed on to the framework as it is.
    ''' </summary>
    Public ReadOnly Property GetRows(ByVal Contact As Act.Framework.Contacts.Contact, ByVal Sort() As SortCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomSubEntities(Contact, Sort)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing without querying when the Manager or the Contact is missing.
    ''' </summary>
    Public ReadOnly Property GetRows(ByVal Contact As Act.Framework.Contacts.Contact, ByVal Sort() As SortCriteria, ByVal fc() As Act.Framework.IFilterCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing AndAlso Not Contact Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomSubEntities(Contact, Sort, fc)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetRows(ByVal Company As Act.Framework.Companies.Company, ByVal Sort() As SortCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing AndAlso Not Company Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomSubEntities(Company, Sort)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetRows(ByVal Company As Act.Framework.Companies.Company, ByVal Sort() As SortCriteria, ByVal fc() As Act.Framework.IFilterCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomSubEntities(Company, Sort, fc)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetRows(ByVal Group As Act.Framework.Groups.Group, ByVal Sort() As SortCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing AndAlso Not Group Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomSubEntities(Group, Sort)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetRows(ByVal Group As Act.Framework.Groups.Group, ByVal Sort() As SortCriteria, ByVal fc() As Act.Framework.IFilterCriteria) As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            If Not Manager Is Nothing Then
                If Sort Is Nothing OrElse Sort.Length = 0 Then
                    Sort = Nothing
                End If
                Return Manager.GetCustomSubEntities(Group, Sort, fc)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Writes the Table element that DeserializeInternal reads back. The end element is written
    ''' outside the try, so the element is always closed even when writing the content fails.
    ''' </summary>
    Friend Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("Table")
        Try
            ' Of these attributes, Deserialize reads back only ShowInLookupMenu and
            ' ShowListViewInMenu; the name is read by the XML constructor. DisplayName and the
            ' link flags are recomputed from the descriptor on each access.
            xw.WriteAttributeString("Name", Me.Name)
            ' Booleans are turned into "True" or "False" strings, which Boolean.TryParse accepts
            ' when loading.
            xw.WriteAttributeString("ShowInLookupMenu", Me.ShowInLookupMenu)
            xw.WriteAttributeString("ShowListViewInMenu", Me.ShowListView)
            xw.WriteAttributeString("DisplayName", Me.DisplayName)
            xw.WriteAttributeString("Contact", Me.AllowedLinkToContact)
            xw.WriteAttributeString("Company", Me.AllowedLinkToCompany)
            xw.WriteAttributeString("Group", Me.AllowedLinkToGroup)
            xw.WriteAttributeString("Opportunity", Me.AllowedLinkToOpportunity)

            ' If saving the image fails, the Picture element is still written with whatever bytes
            ' the stream holds, possibly none.
            If Not Me.Image Is Nothing Then
                Dim ms As New System.IO.MemoryStream
                Try
                    ' RawFormat keeps the image's original encoding so the loaded bytes match what
                    ' was stored.
                    Dim ico As System.Drawing.Imaging.ImageFormat = Me.Image.RawFormat
                    Me.Image.Save(ms, ico)
                Catch ex As Exception
                    Log.WriteToLog("Unable to save picture (.NET)", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
                Try
                    xw.WriteStartElement("Picture")
                    ' GetBuffer returns the whole internal buffer, which may be longer than the
                    ' data, so the count is limited to ms.Length.
                    xw.WriteBase64(ms.GetBuffer, 0, ms.Length)
                    xw.WriteEndElement()
                Catch ex As Exception
                    Log.WriteToLog("Unable to save picture. Write to File.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If

            ' Related fields are not written because RefreshRelatedFields rebuilds them from
            ' relationships. A failing field is logged and the rest are still written.
            If Not FieldDescriptors Is Nothing Then
                For Each fd As Field In FieldDescriptors
                    Try
                        If Not fd.IsRelatedEntityField Then
                            fd.Serialize(xw)
                        End If
                    Catch ex As Exception
                        Log.WriteToLog("There was an error saving a field", ex, Log.DiagnosticLevel.ErrorLog)
                    End Try
                Next
            End If
            ' Each screen is written on its own, so one failing screen does not stop the others.
            If Not Me.Screens Is Nothing Then
                For Each s As Layout.Screen In Me.Screens
                    Try
                        s.Serialize(xw)
                    Catch ex As Exception
                        Log.WriteToLog("There was an error saving a screen", ex, Log.DiagnosticLevel.ErrorLog)
                    End Try
                Next
            End If

        Catch ex As Exception
            Log.WriteToLog("There was an error saving table settings.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Does nothing unless the reader is on a Table element.
    ''' </summary>
    Friend Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        ' Runs before any XML is read, using the field list and relationships as they are when the
        ' load starts.
        RefreshRelatedFields()

        If reader.LocalName = "Table" Then
            ' Passing the property ByRef makes VB write the parsed value back through the setter,
            ' so loading also adds or removes the menu entry. A missing or unparseable attribute
            ' yields False, which the assignment applies again.
            If Not Boolean.TryParse(reader.Item("ShowInLookupMenu"), ShowInLookupMenu) Then
                ShowInLookupMenu = False
            End If

            'Unfortunately - this never existed till v5.4.2 and so isn't in the XML
            'therefore, to ensure all changes since are saved properly then set the values here.
            If Not Boolean.TryParse(reader.Item("ShowListViewInMenu"), ShowListView) Then
                ShowListView = False
            End If

            ' Reads the child elements after the attributes are handled.
            DeserializeInternal(reader)
        End If
    End Sub

    ''' <summary>
    ''' Reads child nodes until the Table end element. Field elements are passed over, Screen
    ''' elements are handed to a newly added layout screen, and the main-entity links are checked
    ''' afterwards.
    ''' </summary>
    Public Sub DeserializeInternal(ByVal reader As System.Xml.XmlReader)
        Dim FillEndElement As Boolean

        ' The loop ends only on the Table end element; an end element with any other name keeps it
        ' going.
        Do
            FillEndElement = False
            reader.Read()
            If reader.NodeType = Xml.XmlNodeType.Element Then
                Select Case reader.LocalName
                    Case "Picture"
                        FillEndElement = True
                        Try
                            ' ReadElementString consumes the whole Picture element. A bad base64
                            ' string or image is logged and the table simply has no picture.
                            Dim buf As String = reader.ReadElementString("Picture")
                            Dim imageBytes() As Byte = System.Convert.FromBase64String(buf)
                            Me.Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(imageBytes))
                        Catch ex As Exception
                            Log.WriteToLog("Unable to load picture.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try

                    ' The nested loop reads through to the matching FilterFields end element. Each
                    ' FilterField's Field attribute is resolved with GetField and added to
                    ' FilterFields.
                    Case "FilterFields"
                        FillEndElement = False
                        ' An empty element has no end tag, so the nested loop must be skipped or
                        ' it would run past the table.
                        If Not reader.IsEmptyElement Then
                            'go on down to the end element
                            Do
                                reader.Read()
                                If reader.NodeType = Xml.XmlNodeType.Element AndAlso _
                                    reader.LocalName = "FilterField" Then

                                    Me.FilterFields.Add(GetField(reader.Item("Field")))
                                End If
                            Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso _
                            reader.LocalName = "FilterFields"
                        End If

                    ' Field entries are skipped here; the field list comes from the framework
                    ' schema, not from the XML.
                    Case "Field"
                        FillEndElement = False

                    Case "Screen"
                        FillEndElement = False
                        ' The screen is registered under its XML name first, then reads its own
                        ' content from the same reader.
                        Dim screen As Layout.Screen = Me.CustomTableManager.MetadataManager.LayoutManager.AddScreen(reader.Item("Name"))
                        screen.Deserialize(reader)
                End Select
            End If
        Loop While reader.NodeType <> Xml.XmlNodeType.EndElement OrElse reader.LocalName <> "Table"

        ' Runs after the screens are loaded because any relationship it creates uses Screens(0).
        VerifyMainEntityRelationships()
    End Sub

    ''' <summary>
    ''' Makes sure each main entity this table may link to has a table-level relationship, creating
    ''' any that are missing with their tab hidden. Unlike the Show*Tab setters, it never adds a
    ''' screen.
    ''' </summary>
    Private Sub VerifyMainEntityRelationships()
        Try
            If Me.AllowedLinkToContact Then
                Dim foundIt As Boolean = False
                For Each rs As Relationship In Me.Relationships
                    If LCase(rs.ParentTableName) = "contact" AndAlso _
                    rs.ChildTableField Is Nothing Then
                        foundIt = True
                    End If
                Next
                If Not foundIt Then
                    ' Screens(0) needs at least one screen read from the XML. With none, the
                    ' indexer throws, and the empty catch at the end silently ends the whole
                    ' check, skipping the remaining entities.
                    Dim R3 As New Relationship(Me.CustomTableManager.MetadataManager, _
                                "Contact - " & Me.Name, "Contact", Me.Name, _
                             Me.CustomTableManager.MetadataManager.ATM.Item(MetaDataManager.EntityTypes.Contact).FieldDescriptor("TBL_CONTACT.LASTNAME"), _
                             Me.Screens(0).Name)
                    ' New links start hidden; ShowContactTab and the other setters make them
                    ' visible later.
                    R3.ShowLayoutTab = False
                    Me.CustomTableManager.MetadataManager.AddRelationship(R3)
                End If
            End If

            If Me.AllowedLinkToCompany Then
                Dim foundIt As Boolean = False
                For Each rs As Relationship In Me.Relationships
                    If LCase(rs.ParentTableName) = "company" AndAlso _
                    rs.ChildTableField Is Nothing Then
                        foundIt = True
                    End If
                Next
                If Not foundIt Then
                    Dim R3 As New Relationship(Me.CustomTableManager.MetadataManager, _
                                              "Company - " & Me.Name, "Company", Me.Name, _
                                              Me.CustomTableManager.MetadataManager.ATM.Item(MetaDataManager.EntityTypes.Company).FieldDescriptor("TBL_COMPANY.NAME"), _
                                              Me.Screens(0).Name)
                    R3.ShowLayoutTab = False
                    Me.CustomTableManager.MetadataManager.AddRelationship(R3)
                End If
            End If

            If Me.AllowedLinkToGroup Then
                Dim foundIt As Boolean = False
                For Each rs As Relationship In Me.Relationships
                    If LCase(rs.ParentTableName) = "group" AndAlso _
                    rs.ChildTableField Is Nothing Then
                        foundIt = True
                    End If
                Next
                If Not foundIt Then
                    Dim R3 As New Relationship(Me.CustomTableManager.MetadataManager, _
                                               "Group - " & Me.Name, "Group", Me.Name, _
                                               Me.CustomTableManager.MetadataManager.ATM.Item(MetaDataManager.EntityTypes.Group).FieldDescriptor("TBL_GROUP.NAME"), _
                                               Me.Screens(0).Name)
                    R3.ShowLayoutTab = False
                    Me.CustomTableManager.MetadataManager.AddRelationship(R3)
                End If
            End If

            If Me.AllowedLinkToOpportunity Then
                Dim foundIt As Boolean = False
                For Each rs As Relationship In Me.Relationships
                    If LCase(rs.ParentTableName) = "opportunity" AndAlso _
                    rs.ChildTableField Is Nothing Then
                        foundIt = True
                    End If
                Next
                If Not foundIt Then
                    Dim R3 As New Relationship(Me.CustomTableManager.MetadataManager, _
                                               "Opportunity - " & Me.Name, "Opportunity", Me.Name, _
                                               Me.CustomTableManager.MetadataManager.ATM.Item(MetaDataManager.EntityTypes.Opportunity).FieldDescriptor("TBL_OPPORTUNITY.NAME"), _
                                               Me.Screens(0).Name)
                    R3.ShowLayoutTab = False
                    Me.CustomTableManager.MetadataManager.AddRelationship(R3)
                End If
            End If
        Catch ex As Exception
            'stop it crashing here - make user open from template or create again.
        End Try
    End Sub
End Class
