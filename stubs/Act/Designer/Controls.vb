' Stand-in for ACT!'s own WinForms controls that the Designer builds on or finds in ACT!'s views:
' the dialog base with title and OK/Cancel footer, the combo box with an embedded drop-down, the
' field check boxes, the pick-list field control that edits one field of the current record of a
' bound list, the contact and group/company pickers, and the field-security page of ACT!'s
' define-fields dialog (reached by reflection).
Imports System.ComponentModel
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.Database
Imports Act.Framework.MutableEntities

Namespace Act.Shared.Windows.Forms

    ''' <summary>A dialog with a title band, a body and a footer with OK and Cancel.</summary>
    Public Class BaseDialog
        Inherits Form

        Private ReadOnly pnlTitle As New Panel With {.Dock = DockStyle.Top, .Height = 40, .BackColor = Color.White}
        Private ReadOnly lblTitle As New Label With {.Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericSansSerif, 14), .TextAlign = ContentAlignment.MiddleLeft}
        Protected WithEvents pnlFooter As New Panel With {.Dock = DockStyle.Bottom, .Height = 36}
        Protected WithEvents btnOK As New Button With {.Text = "OK", .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Size = New Size(75, 23)}
        Protected WithEvents btnCancel As New Button With {.Text = "Cancel", .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            pnlTitle.Controls.Add(lblTitle)
            pnlFooter.Controls.AddRange({btnOK, btnCancel})
            Controls.Add(pnlFooter)
            Controls.Add(pnlTitle)
            AcceptButton = btnOK
            CancelButton = btnCancel
            StartPosition = FormStartPosition.CenterParent
            ' Each dialog has its own icon (dialogs dispose theirs when they close).
            Icon = New Icon(SystemIcons.Application, SystemIcons.Application.Size)
            PlaceButtons()
        End Sub

        Public Property Title As String
            Get
                Return lblTitle.Text
            End Get
            Set(ByVal value As String)
                lblTitle.Text = value
            End Set
        End Property

        Public Property TitleColor As Color
            Get
                Return pnlTitle.BackColor
            End Get
            Set(ByVal value As Color)
                pnlTitle.BackColor = value
            End Set
        End Property

        Public Property TitleFontColor As Color
            Get
                Return lblTitle.ForeColor
            End Get
            Set(ByVal value As Color)
                lblTitle.ForeColor = value
            End Set
        End Property

        Public Property FooterColor As Color
            Get
                Return pnlFooter.BackColor
            End Get
            Set(ByVal value As Color)
                pnlFooter.BackColor = value
            End Set
        End Property

        Public Property ShowOKButton As Boolean
            Get
                Return btnOK.Visible
            End Get
            Set(ByVal value As Boolean)
                btnOK.Visible = value
                PlaceButtons()
            End Set
        End Property

        ' Whether Cancel is meant to show (its Visible reads False until the dialog shows).
        Private CancelShown As Boolean = True

        Public Property ShowCancelButton As Boolean
            Get
                Return CancelShown
            End Get
            Set(ByVal value As Boolean)
                CancelShown = value
                btnCancel.Visible = value
                PlaceButtons()
            End Set
        End Property

        ''' <summary>The title band and footer keep their edges: content docked in the dialog gets the area between them.</summary>
        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If pnlTitle.Parent Is Me Then pnlTitle.SendToBack()
            pnlFooter.SendToBack()
        End Sub

        Private Sub PlaceButtons() Handles pnlFooter.Resize
            btnCancel.Location = New Point(pnlFooter.Width - 85, 6)
            btnOK.Location = New Point(If(CancelShown, pnlFooter.Width - 165, pnlFooter.Width - 85), 6)
        End Sub

        ' Mono closes a modal form as soon as its DialogResult is set, so OK's result is held while
        ' its Click is handled (a handler sets None to keep the dialog open) and set after it.
        Private Clicking As Boolean
        Private Result As DialogResult

        Public Shadows Property DialogResult As DialogResult
            Get
                Return If(Clicking, Result, MyBase.DialogResult)
            End Get
            Set(ByVal value As DialogResult)
                If Clicking Then Result = value Else MyBase.DialogResult = value
            End Set
        End Property

        Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Clicking = True
            Result = DialogResult.OK
            Try
                btnOK_Click(sender, e)
            Finally
                Clicking = False
            End Try
            If Result <> DialogResult.None Then DialogResult = Result
        End Sub

        Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            btnCancel_Click(sender, e)
        End Sub

        ''' <summary>Closes the dialog with OK.</summary>
        Protected Overridable Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            DialogResult = DialogResult.OK
            If Not Modal Then Close()
        End Sub

        Protected Overridable Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
            DialogResult = DialogResult.Cancel
            Close()
        End Sub
    End Class

    Public Delegate Sub EnterLeaveChangeEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Class ActTextBox
        Inherits TextBox
    End Class

    Public Class ActCheckBox
        Inherits CheckBox
    End Class

    ''' <summary>A text box with an input mask (# digit, anything else literal).</summary>
    Public Class MaskEditBox
        Inherits ActTextBox
        Public Property Mask As String
    End Class

    Public Class PhoneMaskEditBox
        Inherits MaskEditBox
        Public Shared Property DefaultCountryCode As String
    End Class

    ''' <summary>A text box with a drop-down button that shows the embedded control below it.</summary>
    Public Class GenericComboBox
        Inherits UserControl
        Implements ISupportInitialize

        Private _TextBox As TextBox
        Private ReadOnly DropButton As New Button With {.Text = "▾", .Dock = DockStyle.Right, .Width = 18, .TabStop = False, .Visible = False}
        Private DropDown As ToolStripDropDown

        Public Event BeforeDropDown As EventHandler
        Public Event AfterCloseUp As EventHandler

        Public Sub New()
            Controls.Add(DropButton)
            _TextBox = New ActTextBox With {.Name = "textBox1", .BorderStyle = BorderStyle.None, .Dock = DockStyle.Fill}
            AddHandler DropButton.Click, Sub() ShowDropDown()
        End Sub

        ''' <summary>The first editor joins the box when the box is placed, so a derived box sees it added.</summary>
        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            If _TextBox.Parent IsNot Me Then TextBox = _TextBox
            MyBase.OnParentChanged(e)
        End Sub

        ''' <summary>The box's editor (replaceable, e.g. by a masked box); it keeps the name textBox1.</summary>
        Public Property TextBox As TextBox
            Get
                Return _TextBox
            End Get
            Set(ByVal value As TextBox)
                If _TextBox IsNot Nothing Then Controls.Remove(_TextBox)
                _TextBox = value
                value.Name = "textBox1"
                value.Dock = DockStyle.Fill
                Controls.Add(value)
                value.BringToFront()
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return TextBox.Text
            End Get
            Set(ByVal value As String)
                TextBox.Text = value
            End Set
        End Property

        Public Property SelectionStart As Integer
            Get
                Return TextBox.SelectionStart
            End Get
            Set(ByVal value As Integer)
                TextBox.SelectionStart = value
            End Set
        End Property

        Public Property EmbeddedControl As Control
        Public Property DropDownSize As Size

        Public Property DropDownVisible As Boolean
            Get
                Return DropButton.Visible
            End Get
            Set(ByVal value As Boolean)
                DropButton.Visible = value
            End Set
        End Property

        Public Sub ShowDropDown()
            RaiseEvent BeforeDropDown(Me, EventArgs.Empty)
            If EmbeddedControl Is Nothing Then Return
            DropDown = New ToolStripDropDown
            DropDown.Items.Add(New ToolStripControlHost(EmbeddedControl) With {.AutoSize = False, .Size = If(DropDownSize.IsEmpty, New Size(Width, 120), DropDownSize)})
            AddHandler DropDown.Closed, Sub() RaiseEvent AfterCloseUp(Me, EventArgs.Empty)
            DropDown.Show(Me, New Point(0, Height))
        End Sub

        Public Sub CloseUp()
            If DropDown IsNot Nothing Then DropDown.Close()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Enum AUTOCOMPLETEOPTIONS
        NONE = 0
        APPEND_COMPLETION = 1
    End Enum

    ''' <summary>Completes what is typed into its target from the suggestions' property values.</summary>
    Public Class AutoCompleteEnabler
        Inherits Component

        Private _Target As TextBox

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Property FilterCallback As [Delegate]
        Public Property Options As AUTOCOMPLETEOPTIONS
        Public Property Prefix As String
        Public Property Suggestions As IEnumerable
        Public Property SuggestionProperty As PropertyDescriptor

        Public Property Target As TextBox
            Get
                Return _Target
            End Get
            Set(ByVal value As TextBox)
                _Target = value
                If value Is Nothing OrElse Suggestions Is Nothing Then Return
                value.AutoCompleteMode = AutoCompleteMode.Append
                value.AutoCompleteSource = AutoCompleteSource.CustomSource
                value.AutoCompleteCustomSource.Clear()
                For Each s As Object In Suggestions
                    value.AutoCompleteCustomSource.Add(CStr(If(SuggestionProperty Is Nothing, s, SuggestionProperty.GetValue(s))))
                Next
            End Set
        End Property
    End Class

End Namespace

Namespace Act.Shared.ComponentModel

    ''' <summary>Names a component in ACT!'s layout designer by one of its properties.</summary>
    <AttributeUsage(AttributeTargets.Class)> Public Class DisplayNameAttribute
        Inherits Attribute
        Public Sub New(ByVal Provider As Type, ByVal PropertyName As String)
            Me.Provider = Provider
            Me.PropertyName = PropertyName
        End Sub
        Public ReadOnly Property Provider As Type
        Public ReadOnly Property PropertyName As String
    End Class

    Public Class PropertyNamedComponentDisplayName
    End Class

    ''' <summary>Whether the layout designer lets the user tab to the component.</summary>
    <AttributeUsage(AttributeTargets.Class)> Public Class TabableAttribute
        Inherits Attribute
        Public Sub New(ByVal Tabable As Boolean)
            Me.Tabable = Tabable
        End Sub
        Public ReadOnly Property Tabable As Boolean
    End Class

    Public Class CustomTypeConverter
        Inherits ExpandableObjectConverter
    End Class

End Namespace

Namespace Act.Framework.ComponentModel

    Public Class ContactListComponentReferenceConverter
        Inherits ReferenceConverter
        Public Sub New()
            MyBase.New(GetType(Global.Act.Framework.Contacts.ContactList))
        End Sub
    End Class

    ''' <summary>A component that hands the framework to ACT!'s field controls.</summary>
    Public Class ActFrameworkComponent
        Inherits Component
        Public Property Framework As ActFramework
    End Class

    ''' <summary>A check box bound to a yes/no field of the current contact.</summary>
    Public Class ContactCheckBox
        Inherits Act.Shared.Windows.Forms.ActCheckBox
        Public Property ContactFieldDescriptor As DBFieldDescriptor
    End Class

    Public Class CompanyCheckBox
        Inherits Act.Shared.Windows.Forms.ActCheckBox
        Public Property CompanyFieldDescriptor As DBFieldDescriptor
    End Class

    Public Class GroupCheckBox
        Inherits Act.Shared.Windows.Forms.ActCheckBox
        Public Property GroupFieldDescriptor As DBFieldDescriptor
    End Class

End Namespace

Namespace Act.Framework.MutableEntities

    ''' <summary>A field of a record's entity, as ACT!'s field controls edit it.</summary>
    Public Class MutableEntityFieldDescriptor
        Inherits DBFieldDescriptor
        Friend Sub New(ByVal Field As DBFieldDescriptor)
            MyBase.New(Field)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Contacts

    <Flags()> Public Enum ContactPermission
        None = 0
        Browse = 1
        Edit = 2
    End Enum

    Partial Public Class ContactManager
        ''' <summary>What the current user may do with contacts: a browse user browses, the other roles browse and edit.</summary>
        Public ReadOnly Property ContactPermission As ContactPermission
            Get
                Return If(Framework.CurrentUser.Role.Name = "Browse", ContactPermission.Browse, ContactPermission.Browse Or ContactPermission.Edit)
            End Get
        End Property

        ''' <summary>The current user's own contact record.</summary>
        Public Function GetMyRecord() As Contact
            Return Framework.CurrentUser.Contact
        End Function
    End Class

End Namespace

Namespace Act.UI.PickList

    ''' <summary>How ACT!'s field controls show a field.</summary>
    Public Enum ACTFieldTypes
        ACTFieldText = FieldDataType.Character
        ACTFieldLongText = FieldDataType.Memo
        ACTFieldCheckBox = FieldDataType.Yes_No
        ACTFieldDateTime = FieldDataType.Date
        ACTFieldPartialDate = FieldDataType.AnnualEvent
        ACTFieldDateTimeAsString = FieldDataType.DateTime
        ACTFieldPhone = FieldDataType.Phone
        ACTFieldStaticText = FieldDataType.Calculated
    End Enum

    ''' <summary>How a field uses its pick list.</summary>
    Public Class PickListFieldBindingInfo
        Public Shared ReadOnly Empty As New PickListFieldBindingInfo
        Public Property AllowTypeAhead As Boolean
        Public Property IsMultiSelect As Boolean
        Public Property LimitToList As Boolean
    End Class

    Public Class PickListItemDescWrapper
        Public Sub New(ByVal Item As PickLists.PickListItem)
            Value = Item.Value
            Description = Item.Description
        End Sub
        Public ReadOnly Property Value As String
        Public ReadOnly Property Description As String
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

    ''' <summary>A pick-list item's property, read by the auto-completion.</summary>
    Public Class PickListItemPropertyDescriptor
        Inherits PropertyDescriptor
        Public Sub New(ByVal Name As String, ByVal Attributes As Attribute())
            MyBase.New(Name, If(Attributes, New Attribute() {}))
        End Sub
        Public Overrides ReadOnly Property ComponentType As Type = GetType(PickLists.PickListItem)
        Public Overrides ReadOnly Property IsReadOnly As Boolean = True
        Public Overrides ReadOnly Property PropertyType As Type = GetType(String)
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, PickLists.PickListItem).Value
        End Function
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>The list a pick-list field drops down.</summary>
    Public Class PickListDropDownControl
        Inherits UserControl
        Public Sub New(ByVal List As ListBox)
            EmbeddedControl = List
            List.Dock = DockStyle.Fill
            Controls.Add(List)
        End Sub
        Public ReadOnly Property EmbeddedControl As Control
    End Class

    Public Class PickListControlDesigner
    End Class

    Public Class ContactFieldDescriptorEditor
        Inherits System.Drawing.Design.UITypeEditor
    End Class

    ''' <summary>The list a field control is bound to (its private field currencymanager).</summary>
    Public Class PickListControlBase
        Inherits UserControl

        Protected Friend Overridable ReadOnly Property CurrencyManager As CurrencyManager
            Get
                Return CType(GetType(BasePickListControl).GetField("currencymanager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Me), CurrencyManager)
            End Get
        End Property

        ''' <summary>The field the control edits (BasePickListControl keeps it in a private field).</summary>
        Public ReadOnly Property MutableEntityFieldDescriptor As DBFieldDescriptor
            Get
                Return GetFieldDescriptor()
            End Get
        End Property

        Friend Overridable Function GetFieldDescriptor() As DBFieldDescriptor
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' ACT!'s field control: edits MutableEntityFieldDescriptor of the current record of the bound
    ''' list (its CurrencyManager), through a combo box that drops down the field's pick list.
    ''' </summary>
    Public Class BasePickListControl
        Inherits PickListControlBase

        Private Shadows MutableEntityFieldDescriptor As DBFieldDescriptor
        Protected comboBox As Act.Shared.Windows.Forms.GenericComboBox
        Protected autoCompleteEnabler As Act.Shared.Windows.Forms.AutoCompleteEnabler
        Protected hyperlinkTimer As Timer
        Protected phoneButton As Button
        Protected bindingInfo As PickListFieldBindingInfo = PickListFieldBindingInfo.Empty
        Protected pickList As PickLists.PickList
        Protected ignoreChange As Boolean
        Protected inOnSizeChanged As Boolean
        Protected fieldEntered As Boolean
        Protected browse As Boolean
        Private currencymanager As CurrencyManager
        Private datePicker As DateTimePicker

        Public Shared ReadOnly Property LayoutToolboxFriendlyName As String = "Field"

        Protected Overridable ReadOnly Property BusinessCountryColumnName As String = "BUSINESS_COUNTRYNAME"
        Protected Overridable ReadOnly Property BusinessCountryFieldName As String = "TBL_CONTACT.BUSINESS_COUNTRYNAME"
        Protected Overridable ReadOnly Property BusinessCountryTableName As String = "TBL_CONTACT"
        Protected Overridable ReadOnly Property Framework As ActFramework
        Protected Overridable ReadOnly Property FrameworkComponent As ActFrameworkComponent
        Protected Overridable Property CurrentEntity As MutableEntity

        Public ReadOnly Property TextBox As TextBox
            Get
                Return comboBox.TextBox
            End Get
        End Property

        ''' <summary>The field's text is its box's.</summary>
        Public Overrides Property Text As String
            Get
                Return If(comboBox Is Nothing, MyBase.Text, comboBox.Text)
            End Get
            Set(ByVal value As String)
                If comboBox Is Nothing Then MyBase.Text = value Else comboBox.Text = value
            End Set
        End Property

        Public ReadOnly Property TextBoxBase As TextBoxBase
            Get
                Return comboBox.TextBox
            End Get
        End Property

        Friend Overrides Function GetFieldDescriptor() As DBFieldDescriptor
            Return MutableEntityFieldDescriptor
        End Function

        ' Display settings the layout designer writes; the stand-in keeps them.
        Public Property DisplayHyperlink As Boolean
        Public Property DownArrowDoesDropDown As Boolean
        Public Property ForceWriteable As Boolean
        Public Property HookupCurrencyManagerEvents As Boolean
        Public Property InputKeys As Keys()

        Private _textAlign As HorizontalAlignment

        Public Property TextAlign As HorizontalAlignment
            Get
                Return _textAlign
            End Get
            Set(ByVal value As HorizontalAlignment)
                _textAlign = value
                If comboBox IsNot Nothing Then comboBox.TextBox.TextAlign = value
            End Set
        End Property

        ''' <summary>Whether a change is written to the record when the field is left.</summary>
        Public Property PersistChanges As Boolean = True

        ''' <summary>The field keeps the size a layout gives it, auto-sized or not.</summary>
        Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
            Return Size
        End Function

        ''' <summary>Called by the derived control once its parts exist.</summary>
        Protected Sub AfterInit()
            AddHandler comboBox.TextBox.Enter, Sub() fieldEntered = True
        End Sub

        Private Sub HookupPassthroughEvents()
            AddHandler comboBox.TextBox.Enter, Sub() fieldEntered = True
        End Sub

        ''' <summary>Read-only fields (or browse users) cannot be edited; date fields get a date picker.</summary>
        Protected Sub SetEditingProperties()
            If MutableEntityFieldDescriptor Is Nothing Then Return
            comboBox.TextBox.ReadOnly = MutableEntityFieldDescriptor.IsReadOnly OrElse browse
            If datePicker Is Nothing AndAlso MutableEntityFieldDescriptor.PropertyType Is GetType(Date) Then
                datePicker = New DateTimePicker With {.Dock = DockStyle.Right, .Width = 18, .ShowUpDown = False}
                AddHandler datePicker.ValueChanged, Sub() If Not ignoreChange Then comboBox.Text = datePicker.Value.ToShortDateString
                Controls.Add(datePicker)
            End If
        End Sub

        ''' <summary>Fills the drop-down with the pick list's items.</summary>
        Protected Sub RefreshList()
            If pickList Is Nothing Then
                comboBox.EmbeddedControl = Nothing
                Return
            End If
            Dim list As New ListBox
            For Each item As PickLists.PickListItem In pickList.Items
                list.Items.Add(New PickListItemDescWrapper(item))
            Next
            AddHandler list.Click, Sub()
                                       If list.SelectedItem IsNot Nothing Then comboBox.Text = list.SelectedItem.ToString
                                       comboBox.CloseUp()
                                   End Sub
            comboBox.EmbeddedControl = New PickListDropDownControl(list)
        End Sub

        ''' <summary>The value typed, as the field's type.</summary>
        Protected Function GetCurrentValue() As Object
            Dim text As String = comboBox.Text
            If MutableEntityFieldDescriptor Is Nothing OrElse text = "" Then Return If(text = "", Nothing, text)
            Dim t As Type = MutableEntityFieldDescriptor.PropertyType
            Try
                If t Is GetType(Date) Then Return Date.Parse(text)
                If t Is GetType(Integer) Then Return Integer.Parse(text)
                If t Is GetType(Decimal) Then Return Decimal.Parse(text)
                If t Is GetType(Boolean) Then Return Boolean.Parse(text)
            Catch ex As FormatException
            End Try
            Return text
        End Function

        ''' <summary>Shows the field's value of the list's current record.</summary>
        Protected Sub PositionChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim cm As CurrencyManager = CType(Me, PickListControlBase).CurrencyManager
            If cm Is Nothing OrElse MutableEntityFieldDescriptor Is Nothing OrElse cm.Position < 0 OrElse cm.Count = 0 Then Return
            ignoreChange = True
            CurrentEntity = TryCast(cm.Current, MutableEntity)
            Dim value As Object = MutableEntityFieldDescriptor.GetValue(cm.Current)
            comboBox.Text = If(value Is Nothing, "", value.ToString)
            ignoreChange = False
            fieldEntered = False
        End Sub

        Protected Sub comboBox_BeforeDropDown(ByVal sender As Object, ByVal e As EventArgs)
            RefreshList()
        End Sub

        Protected Sub comboBox_AfterCloseUp(ByVal sender As Object, ByVal e As EventArgs)
            comboBox.TextBox.Focus()
        End Sub

        Protected Sub hyperlinkTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
            hyperlinkTimer.Stop()
        End Sub

        Protected Sub phoneButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            comboBox.TextBox.Focus()
        End Sub
    End Class

    Public Class NuPicklistControl
        Inherits BasePickListControl
    End Class

    Public Class CompanyPickListControl
        Inherits BasePickListControl
    End Class

    Public Class GroupPickListControl
        Inherits BasePickListControl
    End Class

    Public Class OpportunityPickListControl
        Inherits BasePickListControl
    End Class

