' Defines a contact dashboard component that lists contacts who referred others within a
' configurable date window, and keeps their referral counters up to date. The date range is held
' as raw strings that default to relative phrases, and it is resolved to dates only when read
' formatted. Serialize and Deserialize persist those raw strings, and Clone copies the component
' by round-tripping through them. Reading Components makes two passes over every contact. The
' first collects the IDs of contacts whose referral date falls in the range, and of those whose
' status mentions client. The second parses each contact's associator field, counts matching
' referrals, writes the counts back and returns contacts with at least one referral.
Imports Act.Framework
Imports Act.Data
Imports System.Xml
Imports Act.Shared.Collections
Imports Act.Framework.Contacts

Public Class PrideLorReferralInfo
    Inherits BaseACTComponent
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "PrideLor Referred By"
        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Contact
        End Get
    End Property

    ''' <summary>
    ''' Print does no drawing and returns False.
    ''' </summary>
    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Holds the raw range text exactly as it was set, either a phrase like the default or a date
    ''' string. An empty value is replaced by DefaultDateTo on the first read.
    ''' </summary>
    Private _DateTo As String

    Protected Overridable ReadOnly Property DefaultDateTo() As String
        Get
            Return "Next 30 Days"
        End Get
    End Property
    ''' <summary>
    ''' With Formatted True, which is the default, the stored text is trimmed and passed to
    ''' WelvoVia.Globals.GetDateFromString with False as its second argument. With Formatted False,
    ''' the trimmed raw text is returned. The setter ignores Formatted and stores Value untrimmed.
    ''' </summary>
    Public Overridable Property DateTo(Optional ByVal Formatted As Boolean = True) As String
        Get
            ' In Visual Basic a Nothing string, such as one from an absent XML attribute, compares
            ' equal to an empty string. It is therefore also replaced by the default, which is
            ' written back into the field and kept.
            If _DateTo = "" Then _DateTo = DefaultDateTo
            If Formatted Then
                Return WelvoVia.Globals.GetDateFromString(Trim(_DateTo), False)
            Else
                Return Trim(_DateTo)
            End If
        End Get
        Set(ByVal Value As String)
            _DateTo = Value
        End Set
    End Property

    Private _DateFrom As String

    Protected Overridable ReadOnly Property DefaultDateFrom() As String
        Get
            Return "Last 30 Days"
        End Get
    End Property

    ''' <summary>
    ''' Works like DateTo, except that the formatted read calls GetDateFromString without a second
    ''' argument, so that function's own default applies.
    ''' </summary>
    Public Overridable Property DateFrom(Optional ByVal Formatted As Boolean = True) As String
        Get
            If _DateFrom = "" Then _DateFrom = DefaultDateFrom
            If Formatted Then
                Return WelvoVia.Globals.GetDateFromString(Trim(_DateFrom))
            Else
                Return Trim(_DateFrom)
            End If
        End Get
        Set(ByVal Value As String)
            _DateFrom = Value
        End Set
    End Property

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' A new preferences form is built on each read and is given this instance through
            ' SetComponent before it is returned.
            Dim f As New PrideLorReferralPreferences
            f.SetComponent(Me)
            Return f
        End Get
    End Property

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            ' Uses the contact manager user name field, the same field that
            ' DefaultGraphCategoryField returns.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim al As New ArrayList
            ' Offers contact, company and activity fields together, in that order.
            al.AddRange(ACTComponentController.GetContactFields)
            al.AddRange(ACTComponentController.GetCompanyFields)
            al.AddRange(ACTComponentController.GetActivityFields)
            Return al
        End Get
    End Property
    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            Dim al As New ArrayList
            ' Seven contact fields, each looked up by its table-qualified name.
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_CITY"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_COUNTRYNAME"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.CREATEDATE"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.CATEGORY"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.MANAGERUSERNAME"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.BUSINESS_STATE"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.REFERREDBY"))
            Return al
        End Get
    End Property
    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim al As New ArrayList
            ' Eight default list columns, each 100 wide.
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
            ' No grouping field is set by default.
            Return Nothing
        End Get
    End Property

    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("ACTComponent")
        ' Type is written as 12, and Deserialize does not read it back.
        xw.WriteAttributeString("Type", CStr(12))
        xw.WriteStartElement("PridelorReferral")
        ' The raw, unformatted strings are saved, so a relative phrase such as the default stays
        ' relative after a reload instead of being fixed to one date.
        xw.WriteAttributeString("From", DateFrom(False))
        xw.WriteAttributeString("To", DateTo(False))
        xw.WriteEndElement()
        xw.WriteEndElement()
    End Sub
    Public Overrides Sub Deserialize(ByVal reader As XmlReader)
        ' Reading stops once the reader reaches the PridelorReferral element, after its
        ' attributes are taken. The ACTComponent wrapper and its Type attribute are not
        ' checked.
        Do
            reader.Read()
            If reader.NodeType = XmlNodeType.Element Then
                Select Case reader.LocalName
                    Case "ACTComponent"

                    Case "PridelorReferral"
                        Me.DateFrom = reader.Item("From")
                        ' The True argument has no effect, because the setter ignores Formatted.
                        Me.DateTo(True) = reader.Item("To")
                End Select
            End If
        Loop Until reader.LocalName = "PridelorReferral"
    End Sub

    Public Overrides Property Components() As System.Collections.ICollection
        Get
            ' Only the setter fills _Components, and the getter never stores al there. Without a
            ' prior set, each read rescans all contacts and rewrites their counters.
            If _Components IsNot Nothing Then
                Return _Components
            End If
            ' Begin and complete events bracket the scan, and both the normal path and the outer
            ' Catch raise onRetrieveDataComplete.
            onRetrieveDataBegin(Me, New System.EventArgs)
            Dim al As New ArrayList
            Try
                ' Fields are looked up by display name. If any lookup throws, the outer Catch
                ' reports the error, raises onRetrieveDataComplete and returns Nothing.
                Dim cfdBenefactor As ContactFieldDescriptor = Globals.ACTApp.Contacts.GetContactFieldDescriptor(Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("THE_ASSOCIATOR_GUIDS_BY_DC").TableName + "." + Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("THE_ASSOCIATOR_GUIDS_BY_DC").ColumnName, True)
                Dim cfdReferredDate As ContactFieldDescriptor = Globals.ACTApp.Contacts.GetContactFieldDescriptor(Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("Referral Date").TableName + "." + Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("Referral Date").ColumnName, True)
                Dim cfdNumOfFundedreferrals As ContactFieldDescriptor = Globals.ACTApp.Contacts.GetContactFieldDescriptor(Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("Num of Funded Referrals").TableName + "." + Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("Num of Funded Referrals").ColumnName, True)
                Dim cfdNumOfReferrals As ContactFieldDescriptor = Globals.ACTApp.Contacts.GetContactFieldDescriptor(Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("Num of Referrals").TableName + "." + Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("Num of Referrals").ColumnName, True)
                Dim cfdStatus As ContactFieldDescriptor = Globals.ACTApp.Contacts.GetContactFieldDescriptor(Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("ID/Status").TableName + "." + Globals.ACTApp.Fields.GetFields(Act.Framework.RecordType.Contact).Item("ID/Status").ColumnName, True)
                ' GetContacts(Nothing) fetches the full contact list, which both passes below
                ' walk.
                Dim cl As Act.Framework.Contacts.ContactList = Globals.ACTApp.Contacts.GetContacts(Nothing)
                ' If any of these four descriptors is missing, both passes are skipped and an
                ' empty list is returned.
                If cfdBenefactor IsNot Nothing AndAlso cfdReferredDate IsNot Nothing AndAlso cfdNumOfFundedreferrals IsNot Nothing AndAlso cfdStatus IsNot Nothing Then
                    Dim referrals As New ArrayList
                    Dim referrerList As New ArrayList
                    For Each con As Contact In cl
                        Dim referredDate As String = cfdReferredDate.GetValue(con)
                        If referredDate IsNot Nothing AndAlso referredDate.Length > 0 Then
                            Dim dtReferredDate As Date
                            ' The window is inclusive at both ends. DateFrom and DateTo are
                            ' resolved again and converted with CDate for each contact that has a
                            ' parsable date. A referral dated exactly at the resolved DateTo value
                            ' counts, while one a day later does not.
                            If Date.TryParse(referredDate, dtReferredDate) AndAlso dtReferredDate >= CDate(DateFrom) AndAlso dtReferredDate <= CDate(DateTo(True)) Then
                                ' Guid.ToString yields lowercase text, so these IDs can match the
                                ' lowercased values parsed in the second pass.
                                referrals.Add(con.ID.ToString)
                                Dim status As String = cfdStatus.GetValue(con)
                                ' The status match is case-insensitive and by substring, so any
                                ' status containing client counts as funded. Every funded ID is
                                ' also in referrals.
                                If status IsNot Nothing AndAlso LCase(status).Contains("client") Then
                                    referrerList.Add(con.ID.ToString)
                                End If
                            End If
                        End If
                    Next
                    ' In the second pass, every contact gets its two counters recomputed and
                    ' written back, not only those tied to in-range referrals.
                    For Each con As Contact In cl
                        Try
                            Dim benefactor As String = cfdBenefactor.GetValue(con)
                            Dim countOfReferrals As Integer = 0
                            Dim countOfFundedReferrals As Integer = 0
                            If benefactor IsNot Nothing AndAlso benefactor.Length > 0 Then
                                ' Associator text is a list of entries separated by |, each in the
                                ' form id=type:relation. For "x=ABC:Referral|y=DEF:Other", the
                                ' first entry gives type "abc" and relation "referral", and it
                                ' counts if abc is in referrals. The second entry is ignored
                                ' because of its relation. Empty pieces from doubled or trailing
                                ' separators are skipped.
                                Dim arr() As String = benefactor.Split("|")
                                For Each associator As String In arr
                                    If associator.Length > 0 Then
                                        ' An entry with no "=" or no ":" makes the indexing below
                                        ' throw. The per-contact Catch then shows a message and
                                        ' skips the rest of that contact, including its counter
                                        ' updates.
                                        Dim arrField() As String = associator.Split("=")
                                        Dim id As String = arrField(0)
                                        Dim type As String = LCase(arrField(1).Split(":")(0))
                                        Dim associatorRelationTo As String = LCase(arrField(1).Split(":")(1))
                                        ' Four spellings of the relation are accepted, and any
                                        ' other relation is not counted.
                                        If associatorRelationTo = "referral" OrElse associatorRelationTo = "refferal" OrElse associatorRelationTo = "refferal(s)" OrElse associatorRelationTo = "referral(s)" Then
                                            ' The value in type, not id, is matched against the
                                            ' referred contact IDs. If the same referred contact
                                            ' is listed twice, it is counted twice.
                                            If referrals.Contains(type) Then
                                                countOfReferrals += 1
                                            End If
                                            If referrerList.Contains(type) Then
                                                countOfFundedReferrals += 1
                                            End If
                                        End If
                                    End If
                                Next
                                ' Only contacts with at least one in-range referral are returned,
                                ' and funded counts alone do not qualify a contact.
                                If countOfReferrals > 0 Then
                                    al.Add(con)
                                End If
                            End If
                            'Update count of referrals
                            If Not cfdNumOfReferrals.GetValue(con) = countOfReferrals Then
                                ' Writing only when the stored value differs avoids an Update for
                                ' unchanged contacts. A contact with no associator text has its
                                ' counters reset to 0.
                                cfdNumOfReferrals.SetValue(con, countOfReferrals)
                                con.Update()
                            End If
                            'Update count of Propsect/Client
                            If Not cfdNumOfFundedreferrals.GetValue(con) = countOfFundedReferrals Then
                                cfdNumOfFundedreferrals.SetValue(con, countOfFundedReferrals)
                                con.Update()
                            End If
                            'End update count of referrals
                        Catch ex As Exception
                            ' Errors are reported per contact, so one bad record does not stop the
                            ' scan of the others.
                            MsgBox("Contact - " & con.FullName & " has a problem")
                        End Try
                    Next
                End If
                onRetrieveDataComplete(Me, New System.EventArgs)
                Return al
            Catch ex As Exception
                ErrorController.HandleError(ex, "Referral data could not be loaded")
                onRetrieveDataComplete(Me, New System.EventArgs)
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As System.Collections.ICollection)
            _Components = Value
        End Set
    End Property

    Public Overrides Sub DoubleClickAction(ByVal Component As Object)

    End Sub
    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim myActions As New List(Of RightClickAction)
            ' The action is offered only when the ACT UI object is available.
            If Globals.ACTUI IsNot Nothing Then
                myActions.Add(New RightClickAction("Go To Contact", AddressOf GoToContact))
            End If
            Return myActions
        End Get
    End Property
    Private Sub GoToContact(ByVal sender As System.Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            Dim arryContacts As New ArrayList
            ' Each selected item's Tag is cast to a Contact, and items without a Tag are skipped.
            For Each lvItem As ListViewItem In e.SelectedObjects
                If lvItem.Tag IsNot Nothing Then
                    arryContacts.Add(DirectCast(lvItem.Tag, Act.Framework.Contacts.Contact).ID)
                End If
            Next
            ' The collected IDs become the current contact list. More than one ID opens the list
            ' view; otherwise the detail view opens, which also happens when no item had a Tag.
            Globals.ACTUI.ApplicationState.SetCurrentContactList(Globals.ACTApp.Contacts.GetContactsByID(Nothing, arryContacts.ToArray(GetType(System.Guid))), Nothing)
            If arryContacts.Count > 1 Then
                Globals.ACTUI.UIContactManager.ShowListView()
            Else
                Globals.ACTUI.UIContactManager.ShowDetailView()
            End If
        End If
    End Sub
    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            ' Returns no KPIs, as a new empty list on each read.
            Return New List(Of KPI)
        End Get
    End Property

    Public Overrides Function Clone() As IDataComponent
        Dim xsWriterSettings As New XmlWriterSettings
        xsWriterSettings.NewLineChars = vbCrLf
        xsWriterSettings.Indent = True
        xsWriterSettings.IndentChars = ControlChars.Tab
        Dim sb As New System.Text.StringBuilder
        ' Cloning round-trips through the XML produced by Serialize, so only the two date range
        ' strings carry over and _Components starts unset in the copy.
        Dim xWriter As XmlWriter = XmlWriter.Create(sb, xsWriterSettings)
        Me.Serialize(xWriter)
        ' Flush pushes buffered output into sb before it is read back.
        xWriter.Flush()

        ' The copy has the runtime type of this instance, so a subclass clones as itself. That
        ' type needs a public parameterless constructor.
        Dim acCloned As IDataComponent = DirectCast(System.Activator.CreateInstance(Me.GetType), IDataComponent)
        Dim xsReaderSettings As XmlReaderSettings = New XmlReaderSettings
        Dim xsReader As XmlReader = XmlReader.Create(New IO.StringReader(sb.ToString), xsReaderSettings)
        ' Reading stops at the PridelorReferral element, which is the inner element Serialize
        ' wrote.
        acCloned.Deserialize(xsReader)

        Return acCloned
    End Function
End Class
