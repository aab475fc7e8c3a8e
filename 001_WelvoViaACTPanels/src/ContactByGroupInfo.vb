' Exposes the contacts of one chosen group as a dashboard data component built on
' ACTEntityComponent. The group is picked in a SelectGroup dialog returned by PropertiesForm, and
' that dialog's Closed handler copies the chosen GroupID back. Components then reads the contacts
' from the base class's Group and brackets the fetch with the retrieve-begin and retrieve-complete
' notifications. The field properties supply what the panel can list, chart and show by default,
' and the right-click action sends selected rows back into the ACT! contact views. Clone copies
' the component by writing it to XML and reading that into a fresh instance.
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Shared.Collections
Imports WelvoVia

Public Class ContactByGroupInfo
    Inherits ACTEntityComponent


    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Contacts By Group"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Contacts By Group allows users to display a list of contacts within a group."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Contact"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Contact
        End Get
    End Property

    ''' <summary>
    ''' Requires the framework application as well as an allowed version, since GoToContact looks
    ''' contacts up through Globals.ACTApp.
    ''' </summary>
    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            Return Globals.IsVersionAllowed AndAlso Not (Globals.ACTApp Is Nothing)
        End Get
    End Property


    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Each read builds a new dialog seeded with the current GroupID and attaches the close
    ''' handler, so read this property once per dialog shown.
    ''' </summary>
    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            Dim SG As New SelectGroup(GroupID)
            AddHandler SG.Closed, AddressOf PropertiesForm_Closed
            Return SG
        End Get
    End Property


    ''' <summary>
    ''' Runs when the dialog closes. It detaches itself first so the form no longer holds a
    ''' reference to this component, then copies the dialog's GroupID back however the dialog was
    ''' closed.
    ''' </summary>
    Private Sub PropertiesForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveHandler CType(sender, System.Windows.Forms.Form).Closed, AddressOf PropertiesForm_Closed

        GroupID = CType(sender, SelectGroup).GroupID
    End Sub


    ''' <summary>
    ''' Same field as DefaultGraphCategoryField: the contact's record manager user name.
    ''' </summary>
    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.MANAGERUSERNAME")
        End Get
    End Property

    ''' <summary>
    ''' Returns contact, company and activity fields together, in that order, as one flat list.
    ''' </summary>
    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim ret As New ArrayList
            ret.AddRange(ACTComponentController.GetContactFields)
            ret.AddRange(ACTComponentController.GetCompanyFields)
            ret.AddRange(ACTComponentController.GetActivityFields)

            Return ret
        End Get
    End Property

    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            Dim al As New ArrayList
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_CITY"))                        'CITY
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_COUNTRYNAME"))           'COUNTRY
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.CREATEDATE"))                        'CREATE DATE
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.CATEGORY"))                           'CATEGORY
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.MANAGERUSERNAME"))             'RECORD MANAGER
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_STATE"))              'STATE
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.REFERREDBY"))                       'REFERRED BY
            Return al
        End Get
    End Property

    ''' <summary>
    ''' Eight starting columns, each wrapping a contact field with the same value 100; they appear
    ''' in the order they are added here.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim al As New ArrayList
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.COMPANYNAME"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.FULLNAME"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_PHONE"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_LINE1"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_CITY"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_STATE"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_EMAIL"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.CATEGORY"), 100))
            Return al
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Adds nothing to the base class's XML; Clone depends on this pair writing and reading the
    ''' same layout.
    ''' </summary>
    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)
    End Sub

    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
    End Sub

    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ShowSelectUserButton() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property ShowSelectGroupButton() As Boolean
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' A collection assigned through the setter wins and is returned as is. Otherwise each read
    ''' fetches the group's contacts again without storing them in _Components, raising the begin
    ''' notification before the fetch and the complete notification after it.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            If Not _Components Is Nothing Then
                Return _Components
            End If
            onRetrieveDataBegin(Me, New System.EventArgs)
            Dim cl As ContactList = Group.GetContacts(Nothing)
            onRetrieveDataComplete(Me, New System.EventArgs)
            Return cl
        End Get
        Set(ByVal Value As System.Collections.ICollection)
            _Components = Value
        End Set
    End Property

    Overrides Sub DoubleClickAction(ByVal Component As Object)
    End Sub

    ''' <summary>
    ''' The action is offered only when the ACT! user interface is present, because GoToContact
    ''' drives Globals.ACTUI.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim ret As New Generic.List(Of RightClickAction)
            If Not Globals.ACTUI Is Nothing Then
                ret.Add(New RightClickAction("Go To Contact", AddressOf GoToContact))
            End If
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Collects the IDs of the Contact objects stored in the selected list items' Tag, makes them
    ''' the current contact list and switches view. Items without a Tag are skipped, and a Tag that
    ''' is not a Contact fails the cast. Example: three selected rows, one with no Tag, give two IDs
    ''' and the list view. A single ID opens the detail view, and so does zero.
    ''' </summary>
    Private Sub GoToContact(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then

            Dim cids As New ArrayList
            For Each lvw As System.Windows.Forms.ListViewItem In e.SelectedObjects
                If Not lvw.Tag Is Nothing Then cids.Add(CType(lvw.Tag, Act.Framework.Contacts.Contact).ID)
            Next
            ' The ArrayList holds boxed Guids, so ToArray with GetType(Guid) is needed to get the
            ' typed Guid() that GetContactsByID takes.
            Globals.ACTUI.ApplicationState.SetCurrentContactList(Globals.ACTApp.Contacts.GetContactsByID(Nothing, CType(cids.ToArray(GetType(Guid)), Guid())), Nothing)
            If cids.Count > 1 Then
                Globals.ACTUI.UIContactManager.ShowListView()
            Else
                Globals.ACTUI.UIContactManager.ShowDetailView()
            End If

        End If
    End Sub

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            Return New Generic.List(Of KPI)
        End Get
    End Property

    ''' <summary>
    ''' Deep-copies by round-tripping through XML, so anything Serialize does not write is not
    ''' carried over. The new instance is created through Activator, which needs a public
    ''' parameterless constructor.
    ''' </summary>
    Public Overrides Function Clone() As IDataComponent
        'USING THE XML WORKS FOR MULTIPLE GROUPS
        Dim x As IDataComponent
        Dim xw As Xml.XmlWriterSettings = New Xml.XmlWriterSettings()
        ' Indentation and new lines add whitespace nodes to the text. The fixed count of Read
        ' calls below depends on these settings and on the layout Serialize produces.
        xw.NewLineChars = ControlChars.NewLine
        xw.Indent = True
        xw.IndentChars = ControlChars.Tab
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, xw)
        Me.Serialize(writer)
        writer.Flush()

        x = CType(Activator.CreateInstance(Me.GetType), IDataComponent)
        Dim rs As Xml.XmlReaderSettings = New Xml.XmlReaderSettings
        Dim reader As Xml.XmlReader = Xml.XmlReader.Create(New System.IO.StringReader(sb.ToString), rs)
        ' Three Reads move the reader past the leading nodes so it stands where the base
        ' Deserialize expects to begin. Changing the writer settings or the serialized layout can
        ' shift this count.
        reader.Read()
        reader.Read()
        reader.Read()

        x.Deserialize(reader)
        Return x
    End Function

End Class