End Namespace

Namespace Act.Framework.PickLists

    Partial Public Class PickList
        ''' <summary>Whether values typed that are not in the list are added to it.</summary>
        Public Property IsAutoInsert As Boolean
    End Class

    Partial Public Class PickListManager
        Public Function GetPickListBindingInfo(ByVal Field As DBFieldDescriptor) As Act.UI.PickList.PickListFieldBindingInfo
            Dim row As DataTable = Framework.Query("SELECT LIMITTOLIST FROM TBL_PICKLIST WHERE PICKLISTID = @p0", Field.PickListID)
            Return New Act.UI.PickList.PickListFieldBindingInfo With {.AllowTypeAhead = True, .LimitToList = row.Rows.Count > 0 AndAlso Not row.Rows(0).IsNull(0) AndAlso CBool(row.Rows(0)(0))}
        End Function
    End Class

End Namespace

Namespace Act.UI.ContactViews

    ''' <summary>ACT!'s contact views; the flag marks a refresh caused by the view's own side fields.</summary>
    Public Class ContactBaseView
        Inherits UserControl
        Private InAncillaryFieldsChanged As Boolean
    End Class

End Namespace

Namespace Act.UI.Contacts

    ''' <summary>Picks contacts from the database's contacts; the ones given start selected.</summary>
    Public Class ContactPickerDialog
        Inherits Form

        Private ReadOnly List As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
        Private ReadOnly All As Global.Act.Framework.Contacts.ContactList

        Public Sub New(ByVal App As Act.UI.ActApplication, ByVal Owner As Object, ByVal Selected As Global.Act.Framework.Contacts.ContactList)
            All = App.ActFramework.Contacts.GetContacts(Nothing)
            For Each c As Global.Act.Framework.Contacts.Contact In All
                List.Items.Add(c.FullName, Selected IsNot Nothing AndAlso Selected.Exists(Function(s) s.ID = c.ID))
            Next
            Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Controls.Add(List)
            Controls.Add(ok)
            AcceptButton = ok
            Text = "Select Contacts"
        End Sub

        Public ReadOnly Property SelectedContacts As Global.Act.Framework.Contacts.ContactList
            Get
                Return New Global.Act.Framework.Contacts.ContactList(List.CheckedIndices.Cast(Of Integer).Select(Function(i) All(i)))
            End Get
        End Property
    End Class

End Namespace

Namespace Act.UI.GroupCompanyPicker

    ''' <summary>Picks companies or groups; the ones set before showing start selected.</summary>
    Public Class SelectGroupCompanyDialog
        Inherits Form

        Private ReadOnly Framework As ActFramework
        Private ReadOnly List As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
        Private Companies As Companies.CompanyList
        Private Groups As Groups.GroupList

        Public Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
            Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Controls.Add(List)
            Controls.Add(ok)
            AcceptButton = ok
        End Sub

        Public Property StartWithCompanies As Boolean

        Public Property SelectedCompanies As Companies.CompanyList
            Get
                Return New Companies.CompanyList(List.CheckedIndices.Cast(Of Integer).Select(Function(i) Companies(i)))
            End Get
            Set(ByVal value As Companies.CompanyList)
                Companies = Framework.Companies.GetCompanies(Nothing)
                Fill(Companies.Select(Function(c) c.Name), Companies.Select(Function(c) value IsNot Nothing AndAlso value.Exists(Function(v) v.ID = c.ID)))
            End Set
        End Property

        Public Property SelectedGroups As Groups.GroupList
            Get
                Return New Groups.GroupList(List.CheckedIndices.Cast(Of Integer).Select(Function(i) Groups(i)))
            End Get
            Set(ByVal value As Groups.GroupList)
                Groups = Framework.Groups.GetGroups(Nothing)
                Fill(Groups.Select(Function(g) g.Name), Groups.Select(Function(g) value IsNot Nothing AndAlso value.Exists(Function(v) v.ID = g.ID)))
            End Set
        End Property

        Private Sub Fill(ByVal Names As IEnumerable(Of String), ByVal Checked As IEnumerable(Of Boolean))
            List.Items.Clear()
            For Each item In Names.Zip(Checked, Function(n, c) New With {n, c})
                List.Items.Add(item.n, item.c)
            Next
            Text = If(StartWithCompanies, "Select Companies", "Select Groups")
        End Sub
    End Class

