' Shows the fields of the table chosen in the combo box in a grid, and opens the dialogs that add,
' edit or delete fields and tables, set field security, attach exit-field scripts and work with
' the schema. Load locks the database for a schema change and suspends schema-change
' notifications. Closing resumes the notifications, unlocks the database, refreshes the schema and
' re-reads each custom table's field lists. Closed then saves the metadata under "AutoSave".
' Choosing a table runs UpdateFields to rebind the grid and then sets the table and field links
' from that table's permissions; selecting a grid row sets the per-field links.
Imports Act.Shared
Imports Act.Framework
Imports WelvoVia.Designer.Scripting


Public Class DefineFields
    Inherits BaseDialog

#Region "Member Variables"

    ''' <summary>
    ''' Set once by the constructor; every handler reaches the database, schema, tables and scripts
    ''' through this manager.
    ''' </summary>
    Private _MetadataManager As MetaDataManager
    ''' <summary>
    ''' Holds the selected entity's complete FieldDescriptors list, related-entity fields included,
    ''' although the grid shows only a filtered copy; only UpdateFields assigns it.
    ''' </summary>
    Private _Fields As List(Of Field)

#End Region

#Region "Constructors"

    Public Sub New(ByVal MetadataManager As MetaDataManager)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _MetadataManager = MetadataManager

        ' Loading the list selects its first entry, which raises SelectedIndexChanged, so the grid
        ' and links are set up before the dialog appears.
        Me.LoadTableList()

        Me.ShowCancelButton = False

        ' Holding Ctrl while the dialog is constructed, or having the "WelvoVia" custom option,
        ' shows the Lock Table link.
        If Control.ModifierKeys = Keys.Control OrElse MetadataManager.CheckCustomOption("WelvoVia") Then
            Me.lnkLockTable.Visible = True
        Else
            Me.lnkLockTable.Visible = False
        End If
    End Sub

#End Region

#Region "Properties"

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Private Property Fields() As List(Of Field)
        Get
            Return _Fields
        End Get
        Set(ByVal value As List(Of Field))
            _Fields = value
        End Set
    End Property

#End Region

#Region "Methods"

