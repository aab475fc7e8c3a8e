' Lets the user build an advanced company query in a QueryDialog and returns the companies that
' match it. The query is held in two forms. The XML text is what the dialog reloads and what
' Serialize writes, and the parsed Criteria array is what Components runs. Closing the dialog
' without cancelling refreshes both forms, while Deserialize rebuilds Criteria from saved XML.
' Clone copies a component by serializing it and deserializing into a new instance. Components
' validates the criteria, runs an ACT! company lookup and raises begin and complete events around
' the retrieval.
Imports WelvoVia
Imports Act.Framework.Lookups
Imports System.Collections.Generic
Imports System.ComponentModel
Imports WelvoVia.ACTPanels.Globals
Imports System.Data.SqlClient
Imports Act.Framework
Imports Act.Framework.DataLinq
Imports Act.Framework.Companies
Public Class CompanyQueryInfo
    Inherits BaseACTComponent

    ''' <summary>
    ''' This is the parsed form of the query that Components runs. When it is Nothing or empty,
    ''' Components returns Nothing.
    ''' </summary>
    Private Criteria() As Act.Framework.Lookups.Criteria
    ''' <summary>
    ''' This is the saved XML form of the query. It stays empty until the dialog is accepted or a
    ''' saved component is loaded.
    ''' </summary>
    Private XML As String = ""

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Company Query"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Company Query allows users to filter from any Company field in ACT! by an advanced query."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Company"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As WelvoVia.ACTPanels.Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.CompanyQuery
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            Return Globals.IsVersionAllowed AndAlso Not Globals.ACTApp Is Nothing
        End Get
    End Property

    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' A new dialog is created each time and preloaded with the last accepted query, so the
            ' user edits that query rather than starting over.
            Dim f As New QueryDialog(Globals.ACTApp, QueryDialog.LookupComponents.Company)
            f.LookupComponent = QueryDialog.LookupComponents.Company
            AddHandler f.Closing, AddressOf QL_Closing

            If XML <> "" Then
                f.LoadFromXML(XML)
            End If

            Return f
        End Get
    End Property

    Private Sub QL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The handler is detached first, so it acts at most once per dialog instance.
        RemoveHandler CType(sender, System.Windows.Forms.Form).Closing, AddressOf QL_Closing

        ' A cancelled dialog leaves the stored query as it was. Otherwise the dialog's current
        ' query replaces the stored one.
        If CType(sender, System.Windows.Forms.Form).DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        ' The dialog's Lookup entries become the criteria array, and SaveToXML captures the same
        ' query for saving and for reloading the dialog.
        Me.Criteria = CType(CType(sender, QueryDialog).Lookup.ToArray(GetType(Act.Framework.Lookups.Criteria)), Act.Framework.Lookups.Criteria())
        Me.XML = CType(sender, QueryDialog).SaveToXML()
    End Sub

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Company, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim tAl As New ArrayList
            tAl.AddRange(ACTComponentController.GetCompanyFields)
            Return tAl
        End Get
    End Property

    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            Dim al As New ArrayList
            ' Five fields are offered for quick graph selection: city, country, create date,
            ' manager and state.
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.BUSINESS_CITY"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.BUSINESS_COUNTRYNAME"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.CREATEDATE"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.MANAGERUSERNAME"))
            al.Add(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.BUSINESS_STATE"))
            Return al
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get

            Dim al As New ArrayList
            ' The default list columns are name, phone, first address line, city and state, each
            ' 100 wide.
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.NAME"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.BUSINESS_PHONE"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.BUSINESS_LINE1"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.BUSINESS_CITY"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.BUSINESS_STATE"), 100))
            Return al
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.CompanyQuery, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property IsDepricated() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("ACTComponent")
        ' Type is written as the enum's integer value, which identifies the component kind when
        ' the XML is read back.
        xw.WriteAttributeString("Type", CInt(Globals.ComponentTypes.CompanyQuery))

        xw.WriteStartElement("CompanyQuery")
        ' The whole query is stored as a single XML string in the Data attribute of an otherwise
        ' empty CompanyQuery element.
        xw.WriteAttributeString("Data", XML)
        xw.WriteEndElement()

        xw.WriteEndElement()
    End Sub

    Public Overrides Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        ' The reader moves forward node by node, passing over the ACTComponent element. The loop
        ' stops once the reader sits on the CompanyQuery node, leaving the reader positioned
        ' there.
        Do
            reader.Read()

            If reader.NodeType = System.Xml.XmlNodeType.Element Then
                Dim action As String = reader.LocalName

                If action = "ACTComponent" Then
                ElseIf action = "CompanyQuery" Then

                    Me.XML = reader.Item("Data")
                    ' Criteria are rebuilt from the XML, so Components can run right after loading
                    ' without opening the dialog.
                    Me.Criteria = Act.WelvoVia.QueryFramework.Query.LoadFromXML(Globals.ACTApp, Me.XML)
                End If

            End If
        Loop While reader.LocalName <> "CompanyQuery"
    End Sub

    Public Overrides Property Components() As System.Collections.ICollection
        Get
            ' An assigned component list takes precedence over running the query.
            If Not Me._Components Is Nothing Then
                Return Me._Components
            End If

            onRetrieveDataBegin(Me, New System.EventArgs())

            If Not Me.Criteria Is Nothing AndAlso Me.Criteria.Length > 0 Then
                ' The lookup runs on this converted array, while Criteria itself stays as the user
                ' defined it.
                Dim realCriteria() As Act.Framework.Lookups.Criteria = Act.WelvoVia.QueryFramework.Query.GetRealDates(Me.Criteria)

                Try
                    ' If ACT! rejects the query, a message is shown and logged, and Nothing is
                    ' returned after the complete event.
                    Globals.ACTApp.Lookups.ValidateCriteria(realCriteria)
                Catch ex As Exception
                    MsgBox("Your query is invalid.", MsgBoxStyle.Critical)
                    Logging.WriteToLog("Your query is invalid.", Logging.DiagnosticLevel.Errors)
                    onRetrieveDataComplete(Me, New System.EventArgs())
                    Return Nothing
                End Try

                Try
                    ' Each criterion's left and right parenthesis counts are copied by position
                    ' before the lookup. The arrays have one more slot than there are criteria.
                    Dim leftp(Criteria.Length) As Byte
                    Dim rightp(Criteria.Length) As Byte
                    Dim count As Integer = 0
                    For Each c As Act.Framework.Lookups.Criteria In Criteria
                        leftp(count) = c.LeftParentheses
                        rightp(count) = c.RightParentheses
                        count += 1
                    Next

                    Dim lookup As CompanyLookup = Globals.ACTApp.Lookups.LookupCompaniesReplace(realCriteria)

                    count = 0
                    For Each c As Act.Framework.Lookups.Criteria In Criteria
                        ' The saved values are written back after the lookup, so the stored
                        ' criteria carry the same parentheses as before it, whatever the lookup
                        ' did to them.
                        c.LeftParentheses = leftp(count)
                        c.RightParentheses = rightp(count)
                        count += 1
                    Next

                    ' The result is returned but not stored, so the query runs again on the next
                    ' read unless a list is assigned.
                    Dim companies As CompanyList = lookup.GetCompanies(Nothing)
                    onRetrieveDataComplete(Me, New System.EventArgs())
                    Return companies
                Catch ex As Act.Framework.Lookups.CriteriaValidationException
                    onRetrieveDataComplete(Me, New System.EventArgs())
                    Return Nothing
                End Try
            Else
                ' With no criteria there is nothing to search, so Nothing is returned after the
                ' complete event.
                onRetrieveDataComplete(Me, New System.EventArgs())
                Return Nothing
            End If
        End Get
        Set(ByVal value As System.Collections.ICollection)
            Me._Components = value

        End Set
    End Property


    Public Overrides Sub DoubleClickAction(ByVal Component As Object)
    End Sub

    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim al As New List(Of RightClickAction)

            ' Only Go To is offered, and only when the ACT! UI is present; this component has no
            ' delete action.
            If (Not Globals.ACTUI Is Nothing) Then
                al.Add(New WelvoVia.RightClickAction("Go To Company", AddressOf GoToCompany))
            End If

            Return al
        End Get
    End Property

    Private Sub GoToCompany(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            ' Selected IDs are reloaded by ID. One company opens in detail view, and several
            ' become the current list shown in list view.
            Dim items As New ArrayList
            For Each item As System.Windows.Forms.ListViewItem In e.SelectedObjects
                If Not item.Tag Is Nothing Then
                    items.Add(DirectCast(item.Tag, Act.Framework.Companies.Company).ID)
                End If
            Next
            Dim companies As Act.Framework.Companies.CompanyList = Globals.ACTApp.Companies.GetCompaniesByID(Nothing, items.ToArray(GetType(Guid)))
            If items.Count = 0 Then
                Exit Sub
            ElseIf items.Count > 1 Then
                Globals.ACTUI.ApplicationState.CurrentCompanyList = companies
                Globals.ACTUI.UICompanyManager.ShowListView()
            Else
                Globals.ACTUI.UICompanyManager.ShowCompany(companies(0))
                Globals.ACTUI.UICompanyManager.ShowDetailView()
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            ' This component offers no KPIs, so an empty list is returned.
            Return New List(Of KPI)
        End Get
    End Property

    Public Overrides Function Clone() As IDataComponent
        ' The component is serialized to indented XML in memory, and that XML is then read back
        ' into a new object.
        Dim xwSettings As New Xml.XmlWriterSettings
        xwSettings.NewLineChars = vbCrLf
        xwSettings.Indent = True
        xwSettings.IndentChars = vbTab
        Dim myString As New System.Text.StringBuilder
        Dim xw As Xml.XmlWriter = System.Xml.XmlWriter.Create(myString, xwSettings)

        Me.Serialize(xw)
        xw.Flush()
        ' An instance of the runtime type is created, so a subclass clones to itself. That type
        ' needs a public parameterless constructor.
        Dim comp As IDataComponent = CType(System.Activator.CreateInstance(Me.GetType), IDataComponent)
        Dim xrSettings As New Xml.XmlReaderSettings
        Dim xr As Xml.XmlReader = System.Xml.XmlReader.Create(New IO.StringReader(myString.ToString), xrSettings)
        ' The copy receives the same XML and rebuilds its criteria from it. An assigned component
        ' list is not carried over.
        comp.Deserialize(xr)

        Return comp
    End Function

End Class
