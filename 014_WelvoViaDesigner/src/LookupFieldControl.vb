' Shows one lookup field of a custom sub-entity as an underlined text box with a button beside it,
' and lets the user view, pick or clear the record the field points to. The constructor binds the
' inner text control to the framework, the entity list and the field descriptor, then fills the
' display through SetLookupFieldValues and SetActivityFieldFormat. The button and double-click
' handlers branch on FieldType. Contacts, companies and groups get picker dialogs, activities and
' opportunities get context menus, URL fields get a file dialog, and other lookups use LookupForm.
' A chosen ID is written through Value, the display is refreshed, and OnExitField is raised. Field
' and CustomEntity come from the base class and are shared by every handler. CleanUp must come
' last, because it sets the inner controls to Nothing.
Imports Act.Framework
Imports Act.Framework.MetaData
Imports Act.UI.PickList
Imports Act.UI.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.MutableEntities
Imports Act.Framework.CustomEntities
Imports Act.Framework.Opportunities
Imports Act.Framework.Activities
Imports Act.UI.GroupCompanyPicker

''' <summary>
''' Field, CustomEntity, FieldType, MetadataManager, OnExitField, OnClicked and OnMouseMoved are
''' used through the base class, which receives the field, layout item and entity in the constructor
''' below.
''' </summary>
Public Class LookupFieldControl
    Inherits BaseFieldControl

#Region "Constructors"

    ''' <summary>
    ''' Passes Nothing for field, layout item and entity and only builds the designer components, so
    ''' none of the framework wiring or CtrlActivator hookup in the other constructor happens.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing, Nothing, Nothing)
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Field As Field, _
                     ByVal ControlItem As WelvoVia.Designer.Layout.ControlItem, _
                     ByVal CustomEntity As CustomSubEntity, _
                    ByVal CustomEntityList As CustomEntityList(Of CustomSubEntity))
        ' The base call must come first so Field and CustomEntity are set before anything below
        ' reads them, and InitializeComponent must run before txtText and txtTextBox are touched.
        MyBase.New(Field, ControlItem, CustomEntity)
        InitializeComponent()

        ' Kept only for the read-only CustomEntityList property; it is also handed to txtText two
        ' lines down.
        _CustomEntityList = CustomEntityList
        ' txtText is given the framework, entity list, current record and field descriptor before
        ' SetLookupFieldValues runs, because that method reads txtText.TextBoxBase.Text for
        ' activity and opportunity fields.
        txtText.SetFramework(MetadataManager.ActFwk)
        txtText.BorderStyle = BorderStyle.Fixed3D
        txtText.CustomEntityList = CustomEntityList
        txtText.SetPosition(CustomEntity)
        txtText.CustomFieldDescriptor = Field.FieldDescriptor
        SetLookupFieldValues()
        ' Must follow SetLookupFieldValues: that call resets the font to regular or underline, and
        ' this one then applies strikeout to a cleared activity.
        SetActivityFieldFormat()

        ' A column with no access or read-only access disables the text box, and
        ' txtTextBox_EnabledChanged then disables btnExtra as well, so the user can neither pick
        ' nor double-click-edit through the button.
        If Not Field Is Nothing AndAlso Not Field.Field Is Nothing AndAlso _
            (Field.Field.AccessType = Column.AccessTypeNum.NoAccess OrElse _
             Field.Field.AccessType = Column.AccessTypeNum.ReadOnly) Then
            InputControl.Enabled = False
        End If

        ' Clicks and mouse moves caught by the activator over txtTextBox are forwarded to the base
        ' OnClicked and OnMouseMoved; CleanUp removes exactly these two handlers.
        Me.CtrlActivator = New CtrlActivator(Me, txtTextBox)
        AddHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler Me.CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' This method will be called by the container whenever it decides to clean up its resources.
    ''' </summary>
    ''' <remarks>
    ''' <para>The management of the resources used by an instance of the control is the responsibilty of
    ''' both the hosting container and the control itself. The basic rule is, that the container OWNS
    ''' the control, which implies that the container is responsible for cleaning up the control.</para>
    ''' <para>The container will call this method to signal to the control that it needs to clean up all
    ''' resources and event handlers that it may have hooked onto. In turn, this control also should
    ''' clean up all objects and event handlers that has been created (and hooked onto) by the controls
    ''' it holds.</para>
    ''' </remarks>
    Public Overrides Sub CleanUp()
        ' Base cleanup runs first. The RemoveHandler calls use the same AddressOf targets as the
        ' constructor, so the same delegates are detached.
        MyBase.CleanUp()
        'Do the unhook of the event handlers etc...
        RemoveHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        RemoveHandler Me.CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved

        'Do cleanup or Dispose()
        btnExtra.Image.Dispose()
        ' After these disposals the fields are set to Nothing, so any later use of InputControl,
        ' TotalWidth, TotalHeight or ExtraButtonVisible on this instance would fail; CleanUp has
        ' to be the last call the container makes.
        txtText.Dispose()
        txtTextBox.Dispose()

        'Set all object references to nothing
        btnExtra = Nothing
        txtText = Nothing
        txtTextBox = Nothing
    End Sub

    ''' <summary>
    ''' Relays the activator's click to the base class with the original sender, so the container
    ''' sees it as a click on this field control.
    ''' </summary>
    Private Sub CtrlActivator_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnClicked(sender, e)
    End Sub

    Private Sub CtrlActivator_MouseMoved(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.OnMouseMoved(sender, e)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Assigned once in the full constructor and never replaced; it stays Nothing when the
    ''' parameterless constructor is used.
    ''' </summary>
    Private _CustomEntityList As CustomEntityList(Of CustomSubEntity)
    Public ReadOnly Property CustomEntityList() As CustomEntityList(Of CustomSubEntity)
        Get
            Return _CustomEntityList
        End Get
    End Property

    ''' <summary>
    ''' Callers that enable, disable or write text through InputControl are acting on txtTextBox,
    ''' the visible display box, not on txtText.
    ''' </summary>
    Public Overrides ReadOnly Property InputControl() As System.Windows.Forms.Control
        Get
            Return txtTextBox
        End Get
    End Property

    ''' <summary>
    ''' Sums the three parts laid out side by side, e.g. label 100, text box 150 and button 20 give
    ''' 270.
    ''' </summary>
    Public Overrides ReadOnly Property TotalWidth() As Integer
        Get
            Return lblLabel.Width + txtTextBox.Width + btnExtra.Width
        End Get
    End Property

    ''' <summary>
    ''' Only the text box height counts; the label and button are assumed to fit within it.
    ''' </summary>
    Public Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return txtTextBox.Height
        End Get
    End Property

    Public Overrides Property FieldBackColor() As System.Drawing.Color
        Get
            Return txtTextBox.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Guarded because CleanUp sets txtTextBox to Nothing and the container may still push
            ' a colour afterwards.
            If Not txtTextBox Is Nothing Then
                txtTextBox.BackColor = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Label() As System.Windows.Forms.Control
        Get
            Return lblLabel
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the field on the current CustomEntity. The getter clears the field's cache
    ''' first so it returns the stored string, not a stale one, and returns "" when there is no
    ''' field or entity. The setter silently does nothing in that case. Pickers below store record
    ''' IDs as strings through this property.
    ''' </summary>
    Public Property Value() As Object
        Get
            If Not Field Is Nothing AndAlso Not CustomEntity Is Nothing Then
                Field.ClearCachedData()
                Return Field.GetValue(CustomEntity).ToString()
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            If Not Field Is Nothing AndAlso Not CustomEntity Is Nothing Then
                Field.SetValue(CustomEntity, value)
            End If
        End Set
    End Property

#End Region

#Region "Public Methods & Events"
    ''' <summary>
    ''' Double-click opens the referenced record instead of editing text; the branch is chosen by
    ''' FieldType, and only the final branch depends on the box showing text.
    ''' </summary>
    Private Sub txtTextBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtTextBox.DoubleClick
        If Me.FieldType = FieldTypes.Contact Then
            Try
                Dim theContactList As ContactList
                ' An association field reads the records linked to the entity. Any other field
                ' stores an ID string that Field.Item resolves, and it is wrapped into a one-item
                ' list. Only the first item is shown, and any exception is swallowed so a failed
                ' lookup does nothing.
                If Me.Field.IsContactField Then
                    theContactList = CustomEntity.GetContacts(Nothing)
                Else
                    Dim theID As String = Me.Field.FieldDescriptor.GetValue(Me.CustomEntity)
                    theContactList = MetadataManager.ActFwk.Contacts.GetContactAsContactList(CType(Me.Field.Item(theID), Contact))
                End If

                If Not theContactList Is Nothing AndAlso theContactList.Count > 0 Then
                    ' When no UI object is available the double-click does nothing even if a
                    ' contact was found.
                    If Not MetadataManager.ActUI Is Nothing Then
                        MetadataManager.ActUI.UIContactManager.ShowContact(theContactList(0))
                        MetadataManager.ActUI.UIContactManager.ShowDetailView()
                    End If
                End If
            Catch
            End Try
        ElseIf Me.FieldType = FieldTypes.Company Then
            Try
                Dim theCompanyList As CompanyList
                If Me.Field.IsCompanyField Then
                    theCompanyList = CustomEntity.GetCompanies(Nothing)
                Else
                    Dim theID As String = Me.Field.FieldDescriptor.GetValue(Me.CustomEntity)
                    theCompanyList = MetadataManager.ActFwk.Companies.GetCompanyAsCompanyList(DirectCast(Me.Field.Item(theID), Company))
                End If

                If Not theCompanyList Is Nothing AndAlso theCompanyList.Count > 0 Then
                    If Not MetadataManager.ActUI Is Nothing Then
                        MetadataManager.ActUI.UICompanyManager.ShowCompany(theCompanyList(0))
                        MetadataManager.ActUI.UICompanyManager.ShowDetailView()
                    End If
                End If
            Catch
            End Try
        ElseIf Me.FieldType = FieldTypes.Group Then
            ' Same pattern as contacts and companies but without a Try, so a failure resolving the
            ' stored group ID leaves this handler with an exception.
            Dim theGroupList As GroupList
            If Me.Field.IsGroupField Then
                theGroupList = CustomEntity.GetGroups(Nothing)
            Else
                Dim theID As String = Me.Field.FieldDescriptor.GetValue(Me.CustomEntity)
                theGroupList = MetadataManager.ActFwk.Groups.GetGroupAsGroupList(DirectCast(Me.Field.Item(theID), Group))
            End If

            If Not theGroupList Is Nothing AndAlso theGroupList.Count > 0 Then
                If Not MetadataManager.ActUI Is Nothing Then
                    MetadataManager.ActUI.UIGroupManager.ShowGroup(theGroupList(0))
                    MetadataManager.ActUI.UIGroupManager.ShowDetailView()
                End If
            End If
        ElseIf Me.FieldType = FieldTypes.Activity Then
            Dim theID As String = Me.Field.FieldDescriptor.GetValue(Me.CustomEntity)
            ' Only a non-empty stored ID is opened; after the edit dialog returns OK the text and
            ' the strikeout or underline style are refreshed to reflect changes made in the
            ' dialog.
            If Not theID Is Nothing AndAlso theID.Length > 0 Then
                If MetadataManager.ActUI.UIActivityManager.EditActivity(DirectCast(Me.Field.Item(theID), Activity), False) = DialogResult.OK Then
                    SetLookupFieldValues()
                    SetActivityFieldFormat()
                End If
            End If
        ElseIf Me.FieldType = FieldTypes.Opportunity Then
            ' The stored value is resolved straight to an Opportunity and shown, and the display
            ' text is refreshed afterwards whatever the user did in the opportunity view.
            Dim Opportunity As Opportunity = DirectCast(Field.Item(Field.FieldDescriptor.GetValue(Me.CustomEntity)), Opportunity)
            MetadataManager.ActUI.UIOpportunityManager.ShowOpportunity(Opportunity)
            SetLookupFieldValues()
        ElseIf InputControl.Text <> "" Then
            ' Generic lookup: the stored value must parse as a Guid, so a non-GUID value throws in
            ' the constructor of Guid and the swallow below makes the double-click a no-op.
            Dim CustomTable As CustomTable = MetadataManager.CTM.CustomTable(Field.LookupTableName)
            Try
                Dim theID As New Guid(Field.FieldDescriptor.GetValue(CustomEntity).ToString)
                ' Fetches the record with that ID from the lookup table's manager and opens it in
                ' the table's first screen form; an empty result opens nothing.
                Dim theSubEntityList As CustomEntityList(Of CustomSubEntity) = CustomTable.Manager.GetCustomEntitiesByID(Nothing, theID)
                If theSubEntityList.Count > 0 Then
                    'The selected item has been found in the subentity list
                    Dim theForm As SubEntityForm = CustomTable.Screens(0).EntityForm
                    theForm.Title = CustomTable.Screens(0).Name
                    theForm.SubEntityList = theSubEntityList
                    theForm.SubEntity = theSubEntityList(0)
                    theForm.Show()
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the field from the entity after clearing the cache, and styles the box as a link
    ''' when it has text. Every branch writes the same Field.GetValue string, so the shown text is
    ''' the field's string value for every field type. With no entity the box stays empty.
    ''' </summary>
    Public Sub SetLookupFieldValues()
        Field.ClearCachedData()

        ' Cleared up front so that a Nothing CustomEntity ends with an empty, regularly styled box
        ' rather than the previous record's text.
        txtTextBox.Text = ""
        If Not CustomEntity Is Nothing Then
            If FieldType = FieldTypes.Contact OrElse _
               FieldType = FieldTypes.Company OrElse _
               FieldType = FieldTypes.Group Then

                txtTextBox.Text = Field.GetValue(CustomEntity).ToString()
            ElseIf (FieldType = FieldTypes.Activity OrElse FieldType = FieldTypes.Opportunity) AndAlso txtText.TextBoxBase.Text <> "" Then
                txtTextBox.Text = Field.GetValue(CustomEntity).ToString()
            Else
                txtTextBox.Text = Field.GetValue(CustomEntity).ToString()
            End If
        End If

        ' Empty text gets the regular font and system text colour; any value is drawn underlined
        ' in blue as a link hinting at the double-click behaviour. A new Font is built from the
        ' current one, keeping family and size.
        If txtTextBox.Text = "" Then
            txtTextBox.Font = New Drawing.Font(txtTextBox.Font, FontStyle.Regular)
            txtTextBox.ForeColor = SystemColors.ControlText
        Else
            txtTextBox.Font = New Drawing.Font(txtTextBox.Font, FontStyle.Underline)
            txtTextBox.ForeColor = Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Overrides the underline set by SetLookupFieldValues with strikeout when the linked activity
    ''' is cleared, and restores underline otherwise; non-activity fields and a missing entity are
    ''' left untouched.
    ''' </summary>
    Private Sub SetActivityFieldFormat()
        If FieldType = FieldTypes.Activity AndAlso Me.CustomEntity IsNot Nothing Then
            Dim theID As String = Me.Field.FieldDescriptor.GetValue(Me.CustomEntity)
            Dim Activity As Activity = DirectCast(Me.Field.Item(theID), Activity)
            ' A stored ID that resolves to no activity leaves whatever font SetLookupFieldValues
            ' chose.
            If Not Activity Is Nothing Then
                If Activity.IsCleared Then
                    txtTextBox.Font = New Drawing.Font(txtTextBox.Font, FontStyle.Strikeout)
                Else
                    txtTextBox.Font = New Drawing.Font(txtTextBox.Font, FontStyle.Underline)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The button's action depends on FieldType: picker dialogs, context menus, a file dialog, or
    ''' LookupForm. Each completed pick ends by refreshing the display and raising OnExitField with
    ''' txtText as sender.
    ''' </summary>
    Private Sub btnExtra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExtra.Click
        If FieldType = FieldTypes.Contact Then
            ' Association field: the picker opens with the currently linked contacts. OK with
            ' nothing selected clears the links and saves, but only if something was linked;
            ' otherwise the selection replaces the links.
            If Field.IsContactField Then
                Dim cDlg As New ContactPickerDialog(MetadataManager.ActUI, Nothing, CustomEntity.GetContacts(Nothing))
                cDlg.TopMost = True
                If cDlg.ShowDialog(Me) = DialogResult.OK Then
                    If cDlg.SelectedContacts.Count = 0 Then
                        'we want to remove the associations
                        Dim contactList As ContactList = CustomEntity.GetContacts(Nothing)
                        If Not contactList Is Nothing AndAlso contactList.Count > 0 Then
                            CustomEntity.ClearContacts()
                            CustomEntity.Update()
                        End If
                    Else
                        CustomEntity.SetContacts(cDlg.SelectedContacts)
                    End If
                    'write string value to database and display the string value in the label
                    SetLookupFieldValues()
                    ' Raised only when the dialog returned OK; Cancel leaves both the entity and
                    ' the display unchanged.
                    OnExitField(txtText, e)
                End If
            Else
                ' ID field: the stored ID is resolved to preselect the current contact. An empty
                ' ID or a failed resolve leaves the list Nothing, so the picker opens with nothing
                ' selected.
                Dim strID As String = Field.FieldDescriptor.GetValue(CustomEntity)
                Dim theContactList As ContactList = Nothing
                If Not strID Is Nothing AndAlso strID.Length > 0 Then
                    Try
                        theContactList = MetadataManager.ActFwk.Contacts.GetContactAsContactList(CType(Me.Field.Item(strID), Contact))
                    Catch ex As Exception
                    End Try
                End If

                Dim cDlg As New ContactPickerDialog(MetadataManager.ActUI, Nothing, theContactList)
                cDlg.TopMost = True
                If cDlg.ShowDialog(Me) = DialogResult.OK Then
                    ' Exactly one selection stores its ID string. Two or more only show a message
                    ' and keep the old value, though the refresh and OnExitField below still run.
                    ' Zero selections store "".
                    If cDlg.SelectedContacts.Count > 0 Then
                        If cDlg.SelectedContacts.Count = 1 Then
                            Value = cDlg.SelectedContacts.Item(0).ID.ToString()
                            InputControl.Text = Value
                        Else
                            MsgBox("You can only select one Contact", MsgBoxStyle.Information)
                        End If
                    Else
                        'value was changed from indicated valued to null - stored empty text
                        Value = ""
                        InputControl.Text = ""
                    End If
                    'write string value to database and display the string value in the label
                    SetLookupFieldValues()
                    OnExitField(txtText, e)
                End If
            End If
        ElseIf FieldType = FieldTypes.Company Then
            ' Companies and groups share SelectGroupCompanyDialog; StartWithCompanies picks the
            ' page it opens on, and SelectedCompanies is seeded before ShowDialog so the current
            ' value appears preselected.
            Dim cDlg As New SelectGroupCompanyDialog(MetadataManager.ActFwk)
            cDlg.StartWithCompanies = True
            cDlg.TopMost = True
            If Me.Field.IsCompanyField Then
                cDlg.SelectedCompanies = CustomEntity.GetCompanies(Nothing)
                If cDlg.ShowDialog(Me) = DialogResult.OK Then
                    If cDlg.SelectedCompanies.Count = 0 Then
                        Dim CompanyList As CompanyList = CustomEntity.GetCompanies(Nothing)
                        If Not CompanyList Is Nothing AndAlso CompanyList.Count > 0 Then
                            CustomEntity.ClearCompanies()
                            CustomEntity.Update()
                        End If
                    Else
                        CustomEntity.SetCompanies(cDlg.SelectedCompanies)
                    End If
                    'write string value to database and display the string value in the label
                    SetLookupFieldValues()
                    OnExitField(txtText, e)
                End If
            Else
                Dim strID As String = Field.FieldDescriptor.GetValue(CustomEntity)
                Dim theCompanyList As CompanyList = Nothing
                If Not strID Is Nothing AndAlso strID.Length > 0 Then
                    ' Unlike the contact branch this resolve has no Try, so a stored ID that does
                    ' not resolve to a Company raises out of the click handler.
                    theCompanyList = MetadataManager.ActFwk.Companies.GetCompanyAsCompanyList(DirectCast(Me.Field.Item(strID), Company))
                End If

                cDlg.SelectedCompanies = theCompanyList
                If cDlg.ShowDialog(Me) = DialogResult.OK Then
                    ' Same one-selection rule as contacts: one company stores its ID, several only
                    ' warn, none stores "".
                    If cDlg.SelectedCompanies.Count > 0 Then
                        If cDlg.SelectedCompanies.Count = 1 Then
                            Value = cDlg.SelectedCompanies.Item(0).ID.ToString()
                            InputControl.Text = Value
                        Else
                            MsgBox("You can only select one Company", MsgBoxStyle.Information)
                        End If
                    Else
                        'value was changed from indicated valued to null - stored empty text
                        Value = ""
                        InputControl.Text = ""
                    End If
                    'write string value to database and display the string value in the label
                    SetLookupFieldValues()
                    OnExitField(txtText, e)
                End If
            End If
        ElseIf FieldType = FieldTypes.Group Then
            ' Group handling mirrors the company branch with the dialog opened on groups.
            Dim cDlg As New SelectGroupCompanyDialog(MetadataManager.ActFwk)
            cDlg.StartWithCompanies = False
            cDlg.TopMost = True
            If Me.Field.IsGroupField Then
                cDlg.SelectedGroups = CustomEntity.GetGroups(Nothing)
                If cDlg.ShowDialog(Me) = DialogResult.OK Then
                    If cDlg.SelectedGroups.Count = 0 Then
                        Dim GroupList As GroupList = CustomEntity.GetGroups(Nothing)
                        If Not GroupList Is Nothing AndAlso GroupList.Count > 0 Then
                            CustomEntity.ClearGroups()
                            CustomEntity.Update()
                        End If
                    Else
                        CustomEntity.SetGroups(cDlg.SelectedGroups)
                    End If
                    'write string value to database and display the string value in the label
                    SetLookupFieldValues()
                    OnExitField(txtText, e)
                End If
            Else
                Dim strID As String = Field.FieldDescriptor.GetValue(CustomEntity)
                Dim theGroupList As GroupList = Nothing
                ' An empty stored ID leaves the preselection Nothing, so the dialog starts with no
                ' group selected.
                If Not strID Is Nothing AndAlso strID.Length > 0 Then theGroupList = MetadataManager.ActFwk.Groups.GetGroupAsGroupList(DirectCast(Me.Field.Item(strID), Group))

                cDlg.SelectedGroups = theGroupList
                If cDlg.ShowDialog(Me) = DialogResult.OK Then
                    ' One group stores its ID, several only warn and keep the old value, none
                    ' stores "".
                    If cDlg.SelectedGroups.Count > 0 Then
                        If cDlg.SelectedGroups.Count = 1 Then
                            Value = cDlg.SelectedGroups.Item(0).ID.ToString()
                            InputControl.Text = Value
                        Else
                            MsgBox("You can only select one Group", MsgBoxStyle.Information)
                        End If
                    Else
                        'value was changed from indicated valued to null - stored empty text
                        Value = ""
                        InputControl.Text = ""
                    End If
                    'write string value to database and display the string value in the label
                    SetLookupFieldValues()
                    OnExitField(txtText, e)
                End If
            End If
        ElseIf FieldType = FieldTypes.Activity Then
            ' Create and lookup are always offered; Open and Clear are added only when the box
            ' shows a value, since both resolve the stored ID.
            Dim contextMnu As New ContextMenu
            contextMnu.MenuItems.Add("Create New Activity", AddressOf mnuCreateNewActivity_Click)
            contextMnu.MenuItems.Add("Select Activity From Lookup", AddressOf mnuLookupActivity_Click)
            If InputControl.Text <> "" Then
                contextMnu.MenuItems.Add("Open Activity", AddressOf mnuOpenActivity_Click)
                contextMnu.MenuItems.Add("Clear Activity", AddressOf mnuClearActivity_Click)
            End If
            ' The menu pops up at offset 4,4 inside the button that raised the click.
            contextMnu.Show(CType(sender, Control), New Point(4, 4))
        ElseIf FieldType = FieldTypes.Opportunity Then
            ' Both menus offer create and lookup; the second adds Open only when there is a value
            ' to open.
            If InputControl.Text = "" Then
                Dim contextmnu As New ContextMenu
                contextmnu.MenuItems.Add("Create a New Opportunity", AddressOf mnuCreateOpportunity_Click)
                contextmnu.MenuItems.Add("Select Opportunity From Lookup", AddressOf mnuLookupOpportunity_Click)
                contextmnu.Show(CType(sender, Control), New Point(4, 4))
            Else
                Dim contextmnu As New ContextMenu
                contextmnu.MenuItems.Add("Create a New Opportunity", AddressOf mnuCreateOpportunity_Click)
                contextmnu.MenuItems.Add("Select Opportunity From Lookup", AddressOf mnuLookupOpportunity_Click)
                contextmnu.MenuItems.Add("Open Opportunity", AddressOf mnuOpenOpportunity_Click)
                contextmnu.Show(CType(sender, Control), New Point(4, 4))
            End If
        ElseIf Field.ACTFieldType = MetaDataManager.FieldDataTypes.Url Then
            'If the field contains a url, open the file dialog and retreive
            'the path of the file the user selects
            Dim FileDialog As New OpenFileDialog
            ' Stays "" when the current text cannot give a usable folder, which selects the
            ' fallback below.
            Dim currentDir As String = ""
            Try
                currentDir = System.IO.Path.GetDirectoryName(Me.txtText.TextBox.Text.Substring(7))
                'Make sure that the path is valid
                If Not System.IO.Directory.Exists(currentDir) Then currentDir = ""
            Catch ex As Exception
            End Try

            ' Falls back to the MyComputer special folder when the stored path is missing or its
            ' folder no longer exists.
            If currentDir = "" Then
                FileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyComputer)
            Else
                FileDialog.InitialDirectory = currentDir
            End If
            FileDialog.Filter = "(*.*)|*.*"
            If FileDialog.ShowDialog = DialogResult.OK Then
                Value = "file://" & FileDialog.FileName
                txtTextBox.Text = Value
                OnExitField(txtText, e)
            End If
        Else
            'OK - this object should query the LookupForm for its values
            Dim lookup As New LookupForm(Me.MetadataManager, Me.Field.Relationship, CustomEntity, CSEDataGrid.ShowTypes.ParentRecords)
            ' Generic lookup shows parent records of the field's relationship; Cancel or no
            ' selected item leaves the value untouched and raises nothing.
            If lookup.ShowDialog(Me) = DialogResult.OK Then
                If Not lookup.SelectedItem Is Nothing Then
                    ' The selected record's ID is stored as a string and the box shows that same
                    ' stored value.
                    Me.Value = lookup.SelectedItem.ID.ToString()
                    Me.InputControl.Text = Me.Value
                    Me.OnExitField(Me.txtText, e)
                End If
            End If
        End If
    End Sub

    Private Sub mnuCreateOpportunity_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Takes the first stage of the first active process, so with no active process or an empty
        ' one this indexing throws.
        Dim opportunityStage As Stage = MetadataManager.ActFwk.StageManager.ActiveProcesses(0).Item(0)
        ' Creates the opportunity immediately, linked to the entity's contacts, with an empty
        ' name, a zero-cast status and a date one month from now.
        Dim Opportunity As Opportunity = MetadataManager.ActFwk.Opportunities.CreateOpportunity("", CustomEntity.GetContacts(Nothing), CType(0, OpportunityStatus), _
                                                opportunityStage, 0, Now.AddMonths(1), False)

        ' The ID is stored right after the view is shown, so the field points to the new
        ' opportunity regardless of what the user does in that view.
        MetadataManager.ActUI.UIOpportunityManager.ShowOpportunity(Opportunity)
        Value = Opportunity.ID.ToString()
        InputControl.Text = Value
        OnExitField(txtText, e)
    End Sub

    Private Sub mnuOpenOpportunity_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens the stored opportunity, then refreshes the text and raises OnExitField so the
        ' container sees any change made there.
        Dim Opportunity As Opportunity = DirectCast(Field.Item(Field.FieldDescriptor.GetValue(Me.CustomEntity)), Opportunity)
        MetadataManager.ActUI.UIOpportunityManager.ShowOpportunity(Opportunity)
        SetLookupFieldValues()
        OnExitField(txtText, e)
    End Sub

    ''' <summary>
    ''' Only a field that is not an opportunity association stores the selected ID; the refresh and
    ''' OnExitField run even when the dialog is cancelled.
    ''' </summary>
    Private Sub mnuLookupOpportunity_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmLookupForm As New LookupForm(MetadataManager, CSEDataGrid.ShowTypes.Opportunities)
        If frmLookupForm.ShowDialog = DialogResult.OK Then
            If Not frmLookupForm.SelectedItem Is Nothing Then
                If Me.Field.IsOpportunityField Then
                Else
                    Value = DirectCast(frmLookupForm.SelectedItem, Opportunity).ID.ToString()
                    InputControl.Text = Value
                End If
            End If
        End If

        SetLookupFieldValues()
        OnExitField(txtText, e)
    End Sub

    ''' <summary>
    ''' Stores the chosen activity's ActivityId and reapplies the strikeout or underline style;
    ''' OnExitField is raised even after Cancel.
    ''' </summary>
    Private Sub mnuLookupActivity_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmLookupForm As New LookupForm(MetadataManager, CSEDataGrid.ShowTypes.Activities)
        If frmLookupForm.ShowDialog = DialogResult.OK Then
            If Not frmLookupForm.SelectedItem Is Nothing Then
                Me.Value = DirectCast(frmLookupForm.SelectedItem, Activity).ActivityId.ToString()
                InputControl.Text = Me.Value
            End If
        End If
        SetActivityFieldFormat()
        OnExitField(txtText, e)
    End Sub

    Private Sub mnuCreateNewActivity_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A template of activity type zero is created, and the entity's linked contacts are copied
        ' into it before it is saved.
        Dim template As ActivityTemplate = MetadataManager.ActFwk.Activities.CreateActivity(CType(0, StandardActivityType))

        Dim LinkedContacts As ContactList = CustomEntity.GetContacts(Nothing)
        ' A Nothing contact list stops creation with a message; nothing has been saved yet,
        ' because Update comes later.
        If Not LinkedContacts Is Nothing Then
            For Each con As Act.Framework.Contacts.Contact In LinkedContacts
                template.ActivityContacts.Add(con)
            Next
        Else
            MsgBox("Unable to create a new activity because no Contact is linked to this record.  An Activity in ACT! must be linked to a contact.", MsgBoxStyle.Information, "Activity")
            Exit Sub
        End If

        ' Saving first gives the template an ActivityId; the activity instance is then looked up
        ' by that ID, falling back to the first activity of the first linked contact.
        template.Update()
        Dim Activity As Activity = Nothing
        Dim FoundById As Boolean = False
        Dim ActivityList As ActivityList = MetadataManager.ActFwk.Activities.GetActivityInstancesByActivityId(template.ActivityId)
        If ActivityList.Count > 0 Then
            Activity = ActivityList.Item(0)
            FoundById = True
        Else
            ActivityList = MetadataManager.ActFwk.Activities.GetActivitiesForContact(LinkedContacts.Item(0), CType(0, FirstInstanceRestriction))
            If ActivityList.Count > 0 Then
                Activity = ActivityList.Item(0)
            End If
        End If

        ' Neither lookup found an activity, so the field stays unchanged and no edit dialog opens.
        If Activity Is Nothing Then Exit Sub

        ' On OK the activity's ID is stored and shown. On cancel the new activity is deleted only
        ' when it was found by its own ID, so an activity reached through the contact fallback,
        ' which may have existed before, is never deleted.
        If MetadataManager.ActUI.UIActivityManager.EditActivity(Activity, False) = DialogResult.OK Then
            Me.Value = Activity.ActivityId.ToString()
            InputControl.Text = Me.Value
            SetLookupFieldValues()
            OnExitField(txtText, e)
        Else
            If FoundById Then
                MetadataManager.ActUI.UIActivityManager.DeleteActivity(Activity, False)
            End If
        End If

        ' Runs on both outcomes so the font matches the cleared state of whatever activity the
        ' field now references.
        SetActivityFieldFormat()
    End Sub

    Private Sub mnuOpenActivity_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Guarded by the box text because an empty field has no activity to resolve; a successful
        ' edit refreshes text, style and raises OnExitField.
        If InputControl.Text <> "" Then
            Dim theID As String = Field.FieldDescriptor.GetValue(Me.CustomEntity)
            If MetadataManager.ActUI.UIActivityManager.EditActivity(DirectCast(Me.Field.Item(theID), Activity), False) = DialogResult.OK Then
                SetLookupFieldValues()
                SetActivityFieldFormat()
                OnExitField(txtText, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hands the stored activity to the UI's clear dialog; the display is refreshed and OnExitField
    ''' is raised whatever the dialog returns.
    ''' </summary>
    Private Sub mnuClearActivity_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If InputControl.Text <> "" Then
            Dim theID As String = Field.FieldDescriptor.GetValue(Me.CustomEntity)
            Dim Activity As Activity = DirectCast(Me.Field.Item(theID), Activity)
            If MetadataManager.ActUI.UIActivityManager.ClearActivity(Activity) = DialogResult.OK Then

            End If
            SetLookupFieldValues()
            SetActivityFieldFormat()
            OnExitField(txtText, e)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the button's enabled state tied to the text box, so disabling InputControl in the
    ''' constructor also disables picking.
    ''' </summary>
    Private Sub txtTextBox_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTextBox.EnabledChanged
        btnExtra.Enabled = txtTextBox.Enabled
    End Sub

    Private Sub txtTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTextBox.KeyDown
        ' Delete or Backspace asks for confirmation, then removes the association. Contact,
        ' company and group links are cleared and saved only if any exist; every other type stores
        ' "" and empties the box.
        If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
            'delete the value in the text box and remove the association
            If MsgBox("Are you sure you want to remove this association?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Are you sure?") = MsgBoxResult.Yes Then
                Select Case FieldType
                    Case BaseFieldControl.FieldTypes.Contact 'Contact
                        Dim ContactList As ContactList = CustomEntity.GetContacts(Nothing)
                        If Not ContactList Is Nothing AndAlso ContactList.Count > 0 Then
                            CustomEntity.ClearContacts()
                            CustomEntity.Update()
                        End If
                        SetLookupFieldValues()
                    Case BaseFieldControl.FieldTypes.Company 'Company
                        Dim CompanyList As CompanyList = CustomEntity.GetCompanies(Nothing)
                        If Not CompanyList Is Nothing AndAlso CompanyList.Count > 0 Then
                            CustomEntity.ClearCompanies()
                            CustomEntity.Update()
                        End If
                        SetLookupFieldValues()
                    Case BaseFieldControl.FieldTypes.Group 'Group
                        Dim GroupList As GroupList = CustomEntity.GetGroups(Nothing)
                        If Not GroupList Is Nothing AndAlso GroupList.Count > 0 Then
                            CustomEntity.ClearGroups()
                            CustomEntity.Update()
                        End If
                        SetLookupFieldValues()
                    Case Else
                        Value = ""
                        InputControl.Text = ""
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-raises the text box resize as this control's resize so the container can recompute layout
    ''' from TotalWidth and TotalHeight.
    ''' </summary>
    Private Sub txtTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextBox.Resize
        OnResized(txtTextBox, New EventArgs)
    End Sub

    ''' <summary>
    ''' Pressing the mouse on the label counts as a click on the whole field control, matching the
    ''' activator over the text box.
    ''' </summary>
    Private Sub lblLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDown
        OnClicked(sender, e)
    End Sub

    Private Sub lblLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseMove
        OnMouseMoved(sender, e)
    End Sub

    ''' <summary>
    ''' Exposes the button's visibility directly; hiding it removes every picker action, but
    ''' TotalWidth still includes the button's width.
    ''' </summary>
    Property ExtraButtonVisible() As Boolean
        Get
            Return btnExtra.Visible
        End Get
        Set(ByVal value As Boolean)
            btnExtra.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Repopulates the label with the information that is held by this control.
    ''' </summary>
    ''' <param name="CSE">Custom Sub Entity with new information</param>
    ''' <remarks>This is used when the control's information has changed</remarks>
    Public Overrides Sub RefreshValue(ByVal CSE As CustomSubEntity)
        ' Only delegates to the base class; nothing in this class re-reads the field here, so the
        ' text box changes only through SetLookupFieldValues.
        MyBase.RefreshValue(CSE)
    End Sub
#End Region


End Class
