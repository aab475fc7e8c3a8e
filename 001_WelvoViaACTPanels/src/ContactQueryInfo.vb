' Runs a user-built ACT! contact query and exposes the matching contacts as a dashboard data
' component. PropertiesForm returns a QueryDialog prefilled from the saved XML. When that dialog
' closes with anything but Cancel, QL_Closing stores both the criteria array and the dialog's XML.
' Components feeds the criteria to the ACT! lookup, while Serialize and Deserialize persist only
' the XML and rebuild the criteria from it on load. Clone relies on that round trip to produce a
' separate copy.
Imports Act.Framework.Contacts
Imports Act.Framework.Lookups
Imports WelvoVia

Public Class ContactQueryInfo
    Inherits BaseACTComponent

    ''' <summary>
    ''' Criteria and _XML describe the same query: XML is what gets saved, and Criteria is what
    ''' Components runs. Setting one does not update the other, so code outside QL_Closing and
    ''' Deserialize must set both.
    ''' </summary>
    Private _Criteria() As Criteria
    Private _XML As String = ""
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Contact Query"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Contact Query allows users to filter from any Contact field in ACT! by an advanced query."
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
    ''' Requires the framework application because the dialog, the lookup and Deserialize all use
    ''' Globals.ACTApp.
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
    ''' Each read builds a new dialog and attaches the closing handler. While XML still holds its
    ''' initial empty value, no saved query is loaded into it.
    ''' </summary>
    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            Dim Q As New QueryDialog(Globals.ACTApp, QueryDialog.LookupComponents.Contact)
            AddHandler Q.Closing, AddressOf QL_Closing
            If XML <> "" Then
                Q.LoadFromXML(XML)
            End If
            Return Q
        End Get
    End Property

    Private Sub QL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        RemoveHandler CType(sender, System.Windows.Forms.Form).Closing, AddressOf QL_Closing
        ' A cancelled dialog leaves the stored query as it was. Otherwise both Criteria and XML
        ' are overwritten from the dialog, which keeps them describing the same query.
        If CType(sender, System.Windows.Forms.Form).DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        ' The dialog's Lookup collection is copied into a typed Criteria array, which is what
        ' Components later runs.
        Criteria = CType(CType(sender, QueryDialog).Lookup.ToArray(GetType(Act.Framework.Lookups.Criteria)), Act.Framework.Lookups.Criteria())
        XML = CType(sender, QueryDialog).SaveToXML
    End Sub


    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.MANAGERUSERNAME")
        End Get
    End Property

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

    ''' <summary>
    ''' Same field as fdRecordManager: the contact's record manager user name.
    ''' </summary>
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
    ''' Writes only the query: an ACTComponent element tagged with the component type, and a
    ''' ContactQuery child whose Data attribute carries the query XML as text, escaped by the
    ''' writer. MyBase.Serialize is not called.
    ''' </summary>
    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("ACTComponent")
        xw.WriteAttributeString("Type", Globals.ComponentTypes.Contact)

        xw.WriteStartElement("ContactQuery")
        xw.WriteAttributeString("Data", XML)
        xw.WriteEndElement() ' ContactQuery

        xw.WriteEndElement() ' ACTComponent
    End Sub

    ''' <summary>
    ''' Advances node by node until it reaches the ContactQuery element, so it works whether the
    ''' reader starts before ACTComponent or on it. The ACTComponent case matches and does nothing,
    ''' and the reader is left on the ContactQuery node.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        With reader
            Do
                .Read()
                If .NodeType = System.Xml.XmlNodeType.Element Then
                    Select Case .LocalName
                        Case "ACTComponent"
                        Case "ContactQuery"
                            ' XML is restored first and Criteria is rebuilt from it, which keeps
                            ' the two in step.
                            XML = reader("Data")
                            Criteria = Query.LoadFromXML(Globals.ACTApp, XML)
                    End Select
                End If
            Loop While .LocalName <> "ContactQuery"
        End With
    End Sub

    Public Property XML() As String
        Get
            Return _XML
        End Get
        Set(ByVal value As String)
            _XML = value
        End Set
    End Property

    Public Property Criteria() As Criteria()
        Get
            Return _Criteria
        End Get
        Set(ByVal value As Criteria())
            _Criteria = value
        End Set
    End Property

    ''' <summary>
    ''' A collection assigned through the setter is returned as is. Otherwise every read runs the
    ''' query again. The begin notification is raised first, and the complete notification is raised
    ''' on each exit path. That includes no criteria, a validation failure and any other error, all
    ''' of which return Nothing.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            If Not _Components Is Nothing Then
                Return _Components
            End If
            onRetrieveDataBegin(Me, New System.EventArgs)
            If Not Criteria Is Nothing AndAlso Criteria.Length > 0 Then
                ' The lookup runs on the array returned by Query.GetRealDates rather than on
                ' Criteria directly.
                Dim CNP As Act.Framework.Lookups.Criteria() = Query.GetRealDates(Criteria)
                Dim cl As ContactList
                Dim clu As Act.Framework.Lookups.ContactLookup

                Try
                    ' Saves the opening parentheses count of the first criterion and the closing
                    ' count of the last one before the lookup. If the lookup call changed them,
                    ' the next two lines put the saved values back. Example: the first
                    ' LeftParentheses reads 2 and the last RightParentheses reads 1 before the
                    ' call. If the first reads 0 afterwards, it is set back to 2, while the last,
                    ' still 1, is left alone.
                    Dim lp As Byte = CNP(0).LeftParentheses, rp As Byte = CNP(CNP.Length - 1).RightParentheses
                    clu = Globals.ACTApp.Lookups.LookupContactsReplace(CNP, True, True)
                    If CNP(0).LeftParentheses <> lp Then CNP(0).LeftParentheses = lp
                    If CNP(CNP.Length - 1).RightParentheses <> rp Then CNP(CNP.Length - 1).RightParentheses = rp
                    cl = clu.GetContacts(Nothing)
                    onRetrieveDataComplete(Me, New System.EventArgs)
                Catch ex As Act.Framework.Lookups.CriteriaValidationException
                    onRetrieveDataComplete(Me, New System.EventArgs)
                    Return Nothing
                Catch ex As System.Exception
                    MsgBox("Your query is invalid.", MsgBoxStyle.Critical)
                    Logging.WriteToLog("Your query is invalid.", Logging.DiagnosticLevel.Warning)
                    onRetrieveDataComplete(Me, New System.EventArgs)
                    Return Nothing
                End Try
                Return cl
            Else
                onRetrieveDataComplete(Me, New System.EventArgs)
                Return Nothing
            End If
        End Get
        Set(ByVal value As System.Collections.ICollection)
            _Components = value
        End Set
    End Property

    Overrides Sub DoubleClickAction(ByVal Component As Object)
    End Sub


    ''' <summary>
    ''' Offered only when the ACT! user interface is present, because GoToContact drives
    ''' Globals.ACTUI.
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
    ''' IDs from the Contact in each selected item's Tag become the current contact list, skipping
    ''' items without a Tag. More than one ID opens the list view; one or none opens the detail
    ''' view. Example: two selected rows holding contacts give two IDs and the list view.
    ''' </summary>
    Private Sub GoToContact(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)

        If e.SelectedObjects.Count > 0 Then

            Dim cids As New ArrayList
            For Each lvw As System.Windows.Forms.ListViewItem In e.SelectedObjects
                If Not lvw.Tag Is Nothing Then cids.Add(CType(lvw.Tag, Act.Framework.Contacts.Contact).ID)
            Next
            ' ToArray with GetType(Guid) turns the boxed Guids into the typed Guid() that
            ' GetContactsByID takes.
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
    ''' Copies by writing this component to XML and reading it into a new instance made by
    ''' Activator, which needs a public parameterless constructor. No nodes are skipped before
    ''' Deserialize, because its own loop reads forward to the ContactQuery element. The copy holds
    ''' the saved XML and the criteria rebuilt from it, but not any collection assigned to
    ''' Components.
    ''' </summary>
    Public Overrides Function Clone() As IDataComponent
        Dim x As IDataComponent
        Dim xw As Xml.XmlWriterSettings = New Xml.XmlWriterSettings()
        xw.NewLineChars = ControlChars.NewLine
        xw.Indent = True
        xw.IndentChars = ControlChars.Tab
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, xw)
        Me.Serialize(writer)
        writer.Flush()

        x = CType(Activator.CreateInstance(Me.GetType), IDataComponent)
        Dim rs As Xml.XmlReaderSettings = New Xml.XmlReaderSettings
        Dim reader As Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(sb.ToString), rs)
        x.Deserialize(reader)
        Return x
    End Function


    Public Overrides ReadOnly Property IsDepricated() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