End Namespace

Namespace Act.UI.Database

    ''' <summary>A step-by-step process of ACT!'s define-fields dialog.</summary>
    Public MustInherit Class UIProcess
        Friend ReadOnly Framework As ActFramework
        Friend ReadOnly Field As FieldDescriptor
        Protected Sub New(ByVal Framework As ActFramework, ByVal Field As FieldDescriptor)
            Me.Framework = Framework
            Me.Field = Field
        End Sub
    End Class

    ''' <summary>Changes one field's definition; Finish saves it.</summary>
    Friend Class UpdateFieldProcess
        Inherits UIProcess
        Friend Sub New(ByVal Framework As ActFramework, ByVal Field As FieldDescriptor)
            MyBase.New(Framework, Field)
        End Sub
        Friend Sub Finish()
            Framework.Fields.Save(Field)
        End Sub
    End Class

    Public Class DefineFieldsDialog
        Inherits Form
        Private ReadOnly Framework As ActFramework
        Public Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub
        Public Property CurrentProcess As UIProcess
    End Class

End Namespace

Namespace Act.UI.Database.Pages

    ''' <summary>The define-fields page that sets who may see and change a field (its access type).</summary>
    Friend Class FieldSecurityPage
        Inherits UserControl

        Private updateProcess As UpdateFieldProcess
        Private wizard As DefineFieldsDialog
        Private ReadOnly Choices As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}

        Friend Sub New(ByVal Framework As ActFramework, ByVal Field As FieldDescriptor)
            Choices.Items.AddRange([Enum].GetNames(GetType(MetaData.Column.AccessTypeNum)))
            Choices.SelectedItem = Field.AccessType.ToString
            AddHandler Choices.SelectedIndexChanged, Sub()
                                                         Field.AccessType = CType([Enum].Parse(GetType(MetaData.Column.AccessTypeNum), CStr(Choices.SelectedItem)), MetaData.Column.AccessTypeNum)
                                                         If updateProcess IsNot Nothing Then updateProcess.Finish()
                                                     End Sub
            Controls.Add(Choices)
            Controls.Add(New Label With {.Text = "Access to " & Field.Name & ":", .Dock = DockStyle.Top})
        End Sub

        Private Sub OnFocus()
            Choices.Focus()
        End Sub
    End Class

End Namespace
