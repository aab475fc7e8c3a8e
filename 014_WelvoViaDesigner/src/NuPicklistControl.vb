' Edits one field of a custom sub-entity list through a picklist combo box, reusing the base
' picklist control but pointing its data source at a CustomEntityList instead of contacts. The
' host calls SetFramework first. It then assigns CustomEntityList, whose binding-context
' CurrencyManager is pushed into the base class. Last it assigns CustomFieldDescriptor, which
' stores the descriptor in the base class by reflection and rebuilds the editor through
' GetPickListInternal. SetPosition moves the shared CurrencyManager to a given row, and on focus
' loss UpdateValue writes the edited text back to the current row and can add new values to the
' picklist. Several private base-class members are reached by reflection, looked up by name.
Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports Act.Framework.Database
Imports Act.Framework.PickLists
Imports Act.Framework.MutableEntities
Imports Act.Framework.ComponentModel
Imports Act.Framework.Contacts
Imports Act.Shared.Windows.Forms
Imports Act.UI.PickList
Imports System.Reflection

''' <summary>
''' NuPick List control, used for custom layouts. Supports custom databinding and editing of custom layout
''' fields.
''' </summary>
<ToolboxBitmap(GetType(NuPicklistControl), "picklist.ico"), System.ComponentModel.Localizable(True), System.ComponentModel.ToolboxItemFilter("Standard"), System.ComponentModel.Designer(GetType(PickListControlDesigner)), System.ComponentModel.TypeConverter(GetType(Act.Shared.ComponentModel.CustomTypeConverter)), System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.All)> _
<Act.Shared.ComponentModel.DisplayName(GetType(Act.Shared.ComponentModel.PropertyNamedComponentDisplayName), "CustomFieldDescriptor")> _
<Act.Shared.ComponentModel.Tabable(True)> _
Public Class NuPicklistControl
    ''' <summary>
    ''' Returned by the Framework override and set only through SetFramework; GetPickListInternal
    ''' and UpdateValue read it for contact permissions, picklists and phone data.
    ''' </summary>
    Private _ActFwk As ActFramework
    ''' <summary>
    ''' TextBoxChanged is relayed from the combo box text handler, and ILostFocus is raised only
    ''' after UpdateValue has run.
    ''' </summary>
    Public Event TextBoxChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ILostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Field value captured just before the dropdown opens; comboBox_BeforeDropDownLocal compares
    ''' list items against it to choose the one to preselect.
    ''' </summary>
    Private DropdownOriginalValue As String

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AfterInit()
    End Sub

    ''' <summary>
    ''' Must be called before CustomFieldDescriptor is set at run time, because GetPickListInternal
    ''' reads Framework.Contacts; an exception there is caught and shown in a message box.
    ''' </summary>
    Public Sub SetFramework(ByVal ActFwk As ActFramework)
        _ActFwk = ActFwk
    End Sub

    Private Sub combobox_textchanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent TextBoxChanged(sender, e)
    End Sub
    Private Sub combobox_TextBoxLostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Saving before raising the event means ILostFocus handlers see the row already updated.
        UpdateValue()
        RaiseEvent ILostFocus(sender, e)
    End Sub

    ' Permit public access to internal picklist
    Public ReadOnly Property InternalPickList() As PickList
        Get
            Return pickList
        End Get
    End Property

    ''' <summary>
    ''' These three names let UpdateValue recognise the business country column, whose change on the
    ''' user's own record also updates the phone country defaults.
    ''' </summary>
    Protected Overrides ReadOnly Property BusinessCountryColumnName() As String
        Get
            Return "BUSINESS_COUNTRYNAME"
        End Get
    End Property

    Protected Overrides ReadOnly Property BusinessCountryFieldName() As String
        Get
            Return "TBL_CONTACT.BUSINESS_COUNTRYNAME"
        End Get
    End Property

    Protected Overrides ReadOnly Property BusinessCountryTableName() As String
        Get
            Return "TBL_CONTACT"
        End Get
    End Property