#Region "Form Methods"

    ''' <summary>
    ''' Opening half of a pair with DefineFields_Closing: the database lock and the suspended
    ''' notifications set here are released there, so the two must stay matched.
    ''' </summary>
    Private Sub DefineFields_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Globals.OnEntityManagerOpening(Me, New EventArgs)

        ' Without activation, tables cannot be added and the schema cannot be imported or
        ' exported; the field links are not affected here.
        If MetadataManager.IsActivated = False Then
            lnkAddTable.Enabled = False
            lnkImportSchema.Enabled = False
            lnkExportSchema.Enabled = False
        End If

        'Put database in single user mode
        MetadataManager.ActFwk.Database.LockDatabase(Act.Framework.DatabaseLockReason.SchemaChange)

        'Make sure to suspend metadata refresh until we get back control or else we get errors
        MetadataManager.ActFwk.Fields.SuspendSchemaChangeNotification()

        ' Active purchases change only the dialog title.
        Dim h As New SolutionPlaceHelper(Globals.ACTPlugin.MetadataManager)
        If h.HasActivePurchases Then
            Me.Title = "Define Custom Table Fields"
        End If

    End Sub

    ''' <summary>
    ''' Runs after DefineFields_Closing, so the metadata is saved once the database is unlocked and
    ''' the schema refreshed. A failure whose stack trace mentions OnSchemaChanged is dropped
    ''' without logging, and any other failure is logged; in both cases the dialog still closes and
    ''' the closed event is raised.
    ''' </summary>
    Private Sub DefineFields_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Try
            MetadataManager.Save(MetadataManager.MetadataFile, "AutoSave")
        Catch ex As Exception
            If Not ex.StackTrace.Contains("OnSchemaChanged") Then
                Log.WriteToLog("Error Refreshing Schema", ex, Log.DiagnosticLevel.ErrorLog)
            End If
        End Try

        Globals.OnEntityManagerClosed(Me, New EventArgs)

    End Sub

    ''' <summary>
    ''' Shows the updating form while the schema work runs. Notifications are resumed before the
    ''' unlock and the refresh so that RefreshSchema is not held back. If a step throws, the steps
    ''' after it in the Try are skipped, and the error is handled as in DefineFields_Closed.
    ''' </summary>
    Private Sub DefineFields_Closing(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closing
        Globals.ShowUpdatingForm = True

        Try
            'Resume refresh
            MetadataManager.ActFwk.Fields.ResumeSchemaChangeNotification()
            'Allow others in the database
            MetadataManager.ActFwk.Database.UnlockDatabase()
            'Refresh the schema
            MetadataManager.ActFwk.Fields.RefreshSchema(True)
            For Each ct As CustomTable In MetadataManager.CTM.CustomTables
                ct.RefreshFieldsLists(False)
                'after you refresh the table list, let's set the related fields on each table
                'that is necessary to support related fields options.
                ct.RefreshRelatedFields()
            Next

        Catch ex As Exception
            If Not ex.StackTrace.Contains("OnSchemaChanged") Then
                Log.WriteToLog("Error Refreshing Schema", ex, Log.DiagnosticLevel.ErrorLog)
            End If
        End Try

        Globals.ShowUpdatingForm = False
    End Sub

#End Region

#Region "ComboBox Methods"

    ''' <summary>
    ''' Rebuilds the combo box from scratch. It runs from the constructor and after a table is
    ''' added, edited or deleted, so the table list matches the metadata.
    ''' </summary>
    Private Sub LoadTableList()

        'Set table drop down
        cboTable.DisplayMember = "EntityName"

        'Set table drop down
        cboTable.Items.Clear()

        ' The main entities are listed only when Ctrl is held at the moment of this call, and
        ' always ahead of the custom tables. Example: with Ctrl held and two custom tables, the
        ' main entities come first and the two tables last; without Ctrl only the two tables
        ' appear.
        If Control.ModifierKeys = Keys.Control Then
            For Each item As ACTEntity In MetadataManager.ATM.ACTMainEntities
                cboTable.Items.Add(item)
            Next
        End If

        For Each item As CustomTable In MetadataManager.CTM.CustomTables
            cboTable.Items.Add(item)
        Next


        ' Selecting index 0 raises SelectedIndexChanged, which rebinds the grid. With no tables
        ' the grid is simply cleared.
        If cboTable.Items.Count > 0 Then
            cboTable.SelectedIndex = 0
        Else
            grdFields.DataSource = Nothing
            grdFields.DataBind()
        End If

        ' Per-field links stay off until a grid row selection turns them on in
        ' grdFields_AfterSelectChange.
        lnkDeleteField.Enabled = False
        lnkEditField.Enabled = False
        lnkFieldSecurity.Enabled = False

    End Sub

#End Region

#Region "Grid Methods"

    ''' <summary>
    ''' Builds the grid band layout, one column per Field property, with keys that must match those
    ''' property names. Only four columns show, in this order: Display Name (1), Field Type (2),
    ''' Alias (3) and Full Name (4). Every other column is hidden at positions 0 and 5 to 43.
    ''' UpdateFields calls this before each bind.
    ''' </summary>
    Private Sub SetColumns()
        Dim sb As New Infragistics.Win.UltraWinGrid.UltraGridBand("FieldDescriptors", -1)

        '**************  Un-used columns

        'CustomTable
        Dim CustomTable As New Infragistics.Win.UltraWinGrid.UltraGridColumn("CustomTable")
        ' Position 0 is taken by a hidden column, so the first visible column is Display Name at
        ' position 1.
        CustomTable.Header.VisiblePosition = 0
        CustomTable.Hidden = True

        'FieldDescriptor
        Dim FieldDescriptor As New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldDescriptor")
        FieldDescriptor.Header.VisiblePosition = 5
        FieldDescriptor.Hidden = True

        'Field
        Dim Field As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Field.Header.VisiblePosition = 6
        Field.Hidden = True

        'Relationship
        Dim Relationship As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Relationship")
        Relationship.Header.VisiblePosition = 7
        Relationship.Hidden = True

        'LookupTableName
        Dim LookupTableName As New Infragistics.Win.UltraWinGrid.UltraGridColumn("LookupTableName")
        LookupTableName.Header.VisiblePosition = 8
        LookupTableName.Hidden = True

        'FieldAlias
        Dim FieldAlias As New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldAlias")
        FieldAlias.Header.VisiblePosition = 3
        FieldAlias.Width = 147
        FieldAlias.Header.Caption = "Alias"

        'IsCustomField 
        Dim IsCustomField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCustomField")
        IsCustomField.Header.VisiblePosition = 9
        IsCustomField.Hidden = True

        'Name
        Dim Name As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Name")
        Name.Header.VisiblePosition = 4
        Name.Width = 200
        Name.Header.Caption = "Full Name"

        'DisplayName
        Dim DisplayName As New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        DisplayName.Header.VisiblePosition = 1
        DisplayName.Width = 134
        DisplayName.Header.Caption = "Display Name"
        ' UpdateFields looks up this key to sort the grid.
        DisplayName.Key = "DisplayName"

        'ACTFieldType
        Dim ACTFieldType As New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldType")
        ACTFieldType.Header.VisiblePosition = 2
        ACTFieldType.Header.Caption = "Field Type"

        'IsLookupField
        Dim IsLookupField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLookupField")
        IsLookupField.Header.VisiblePosition = 10
        IsLookupField.Hidden = True

        'IsMemoField 
        Dim IsMemoField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsMemoField")
        IsMemoField.Header.VisiblePosition = 11
        IsMemoField.Hidden = True

        'IsBooleanField
        Dim IsBooleanField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBooleanField")
        IsBooleanField.Header.VisiblePosition = 12
        IsBooleanField.Hidden = True

        'IsContactField
        Dim IsContactField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsContactField")
        IsContactField.Header.VisiblePosition = 13
        IsContactField.Hidden = True

        'IsCompanyField
        Dim IsCompanyField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCompanyField")
        IsCompanyField.Header.VisiblePosition = 14
        IsCompanyField.Hidden = True

        'IsGroupField
        Dim IsGroupField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsGroupField")
        IsGroupField.Header.VisiblePosition = 15
        IsGroupField.Hidden = True

        'IsActivityField
        Dim IsActivityField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsActivityField")
        IsActivityField.Header.VisiblePosition = 16
        IsActivityField.Hidden = True

        'DropdownAttribute
        Dim DropdownAttribute As New Infragistics.Win.UltraWinGrid.UltraGridColumn("DropdownAttribute")
        DropdownAttribute.Header.VisiblePosition = 17
        DropdownAttribute.Hidden = True

        'HasDropdown
        Dim HasDropdown As New Infragistics.Win.UltraWinGrid.UltraGridColumn("HasDropdown")
        HasDropdown.Header.VisiblePosition = 18
        HasDropdown.Hidden = True

        'MaxLength
        Dim MaxLength As New Infragistics.Win.UltraWinGrid.UltraGridColumn("MaxLength")
        MaxLength.Header.VisiblePosition = 19
        MaxLength.Hidden = True

        'DefaultValue
        Dim DefaultValue As New Infragistics.Win.UltraWinGrid.UltraGridColumn("DefaultValue")
        DefaultValue.Header.VisiblePosition = 20
        DefaultValue.Hidden = True

        'PrecisionLeft
        Dim PrecisionLeft As New Infragistics.Win.UltraWinGrid.UltraGridColumn("PrecisionLeft")
        PrecisionLeft.Header.VisiblePosition = 21
        PrecisionLeft.Hidden = True

        'PrecisionRight
        Dim PrecisionRight As New Infragistics.Win.UltraWinGrid.UltraGridColumn("PrecisionRight")
        PrecisionRight.Header.VisiblePosition = 22
        PrecisionRight.Hidden = True

        'ComponentType 
        Dim ComponentType As New Infragistics.Win.UltraWinGrid.UltraGridColumn("ComponentType")
        ComponentType.Header.VisiblePosition = 23
        ComponentType.Hidden = True

        'IsReadOnly
        Dim IsReadOnly As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsReadOnly")
        IsReadOnly.Header.VisiblePosition = 24
        IsReadOnly.Hidden = True

        'PropertyType
        Dim PropertyType As New Infragistics.Win.UltraWinGrid.UltraGridColumn("PropertyType")
        PropertyType.Header.VisiblePosition = 25
        PropertyType.Hidden = True

        'Converter
        Dim Converter As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Converter")
        Converter.Header.VisiblePosition = 26
        Converter.Hidden = True

        'IsLocalizable
        Dim IsLocalizable As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLocalizable")
        IsLocalizable.Header.VisiblePosition = 27
        IsLocalizable.Hidden = True

        'SerializationVisibility
        Dim SerializationVisibility As New Infragistics.Win.UltraWinGrid.UltraGridColumn("SerializationVisibility")
        SerializationVisibility.Header.VisiblePosition = 28
        SerializationVisibility.Hidden = True

        'SupportsChangeEvents
        Dim SupportsChangeEvents As New Infragistics.Win.UltraWinGrid.UltraGridColumn("SupportsChangeEvents")
        SupportsChangeEvents.Header.VisiblePosition = 29
        SupportsChangeEvents.Hidden = True

        'Attributes
        Dim Attributes As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Attributes")
        Attributes.Header.VisiblePosition = 30
        Attributes.Hidden = True

        'Category
        Dim Category As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Category")
        Category.Header.VisiblePosition = 31
        Category.Hidden = True

        'Description
        Dim Description As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Description")
        Description.Header.VisiblePosition = 32
        Description.Hidden = True

        'IsBrowsable
        Dim IsBrowsable As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBrowsable")
        IsBrowsable.Header.VisiblePosition = 33
        IsBrowsable.Hidden = True

        'DesignTimeOnly 
        Dim DesignTimeOnly As New Infragistics.Win.UltraWinGrid.UltraGridColumn("DesignTimeOnly")
        DesignTimeOnly.Header.VisiblePosition = 34
        DesignTimeOnly.Hidden = True

        'Script
        Dim Script As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Script")
        Script.Header.VisiblePosition = 35
        Script.Hidden = True

        'Entity
        Dim Entity As New Infragistics.Win.UltraWinGrid.UltraGridColumn("Entity")
        Entity.Header.VisiblePosition = 36
        Entity.Hidden = True

        'AllowBlank
        Dim AllowBlank As New Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowBlank")
        AllowBlank.Header.VisiblePosition = 37
        AllowBlank.Hidden = True

        'IsTracked
        Dim IsTracked As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsTracked")
        IsTracked.Header.VisiblePosition = 38
        IsTracked.Hidden = True

        'IsOpportunityField
        Dim IsOpportunityField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsOpportunityField")
        IsOpportunityField.Header.VisiblePosition = 39
        IsOpportunityField.Hidden = True

        'ParentEntityname
        Dim ParentEntityname As New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentEntityname")
        ParentEntityname.Header.VisiblePosition = 40
        ParentEntityname.Hidden = True

        'IsRelatedEntityField
        Dim IsRelatedEntityField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsRelatedEntityField")
        IsRelatedEntityField.Header.VisiblePosition = 41
        IsRelatedEntityField.Hidden = True

        'FullDisplayName
        Dim FullDisplayName As New Infragistics.Win.UltraWinGrid.UltraGridColumn("FullDisplayName")
        FullDisplayName.Header.VisiblePosition = 42
        FullDisplayName.Hidden = True

        'IsIdField
        Dim IsIdField As New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsIdField")
        IsIdField.Header.VisiblePosition = 43
        IsIdField.Hidden = True

        'Register field descriptor columns
        sb.Columns.AddRange(New Object() {CustomTable, FieldDescriptor, Field, Relationship, LookupTableName, FieldAlias, IsCustomField, Name, DisplayName, ACTFieldType, IsLookupField, IsMemoField, IsBooleanField, IsContactField, IsCompanyField, IsGroupField, IsActivityField, DropdownAttribute, HasDropdown, MaxLength, DefaultValue, PrecisionLeft, PrecisionRight, ComponentType, IsReadOnly, PropertyType, Converter, IsLocalizable, SerializationVisibility, SupportsChangeEvents, Attributes, Category, Description, IsBrowsable, DesignTimeOnly, Script, Entity, AllowBlank, IsTracked, IsOpportunityField, ParentEntityname, IsRelatedEntityField, FullDisplayName, IsIdField})

        ' The band is registered through BandsSerializer ahead of the DataBind in UpdateFields.
        grdFields.DisplayLayout.BandsSerializer.Add(sb)

    End Sub

    ''' <summary>
    ''' With a table selected, resets the columns and binds the grid. A custom table without
    ''' ViewEntity permission gets an empty list. Any other entry gets its non-related fields,
    ''' sorted ascending by display name. With nothing selected, every table and field link is
    ''' disabled.
    ''' </summary>
    Private Sub UpdateFields()

        If cboTable.SelectedIndex > -1 Then

            SetColumns()

            ' The CustomTable property is Nothing for entries that are not CustomTable, so those
            ' entries skip the ViewEntity check.
            If Me.CustomTable IsNot Nothing AndAlso Not Me.CustomTable.CanI(MetaDataManager.EntityPermissions.ViewEntity) Then
                grdFields.DataSource = New List(Of WelvoVia.Designer.Field)
                grdFields.DataBind()
            Else
                Fields = DirectCast(cboTable.SelectedItem, ACTEntity).FieldDescriptors

                'Filter out before we bind it
                Dim FilteredList As New List(Of Field)

                ' Example: an entity with 10 descriptors, 3 of them related-entity fields, shows 7
                ' rows, while Fields still holds all 10.
                For Each f As Field In Fields
                    If f.IsRelatedEntityField = False Then
                        FilteredList.Add(f)
                    End If
                Next
                'Bind field data
                grdFields.DataSource = FilteredList
                grdFields.DataBind()

            End If



            'Set sort order to display names
            grdFields.DisplayLayout.Bands(0).SortedColumns.Add(grdFields.DisplayLayout.Bands(0).Columns("DisplayName"), False, False)

        Else
            lnkAddField.Enabled = False
            lnkEditField.Enabled = False
            lnkDeleteField.Enabled = False
            lnkFieldSecurity.Enabled = False
            lnkEditTable.Enabled = False
            lnkDeleteTable.Enabled = False

        End If

    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Also called directly with Nothing arguments after the relationship and lock dialogs, to
    ''' refresh the grid and links. Links set first from the entry type are overridden below by
    ''' custom-table permissions.
    ''' </summary>
    Private Sub cboTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTable.SelectedIndexChanged

        UpdateFields()
        If cboTable.SelectedItem Is Nothing Then Return

        ' Example: selecting the built-in Company entry enables the exit-field script link; an
        ' entry with any display name outside these four disables it.
        Select Case DirectCast(cboTable.SelectedItem, ACTEntity).DisplayName
            Case "Contact", "Company", "Group", "Opportunity"
                lnkExitFieldScript.Enabled = True

            Case Else
                lnkExitFieldScript.Enabled = False

        End Select

        'The view tables
        If cboTable.SelectedItem.GetType().Name = "ACTTable" Then
            lnkAddField.Enabled = False
        Else
            lnkAddField.Enabled = True
        End If

        'Set lables
        lblInfo.Text = "Create a new field or double click on a field from the list to edit."

        ' For custom tables, permissions replace the add-field value set above and decide the
        ' table and relationship links; other entries keep their earlier link states.
        If Me.CustomTable IsNot Nothing Then
            lnkAddField.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.CreateField)
            lnkEditField.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.EditField)
            lnkDeleteField.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.DeleteField)

            lnkEditTable.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.EditTable)
            lnkDeleteTable.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.DeleteTable)

            lnkDefineRelationships.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.EditRelationship)

        End If

        ' Preselects the first row so the edit, delete and security links act on it without a
        ' click.
        If grdFields.Rows.Count > 0 Then
            grdFields.Rows(0).Selected = True
        End If

        ' Every entry not named ACTTable is treated as a CustomTable here. A disabled table
        ' replaces the info text with its reason.
        If cboTable.SelectedItem.GetType().Name <> "ACTTable" Then
            Dim ct As CustomTable = DirectCast(Me.ACTEntity, CustomTable)
            If ct.IsDisabled Then
                lblInfo.Text = "This item is disabled.  The reason given is: " & ct.DisabledReason
            End If

        End If


    End Sub

    ''' <summary>
    ''' The getter returns the combo's selected entry. The setter selects the first entry with the
    ''' same DisplayName; if none matches, the selection stays as it was.
    ''' </summary>
    Public Property ACTEntity() As ACTEntity
        Get
            Return CType(cboTable.SelectedItem, ACTEntity)
        End Get
        Set(ByVal value As ACTEntity)
            For Each item As ACTEntity In cboTable.Items
                If value.DisplayName = item.DisplayName Then
                    cboTable.SelectedItem = item
                    Exit For
                End If
            Next
        End Set
    End Property


    ''' <summary>
    ''' TryCast makes the getter return Nothing for entries that are not CustomTable, and the
    ''' permission checks elsewhere rely on that Nothing to skip themselves.
    ''' </summary>
    Public Property CustomTable() As CustomTable
        Get
            Return TryCast(cboTable.SelectedItem, CustomTable)
        End Get
        Set(ByVal value As CustomTable)
            For Each item As ACTEntity In cboTable.Items
                If cboTable.SelectedItem.GetType().Name <> "ACTTable" Then
                    If value.DisplayName = item.DisplayName Then
                        cboTable.SelectedItem = item
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' The Field bound to the first selected grid row, or Nothing when no row is selected.
    ''' </summary>
    Private ReadOnly Property Field() As Field
        Get
            If grdFields.Selected.Rows.Count > 0 Then
                Return DirectCast(grdFields.Selected.Rows(0).ListObject, Field)
            Else
                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Field links are enabled only for a row whose underlying Field is set and that has no
    ''' Relationship, and then only as the custom table's permissions allow. Field security follows
    ''' the EditField permission. On a non-custom entry a valid row leaves the links unchanged.
    ''' </summary>
    Private Sub grdFields_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles grdFields.AfterSelectChange

        If Me.Field IsNot Nothing AndAlso Me.Field.Field IsNot Nothing AndAlso Me.Field.Relationship Is Nothing Then
            If Me.CustomTable IsNot Nothing Then
                lnkEditField.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.EditField)
                lnkDeleteField.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.DeleteField)
                lnkFieldSecurity.Enabled = Me.CustomTable.CanI(MetaDataManager.EntityPermissions.EditField)
            End If

        Else
            lnkEditField.Enabled = False
            lnkDeleteField.Enabled = False
            lnkFieldSecurity.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Opens the field wizard only when all of these hold: a custom table with EditField
    ''' permission, a selected row with an underlying Field, and a field type that is neither
    ''' Activity nor Opportunity. Also reached from lnkEditField with Nothing arguments, which this
    ''' handler never reads.
    ''' </summary>
    Private Sub grdFields_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles grdFields.DoubleClickRow

        If Me.CustomTable IsNot Nothing Then

            If Me.CustomTable.CanI(MetaDataManager.EntityPermissions.EditField) Then
                If Me.Field IsNot Nothing AndAlso Me.Field.Field IsNot Nothing AndAlso Me.Field.ACTFieldType <> MetaDataManager.FieldDataTypes.Activity AndAlso Me.Field.ACTFieldType <> MetaDataManager.FieldDataTypes.Opportunity Then

                    Dim fw As New FieldWizard(MetadataManager)
                    ' An exact type match is required, so an entry whose type only derives from
                    ' CustomTable opens no wizard; the wizard is disposed either way.
                    If cboTable.SelectedItem.GetType Is GetType(CustomTable) Then
                        fw.CustomTable = DirectCast(cboTable.SelectedItem, CustomTable)
                        fw.Field = DirectCast(grdFields.Selected.Rows(0).ListObject, Field)
                        fw.ShowDialog(Me)
                        ' Rebinding shows the edits made in the wizard.
                        grdFields.DataBind()
                    End If
                    fw.Dispose()
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' The wizard runs against the selected table, and UpdateFields then rebuilds the grid whether
    ''' or not a field was added.
    ''' </summary>
    Private Sub lnkAddField_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAddField.LinkClicked

        Dim frm As New FieldWizard(MetadataManager)
        frm.CustomTable = DirectCast(cboTable.SelectedItem, CustomTable)
        frm.ShowDialog(Me)
        frm.Dispose()
        UpdateFields()

    End Sub

    Private Sub lnkDeleteField_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeleteField.LinkClicked

        ' Nothing happens without a selected row and a Yes answer.
        If Me.Field IsNot Nothing AndAlso MsgBox("This action cannot be undone.  Are you sure you want to delete this field?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            Globals.ShowUpdatingForm = True
            ' The delete goes through the field's own CustomTable, not through the combo
            ' selection.
            Me.Field.CustomTable.DeleteField(Me.Field)
            UpdateFields()
            Globals.ShowUpdatingForm = False
        End If

    End Sub

    ''' <summary>
    ''' The dialog receives the inner fld.Field, not the grid's Field wrapper, and nothing opens
    ''' when either is Nothing.
    ''' </summary>
    Private Sub lnkFieldSecurity_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFieldSecurity.LinkClicked

        If grdFields.Selected.Rows.Count > 0 Then

            If grdFields.Selected.Rows(0).ListObject IsNot Nothing Then
                Dim fld As Field = DirectCast(grdFields.Selected.Rows(0).ListObject, Field)

                If fld.Field IsNot Nothing Then
                    Dim fs As New FieldSecurity(MetadataManager)
                    fs.Field = fld.Field
                    fs.ShowDialog(Me)
                    fs.Dispose()
                End If
            End If

        End If

    End Sub

    Private Sub lnkExitFieldScript_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkExitFieldScript.LinkClicked

        ' Without the scripting feature the user is told it is unavailable, and no script is
        ' created.
        If Not MetadataManager.ContainsFeature(Globals.Features.Scripting) Then
            Globals.FeatureNotAvailable()
            Return
        End If

        If grdFields.Selected.Rows.Count > 0 Then
            If grdFields.Selected.Rows(0).ListObject IsNot Nothing Then
                Dim fld As Field = DirectCast(grdFields.Selected.Rows(0).ListObject, Field)

                Dim s As New ScriptEditor(MetadataManager)
                ' A field without a script gets a new one with the ExitField trigger. It is added
                ' to the ScriptManager before the editor opens, so it stays registered even if the
                ' editor is closed without changes.
                If fld.Script Is Nothing Then
                    Dim script As New Scripting.Script(MetadataManager)
                    script.Field = fld
                    script.TriggerEvent = Scripting.ScriptManager.Events.ExitField
                    MetadataManager.ScriptManager.AddScript(script)
                    s.Script = script
                Else
                    s.Script = fld.Script
                End If
                s.ShowDialog(Me)
                s.Dispose()

            End If
        End If

    End Sub

    ''' <summary>
    ''' The table list is reloaded only when the wizard returns OK.
    ''' </summary>
    Private Sub lnkAddTable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAddTable.LinkClicked

        Dim frm As New TableWizard(MetadataManager)
        If frm.ShowDialog(Me) = DialogResult.OK Then
            LoadTableList()
        End If
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Two confirmations are needed. The dialog is disabled while the table is deleted by name, and
    ''' the reloaded list then selects the first remaining entry.
    ''' </summary>
    Private Sub lnkDeleteTable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeleteTable.LinkClicked

        Dim t As CustomTable = DirectCast(Me.ACTEntity, CustomTable)
        If t IsNot Nothing Then
            If MsgBox("WARNING: Deleting this table (" & t.DisplayName & ") will also erase all data stored in this table along with all calculations, relationships and screens associated with this table.  This process cannot be undone.  Are you sure that you want to delete this table?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                If MsgBox("This action cannot be undone.  Are you sure you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    Globals.ShowUpdatingForm = True
                    Me.Enabled = False
                    MetadataManager.CTM.DeleteTable(t.Name)
                    LoadTableList()
                    Me.Enabled = True
                    Globals.ShowUpdatingForm = False
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the table wizard on the selected table; the list is reloaded only on OK.
    ''' </summary>
    Private Sub lnkEditTable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEditTable.LinkClicked

        Dim frm As New TableWizard(MetadataManager)
        frm.CustomTable = DirectCast(Me.ACTEntity, CustomTable)
        If frm.ShowDialog(Me) = DialogResult.OK Then
            LoadTableList()
        End If
        frm.Dispose()

    End Sub

    Private Sub lnkEditField_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEditField.LinkClicked
        ' Reuses the double-click path, which needs no arguments.
        grdFields_DoubleClickRow(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Closes this dialog first, which runs DefineFields_Closing and DefineFields_Closed to unlock,
    ''' refresh and save. DoEvents lets that close finish before the screen designer opens.
    ''' </summary>
    Private Sub lnkDesignScreens_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDesignScreens.LinkClicked

        Me.Visible = False
        Me.Close()
        System.Windows.Forms.Application.DoEvents()

        Dim ds As New DefineScreens(MetadataManager)
        ' The table is preselected only when the entry's type is exactly CustomTable.
        If cboTable.SelectedItem IsNot Nothing AndAlso cboTable.SelectedItem.GetType Is GetType(CustomTable) Then
            ds.SetTable(CType(cboTable.SelectedItem, CustomTable).Name)
        End If

        ds.ShowDialog()
        ds.Dispose()

    End Sub

    Private Sub lnkDefineRelationships_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDefineRelationships.LinkClicked

        ' The selected entry's name preselects the table in the relationships dialog.
        Dim frm As New DefineRelationships(MetadataManager)
        If cboTable.SelectedItem IsNot Nothing Then
            frm.SetTable(CType(cboTable.SelectedItem, CustomTable).Name)
        End If
        frm.ShowDialog(Me)
        frm.Dispose()


        ' Re-running the selection handler refreshes the grid and the permission-driven links
        ' after relationships change.
        cboTable_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub lnkImportSchema_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkImportSchema.LinkClicked

        ' The import is handed over to UIHelper.
        Dim h As New UIHelper(MetadataManager)
        h.ImportSchema()

    End Sub

    Private Sub lnkExportSchema_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkExportSchema.LinkClicked

        ' Opens the schema export dialog modally and disposes it afterwards.
        Dim frm As New ExportSchema(MetadataManager)
        frm.ShowDialog(Me)
        frm.Dispose()

    End Sub

    Private Sub lnkTabsViews_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkTabsViews.LinkClicked

        ' Opens the QuickView dialog modally and disposes it afterwards.
        Dim frm As New QuickView(MetadataManager)
        frm.ShowDialog(Me)
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the lock dialog for the selected entry. On OK the selection handler runs again so the
    ''' links reflect the new lock state.
    ''' </summary>
    Private Sub lnkLockTable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLockTable.LinkClicked

        Dim l As New LockItem
        l.Item = Me.ACTEntity
        If l.ShowDialog = DialogResult.OK Then
            cboTable_SelectedIndexChanged(Nothing, Nothing)
        End If
        l.Dispose()
    End Sub
End Class