#Region "WinForm Fields"
    ''' <summary>
    ''' Row the base control treats as current; it is typed as CustomSubEntity, so the CurrentEntity
    ''' setter casts on assignment.
    ''' </summary>
    Private currentRow As CustomSubEntity
    Protected originalFieldDescriptor As System.ComponentModel.PropertyDescriptor
#End Region

    Dim _CustomEntityList As CustomEntityList(Of CustomSubEntity)

    Public Property CustomEntityList() As CustomEntityList(Of CustomSubEntity)
        Get
            Return _CustomEntityList
        End Get
        Set(ByVal Value As CustomEntityList(Of CustomSubEntity))
            _CustomEntityList = Value
            If Not Value Is Nothing Then
                ' The base class keeps its own private currency manager field; it is pointed at
                ' the same binding-context manager that the CurrencyManager override returns, so
                ' both share one position. Assigning Nothing leaves that base field as it was.
                BaseCurrencyManager = DirectCast(BindingContext(Value), CurrencyManager)
            End If
        End Set
    End Property

    <Act.Framework.Database.DefaultValue(Nothing)> _
       <System.ComponentModel.MergableProperty(False), System.ComponentModel.Editor(GetType(ContactFieldDescriptorEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Category("Data")> _
    Public Overloads Property CustomFieldDescriptor() As System.ComponentModel.PropertyDescriptor
        Get
            Return originalFieldDescriptor
        End Get
        Set(ByVal Value As System.ComponentModel.PropertyDescriptor)
            ' The getter returns exactly what was assigned, while the base class receives the
            ' inner descriptor when an ACTFieldDescriptor wraps one.
            originalFieldDescriptor = Value
            If TypeOf Value Is CustomEntityFieldDescriptor Then
                ' Writes the base class's private descriptor field by name; a descriptor of any
                ' other type leaves the previous base value in place.
                Dim fieldDescriptor As FieldInfo = GetType(BasePickListControl).GetField("MutableEntityFieldDescriptor", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                fieldDescriptor.SetValue(Me, Value)
            ElseIf TypeOf Value Is ACTFieldDescriptor Then
                Dim fieldDescriptor As FieldInfo = GetType(BasePickListControl).GetField("MutableEntityFieldDescriptor", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                fieldDescriptor.SetValue(Me, CType(Value, ACTFieldDescriptor).FieldDescriptor)
            End If

            ' In the designer the combo box shows the field's display name as a placeholder; at
            ' run time the control is simply made visible.
            If Not (MutableEntityFieldDescriptor Is Nothing) Then
                If DesignMode Then
                    comboBox.Text = MutableEntityFieldDescriptor.DisplayName
                    Invalidate()
                Else
                    Visible = True
                End If
            ElseIf DesignMode Then
                comboBox.Text = String.Empty
            End If

            ' Editing settings and the list are refreshed, then the editor is rebuilt, and only
            ' when rows and a field both exist does PositionChanged load the current row's value
            ' into the box.
            SetEditingProperties()
            RefreshList()
            GetPickListInternal()
            If Not (CurrencyManager Is Nothing OrElse MutableEntityFieldDescriptor Is Nothing) Then
                PositionChanged(Nothing, Nothing)
            End If
            If Not (MutableEntityFieldDescriptor Is Nothing) Then
                Select Case MutableEntityFieldDescriptor.ACTFieldType
                    Case ACTFieldTypes.ACTFieldDateTime, ACTFieldTypes.ACTFieldDateTimeAsString, ACTFieldTypes.ACTFieldPartialDate
                        If Not DatePickerControl Is Nothing Then
                            ' Removing before adding keeps a single subscription when the
                            ' descriptor is assigned more than once.
                            RemoveHandler DatePickerControl.Leave, New System.EventHandler(AddressOf combobox_TextBoxLostFocus)
                            AddHandler DatePickerControl.Leave, New System.EventHandler(AddressOf combobox_TextBoxLostFocus)
                        End If
                        If MutableEntityFieldDescriptor.IsReadOnly Then
                            Dim d As Control = DatePickerControl
                            If Not d Is Nothing Then
                                ' ReadOnly is set through reflection because the date picker is
                                ' only typed as Control here.
                                d.GetType().GetProperty("ReadOnly").SetValue(d, True)
                            End If
                        End If
                End Select
            End If
        End Set
    End Property

    ' Gets the date picker control held by the base class
    Public ReadOnly Property DatePickerControl() As Control
        Get
            ' Reads the private datePicker field of the runtime type's immediate base class.
            Dim datePickerField As FieldInfo = Me.GetType().BaseType.GetField("datePicker", BindingFlags.NonPublic Or BindingFlags.Instance)
            Return DirectCast(datePickerField.GetValue(Me), Control)
        End Get
    End Property

    Private Sub GetPickListInternal()
        Dim key As String
        Dim sizeAttribute As StringSizeAttribute

        Try
            ' Clearing the embedded dropdown first means no earlier editor survives a rebuild,
            ' even when the method exits early below.
            comboBox.EmbeddedControl = Nothing
            ' Continues only at run time, and only with rows, a binding context and a field
            ' descriptor; in the designer nothing else is configured.
            If CurrencyManager Is Nothing OrElse BindingContext Is Nothing OrElse Not (Not DesignMode AndAlso Not MutableEntityFieldDescriptor Is Nothing) Then
                Exit Sub
            End If
            ' browse is True when the user's contact permissions lack the Browse flag.
            browse = (Framework.Contacts.ContactPermission And ContactPermission.Browse) = 0
            ' Private base method that rewires text box events; it is invoked after each
            ' replacement of comboBox.TextBox so the new box raises the same events.
            Dim hookupEvents As MethodInfo = GetType(BasePickListControl).GetMethod("HookupPassthroughEvents", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Dim formatAttribute As StringFormatAttribute = DirectCast(MutableEntityFieldDescriptor.Attributes(GetType(StringFormatAttribute)), StringFormatAttribute)

            If Not formatAttribute Is Nothing Then
                key = formatAttribute.Mask
                If Not key Is Nothing AndAlso key.Length > 0 Then
                    Dim box As MaskEditBox
                    box = New MaskEditBox
                    box.Mask = key

                    comboBox.TextBox = box
                    hookupEvents.Invoke(Me, New Object() {})
                End If
            End If

            sizeAttribute = DirectCast(MutableEntityFieldDescriptor.Attributes(GetType(StringSizeAttribute)), StringSizeAttribute)

            If Not sizeAttribute Is Nothing Then
                ' Example: a Size of 10 with 12 characters already present keeps the first 10
                ' characters and blocks typing past 10.
                TextBox.MaxLength = sizeAttribute.Size

                If TextBox.Text.Length > sizeAttribute.Size Then
                    TextBox.Text = TextBox.Text.Substring(0, sizeAttribute.Size)
                End If
            End If

            Visible = True

            pickList = Framework.PickLists.GetPickList(DirectCast(MutableEntityFieldDescriptor, DBFieldDescriptor))

            If pickList Is Nothing Then
                ' Without a picklist the field type alone decides the editor. Plain text keeps the
                ' default box; long text, check box and static text hide the combo box. Date
                ' fields keep the dropdown for the date picker, phone fields get a phone mask box
                ' and the phone button, and any other type loses the dropdown arrow.
                Me.bindingInfo = PickListFieldBindingInfo.Empty
                Select Case MutableEntityFieldDescriptor.ACTFieldType
                    Case ACTFieldTypes.ACTFieldText
                    Case ACTFieldTypes.ACTFieldLongText, ACTFieldTypes.ACTFieldCheckBox, ACTFieldTypes.ACTFieldStaticText
                        comboBox.Visible = False
                    Case ACTFieldTypes.ACTFieldDateTime, ACTFieldTypes.ACTFieldPartialDate, ACTFieldTypes.ACTFieldDateTimeAsString
                        comboBox.DropDownVisible = True
                    Case ACTFieldTypes.ACTFieldPhone
                        comboBox.DropDownVisible = False
                        phoneButton.Visible = True
                        comboBox.TextBox = New PhoneMaskEditBox
                        hookupEvents.Invoke(Me, New Object() {})
                    Case Else
                        comboBox.DropDownVisible = False
                End Select
            Else
                ' With a picklist, its binding info decides whether typed text is auto-completed
                ' from the picklist items' value property.
                Me.bindingInfo = Framework.PickLists.GetPickListBindingInfo(DirectCast(MutableEntityFieldDescriptor, DBFieldDescriptor))
                comboBox.DropDownVisible = True
                If Me.bindingInfo.AllowTypeAhead Then
                    autoCompleteEnabler.Target = comboBox.TextBox
                    autoCompleteEnabler.Suggestions = pickList.Items
                    autoCompleteEnabler.SuggestionProperty = New PickListItemPropertyDescriptor("value", Nothing)
                Else
                    autoCompleteEnabler.Target = Nothing
                End If
            End If

            ' Applied again so the editing settings cover any text box installed above.
            SetEditingProperties()

        Catch ex As Exception
            ' Any failure is reported to the user in a message box and not passed on to the
            ' caller.
            MsgBox(ex.ToString())

        End Try

    End Sub

    Private Sub comboBox_BeforeDropDownLocalBefore()
        ' Snapshot taken before the dropdown opens, so later typing cannot change which item gets
        ' preselected.
        DropdownOriginalValue = CStr(GetCurrentValue())
    End Sub

    Private Sub comboBox_BeforeDropDownLocal()
        ' lc counts items from 1, so an index of 0 means no match, and the last matching item
        ' wins. Example: items "", "A", "B" with a stored value of "B" give index 3 and
        ' SelectedIndex 2. With no match SelectedIndex becomes -1, which clears the selection. An
        ' empty item matches an empty stored value.
        If Not comboBox.EmbeddedControl Is Nothing AndAlso comboBox.EmbeddedControl.GetType() Is GetType(PickListDropDownControl) Then
            Dim dbx As PickListDropDownControl = DirectCast(comboBox.EmbeddedControl, PickListDropDownControl)
            Dim index As Integer = 0
            Dim lc As Integer = 0
            For Each item As Object In CType(dbx.EmbeddedControl, ListBox).Items
                lc += 1
                If item.ToString = "" Then
                    If DropdownOriginalValue = "" Then
                        index = lc
                    End If
                Else
                    ' Only items of exactly this wrapper type are compared by their Value; every
                    ' other item is compared by its ToString text.
                    If item.GetType() Is GetType(PickListItemDescWrapper) Then
                        If DirectCast(item, PickListItemDescWrapper).Value = DropdownOriginalValue Then
                            index = lc
                        End If
                    Else
                        If item.ToString() = DropdownOriginalValue Then
                            index = lc
                        End If
                    End If
                End If
            Next
            If CType(dbx.EmbeddedControl, ListBox).SelectedIndex <> index - 1 Then
                CType(dbx.EmbeddedControl, ListBox).SelectedIndex = CInt(index - 1)
            End If

        End If
    End Sub

    Protected Overrides ReadOnly Property CurrencyManager() As CurrencyManager
        Get
            ' The manager is looked up in the BindingContext on each access, so it follows
            ' whatever list CustomEntityList holds. Without a list it is Nothing, which makes
            ' GetPickListInternal, SetPosition and UpdateValue do nothing.
            If Not CustomEntityList Is Nothing Then
                Dim list As CustomEntityList(Of CustomSubEntity) = CustomEntityList
                If Not list Is Nothing Then
                    Return DirectCast(BindingContext(list), CurrencyManager)
                End If
            End If
            Return Nothing
        End Get
    End Property
    Protected Property BaseCurrencyManager() As CurrencyManager
        Get
            ' Reaches the base class's private currency manager field by name, ignoring case.
            Dim field As FieldInfo = GetType(BasePickListControl).GetField("currencymanager", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Return CType(field.GetValue(Me), CurrencyManager)
        End Get
        Set(ByVal Value As CurrencyManager)
            Dim field As FieldInfo = GetType(BasePickListControl).GetField("currencymanager", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            field.SetValue(Me, Value)
        End Set
    End Property
    Protected Overrides Property CurrentEntity() As Act.Framework.MutableEntities.MutableEntity
        Get
            Return currentRow
        End Get
        Set(ByVal Value As Act.Framework.MutableEntities.MutableEntity)
            ' A value that is not a CustomSubEntity makes DirectCast throw InvalidCastException.
            currentRow = DirectCast(Value, CustomSubEntity)
        End Set
    End Property

    Public Sub SetPosition(ByVal Entity As CustomSubEntity)
        'Move to current row
        If Not Entity Is Nothing AndAlso Not CustomEntityList Is Nothing Then
            For i As Integer = 0 To CustomEntityList.Count - 1
                Dim row As CustomSubEntity = CustomEntityList.Item(i)

                If Not row Is Nothing Then
                    If Not CurrencyManager Is Nothing AndAlso CType(row.ID.ToString(), String) = Entity.ID.ToString() Then
                        CurrencyManager.Position = i
                        PositionChanged(Nothing, Nothing)
                        Exit For
                    End If
                End If
            Next i
        End If
    End Sub

    Protected Overrides ReadOnly Property Framework() As Act.Framework.ActFramework
        Get
            Return _ActFwk
        End Get
    End Property

    Protected Overrides ReadOnly Property FrameworkComponent() As ActFrameworkComponent
        Get
            ' No framework component is supplied; the framework comes only from SetFramework.
            Return Nothing
        End Get
    End Property

    Public Shared Shadows ReadOnly Property LayoutToolboxFriendlyName() As String
        Get
            ' Shadows the shared base member but returns the same text, so the toolbox name is
            ' unchanged.
            Return BasePickListControl.LayoutToolboxFriendlyName
        End Get
    End Property

    Private Shared ReadOnly Property ResourceManager() As System.Resources.ResourceManager
        Get
            ' A new ResourceManager over the named resource set in this assembly is built on each
            ' access.
            Return New Global.System.Resources.ResourceManager _
                        ("Act.UI.PickList.NuPicklistControlMessages", GetType(NuPicklistControl).Assembly)
        End Get
    End Property

    Public Sub UpdateValue()
        Dim value As Object
        Try
            ' Writes only when changes are to be persisted, the field has been entered, a current
            ' row exists at a valid position and the field is writable.
            If PersistChanges AndAlso _
                fieldEntered AndAlso _
                Not (CurrencyManager Is Nothing) AndAlso _
                CurrencyManager.Count > 0 AndAlso _
                CurrencyManager.Position > -1 AndAlso _
                Not (MutableEntityFieldDescriptor Is Nothing) AndAlso _
                Not MutableEntityFieldDescriptor.IsReadOnly Then

                Dim originalValue As Object = MutableEntityFieldDescriptor.GetValue(CurrencyManager.Current)
                value = GetCurrentValue()

                ' Proceeds only on a real change: Nothing to non-empty, differing text, or
                ' non-empty to Nothing or empty. Example: an original of Nothing with a new ""
                ' exits here, as does an original of "A" with a new "A".
                If Not ((originalValue Is Nothing AndAlso Not value Is Nothing AndAlso value.ToString() <> String.Empty) OrElse _
                    (Not originalValue Is Nothing AndAlso Not value Is Nothing AndAlso originalValue.ToString() <> value.ToString()) OrElse _
                    (Not originalValue Is Nothing AndAlso originalValue.ToString() <> String.Empty AndAlso _
                        (value Is Nothing OrElse value.ToString() = String.Empty))) Then
                    Exit Sub
                End If
                ' ignoreChange is held True only around the write and the phone update; the outer
                ' Finally resets it if either throws.
                ignoreChange = True
                MutableEntityFieldDescriptor.SetValue(CurrencyManager.Current, value)
                'Update the phone manager if we change our country
                If MutableEntityFieldDescriptor.TableName = BusinessCountryTableName AndAlso _
                    MutableEntityFieldDescriptor.ColumnName = BusinessCountryColumnName AndAlso _
                   Framework.Contacts.GetMyRecord().ID = CurrentEntity.ID Then
                    PhoneMaskEditBox.DefaultCountryCode = Framework.PhoneManager.GetCountryCodeFromCountry(value.ToString())
                    Framework.PhoneManager.SetMyRecordCountryName(value.ToString())
                End If

                ignoreChange = False
                ' value.ToString().Length is used as a Boolean here, so an empty string skips
                ' adding to the picklist.
                If Not (pickList Is Nothing) AndAlso pickList.IsAutoInsert AndAlso Not value Is Nothing AndAlso value.ToString().Length Then
                    Dim values() As String
                    If Me.bindingInfo.IsMultiSelect Then
                        ' Multi-select values are stored separated by semicolons; for example
                        ' "A;B" yields A and B, and each is checked on its own.
                        values = value.ToString().Split(";"c)
                    Else
                        values = New String() {value.ToString()}
                    End If
                    'Check if any of them are new and add them to the picklist if necessary
                    Try
                        For Each val As String In values
                            ' Each value not found is appended as a new item, then the whole
                            ' picklist is saved through the framework.
                            If pickList.Items.FindByStringValue(val, True) Is Nothing Then
                                pickList.Items.Add(New PickListItem(val))
                            End If
                        Next
                        Dim fwk As ActFramework = Framework
                        If Not fwk Is Nothing Then
                            fwk.PickLists.UpdatePickList(pickList)
                        End If
                    Finally
                        ' The editor is rebuilt in Finally, so the dropdown and type-ahead reflect
                        ' the picklist even when saving it fails.
                        GetPickListInternal()
                    End Try
                End If
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so a failed save does not stop ILostFocus from
            ' being raised.
            Log.WriteToLog("There was an error saving the field value.", ex, Log.DiagnosticLevel.ErrorLog)
        Finally
            ignoreChange = False
        End Try
    End Sub

    Private Sub NuPicklistControl_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ' Keeps the text box 6 pixels shorter than the control; OnSizeChanged holds the height at
        ' 6 or more, so the result is never negative.
        TextBox.Height = Me.Height - 6
    End Sub

    Public Property ScrollBars() As System.Windows.Forms.ScrollBars
        Get
            ' Passes straight through to the inner text box.
            Return TextBox.ScrollBars
        End Get
        Set(ByVal value As System.Windows.Forms.ScrollBars)
            TextBox.ScrollBars = value
        End Set
    End Property

    ' Overridden to prevent ridiculous minimum sizes from being set in the control designer object model
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        ' inOnSizeChanged guards against re-entry, since setting Height and Width below raises
        ' SizeChanged again. Example: a requested size of 20 wide by 3 high becomes 45 by 6.
        If Not inOnSizeChanged Then
            inOnSizeChanged = True
            MyBase.Height = Math.Max(MyBase.Height, 6)
            MyBase.Width = Math.Max(MyBase.Width, 45)
            OnResize(EventArgs.Empty)
            comboBox.Invalidate(True)
            inOnSizeChanged = False
        End If
    End Sub

End Class
