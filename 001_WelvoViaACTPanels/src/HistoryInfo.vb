' HistoryInfo exposes activity history as a dashboard component. It supplies field lists, default
' columns and graph fields, then turns the user's settings into ACT! filter criteria: date range,
' users, history types and "regarding" text. Components passes those criteria and the resolved
' Group to Globals.ACTApp.Histories.GetHistories, and the KPIs and right-click actions read the
' returned histories. The Types and Regardings properties carry the history-specific settings.
' InnerSerialize writes them into a History element after the base content, and InnerDeserialize
' reads them back in the same order, so the two methods must change together.
Imports WelvoVia.Panel

Imports ACTUI = Act.UI.Framework
Imports System.ComponentModel
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing

Public Class HistoryInfo
    Inherits ACTEntityComponent

    ''' <summary>
    ''' Names of history types passed to the "in" criterion on HistoryType. It stays Nothing until
    ''' set or restored from XML.
    ''' </summary>
    Private _Types() As String
    Public Property Types() As String()
        Get
            Return _Types
        End Get
        Set(ByVal Value As String())
            _Types = Value
        End Set
    End Property
    ''' <summary>
    ''' A semicolon-separated list of text fragments. FilterCriteria turns each fragment into its
    ''' own "like" test on the Regarding field.
    ''' </summary>
    Private _Regardings As String
    Public Property Regardings() As String
        Get
            Return _Regardings
        End Get
        Set(ByVal Value As String)
            _Regardings = Value
        End Set
    End Property

#Region "Inherited"
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "History"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting History allows users to query and filter histories in the ACT! database and provides data such as cleared activities, incoming and outgoing emails and custom history types."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Notes/History"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.History
        End Get
    End Property

    ''' <summary>
    ''' The component is offered only when the version check passes and an ACT! application object
    ''' is available.
    ''' </summary>
    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            If Globals.IsVersionAllowed Then
                Return (Not Globals.ACTApp Is Nothing)
            Else
                Return False
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultDateTo() As String
        Get
            Return "Today"
        End Get
    End Property

    ''' <summary>
    ''' Each access builds a new preferences form and binds it to this instance, so callers get a
    ''' fresh form every time.
    ''' </summary>
    Public Overrides ReadOnly Property PropertiesForm() As Form
        Get
            Dim prefsForm As New HistoryListPreferences
            prefsForm.SetComponent(Me)
            Return prefsForm
        End Get
    End Property

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "ManageUserName")
        End Get
    End Property

    ''' <summary>
    ''' Combines history, contact, company and group fields in that order, so any of them can be
    ''' chosen as a column or filter for a history list.
    ''' </summary>
    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim fieldList As New ArrayList
            fieldList.AddRange(ACTComponentController.GetHistoryFields)
            fieldList.AddRange(ACTComponentController.GetContactFields)
            fieldList.AddRange(ACTComponentController.GetCompanyFields)
            fieldList.AddRange(ACTComponentController.GetGroupFields)

            Return fieldList
        End Get
    End Property

    ''' <summary>
    ''' Four history fields come first, followed by the contact query's short list, which is taken
    ''' from a new ContactQueryInfo instance.
    ''' </summary>
    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            Dim fieldList As New ArrayList
            fieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "StartDate"))
            fieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "Duration"))
            fieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "ManageUserName"))
            fieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "HistoryType"))
            fieldList.AddRange(New ContactQueryInfo().GraphShortFieldList)

            Return fieldList
        End Get
    End Property

    ''' <summary>
    ''' Default list layout: five history columns, each 100 wide.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim defaultList As New ArrayList
            defaultList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "StartDate"), 100))
            defaultList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "HistoryType"), 100))
            defaultList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "ContactSummary"), 100))
            defaultList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "Regarding"), 100))
            defaultList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "ManageUserName"), 100))
            Return defaultList
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "ManageUserName")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return MyBase.DefaultGraphGroupField
        End Get

    End Property

    ''' <summary>
    ''' The base content is written first, then one History element. Regardings is always written as
    ''' an attribute. The Types child is written only when at least one type name exists, and each
    ''' Type element carries its name in a Name attribute with no content.
    ''' </summary>
    Protected Overloads Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)

        xw.WriteStartElement("History")
        xw.WriteAttributeString("Regardings", Regardings)
        If Types IsNot Nothing AndAlso Types.Length > 0 Then
            xw.WriteStartElement("Types")
            For Each Type As String In Types
                xw.WriteStartElement("Type")
                xw.WriteAttributeString("Name", Type)
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
        End If

        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Mirrors InnerSerialize. After the base reads its part, the next node must be the History
    ''' element. If that element is empty, no Types were saved and the Types property keeps its
    ''' current value.
    ''' </summary>
    Protected Overrides Sub InnerDeserialize(ByVal reader As XmlReader)
        MyBase.InnerDeserialize(reader)

        ' Moves onto the History start element so its Regardings attribute can be read before the
        ' loop walks its children.
        reader.Read()
        Regardings = reader("Regardings")

        Logging.WriteBeginDeserializationLoopToLog()
        If Not reader.IsEmptyElement Then
        ' Reads node by node until the closing History tag. Only a Types element is acted on;
        ' other elements are just logged.
        Do
            reader.Read()
            Logging.WriteReaderToLog(reader)

            Select Case reader.NodeType
                Case XmlNodeType.Element
                    Logging.WriteBeginElementToLog(reader)

                    Select Case reader.LocalName
                        Case "Types"
                            ' This local list shadows the Types property, which is why the result
                            ' is assigned through Me.Types after the loop.
                            Dim Types As New ArrayList()

                            Logging.WriteBeginDeserializationLoopToLog()
                            ' Each Type element is written without content, so reading its Name
                            ' attribute is enough. The loop stops at the closing Types tag, which
                            ' leaves the outer loop positioned to find the closing History tag.
                            Do
                                reader.Read()
                                Logging.WriteReaderToLog(reader)

                                Logging.WriteBeginElementToLog(reader)
                                Select Case reader.LocalName
                                    Case "Type"
                                        Types.Add(reader("Name"))
                                End Select
                                Logging.WriteEndElementToLog(reader)

                            Loop Until (reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "Types")
                            Logging.WriteEndDeserializationLoopToLog()

                            Me.Types = Types.ToArray(GetType(String))
                    End Select
                    Logging.WriteEndElementToLog(reader)
            End Select
        Loop Until (reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "History")
        End If
        Logging.WriteEndDeserializationLoopToLog()
    End Sub

    ''' <summary>
    ''' Uses the date field chosen for the component when there is one, otherwise the history
    ''' StartDate field.
    ''' </summary>
    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            Return If(_DateField Is Nothing, CType(ACTComponentController.GetField(Globals.ComponentTypes.History, ACTComponentController.FieldNameType.Name, "StartDate"), ACTField), _DateField)
        End Get
    End Property

    ''' <summary>
    ''' An empty GroupID means all contacts. Otherwise the group is looked up by ID, and if it no
    ''' longer exists the result falls back to all contacts. New Guid throws a FormatException when
    ''' GroupID is not a valid GUID string.
    ''' </summary>
    Public Overrides ReadOnly Property Group() As Act.Framework.Groups.Group
        Get
            Dim aGroup As Act.Framework.Groups.Group = Nothing
            If Not GroupID = "" Then
                Dim groupList As Act.Framework.Groups.GroupList = Globals.ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(GroupID)})

                If groupList.Count > 0 Then
                    aGroup = groupList(0)
                End If

                'If the Group was deleted, default to all contacts
                If aGroup Is Nothing Then
                    aGroup = Globals.GetAllContactsGroup

                End If

            Else
                aGroup = Globals.GetAllContactsGroup

            End If
            Return aGroup
        End Get
    End Property

    ''' <summary>
    ''' Rebuilt on every access from the current settings. Order: the optional regarding clause,
    ''' then date range, users and history types. DateFrom, DateTo and UserNames come from the base
    ''' component.
    ''' </summary>
    Public NotOverridable Overrides ReadOnly Property FilterCriteria() As Act.Framework.IFilterCriteria()
        Get
            'HistoryField.Regarding ManageUserName StartDate
            _FilterCriteria = New ArrayList
            Dim dateFC As New Act.Framework.DateFilterCriteria(CType(DateField.FieldDescriptor, PropertyDescriptor), DateFrom, DateTo)
            Dim usersFC As New Act.Framework.InFilterCriteria(New Act.Framework.Histories.HistoryFieldDescriptor(Act.Framework.Histories.HistoryField.ManageUserName), UserNames)
            Dim typesFC As New Act.Framework.InFilterCriteria(New Act.Framework.Histories.HistoryFieldDescriptor(Act.Framework.Histories.HistoryField.HistoryType), Types)

            If Not Regardings Is Nothing AndAlso Not Regardings = "" Then

                Dim stfColl As New ArrayList
                ' Example: "call;demo" gives two criteria, H1.Regarding like '%call%' and
                ' H1.Regarding like '%demo%'. A single quote inside a fragment is doubled, so
                ' O'Neil becomes O''Neil inside the SQL text.
                Dim arrString As String() = Regardings.Split(";")

                For Each Regarding As String In arrString
                    Dim stf As New Act.Framework.StaticTextFilterCriteria("H1.Regarding like '%" & Regarding.Replace("'", "''") & "%'")
                    stfColl.Add(stf)
                Next

                ' The fragments are joined with Or_, so a history passes this clause when its
                ' Regarding contains any one of them.
                Dim regardingClause As New Act.Framework.FilterClause(stfColl.ToArray(GetType(Act.Framework.StaticTextFilterCriteria)), Act.Framework.FilterClause.LogicalConnector.Or_)
                _FilterCriteria.Add(regardingClause)

            End If

            _FilterCriteria.Add(dateFC)
            _FilterCriteria.Add(usersFC)
            _FilterCriteria.Add(typesFC)

            Return _FilterCriteria.ToArray(GetType(Act.Framework.IFilterCriteria))
        End Get
    End Property

    ''' <summary>
    ''' Returns the collection already assigned to the base if there is one. Otherwise it queries
    ''' ACT! on every access, raising the begin and complete events around the query even when the
    ''' query fails.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            If Not MyBase.Components Is Nothing Then
                Return MyBase.Components
            Else
                onRetrieveDataBegin(Me, New EventArgs)

                Dim hists As Act.Framework.Histories.HistoryList = Nothing
                ' Histories are sorted newest first on whichever date field DateField resolves to.
                Dim TheSorts As Act.Framework.Histories.HistorySortCriteria() = {New Act.Framework.Histories.HistorySortCriteria(DateField.FieldDescriptor, System.ComponentModel.ListSortDirection.Descending)}
                Try
                    ' On a SQL error (timeout or other) or an out-of-memory error, the user is
                    ' told and hists stays Nothing, so callers must handle a Nothing result.
                    hists = Globals.ACTApp.Histories.GetHistories(TheSorts, Group, Act.Framework.ComponentModel.AggregationType.None, FilterCriteria, False)
                Catch sqlEx As System.Data.SqlClient.SqlException
                    If Globals.IsErrorATimeoutMessage(sqlEx) Then
                        Globals.ShowTimeoutError(sqlEx, "HistoryInfo")
                    Else
                        ErrorController.HandleError(sqlEx, "There was an error retrieving history")
                    End If
                Catch oomEx As System.OutOfMemoryException
                    MsgBox("There was too much data for ACT! to return.  Please refine your filters to show less data")
                    Logging.WriteToLog("There was too much data for ACT! to return.  Please refine your filters to show less data", Logging.DiagnosticLevel.Normal)
                End Try

                onRetrieveDataComplete(Me, New EventArgs)

                Return hists
            End If
        End Get
        Set(ByVal value As System.Collections.ICollection)
            MyBase.Components = value
        End Set
    End Property

    Public Overrides Sub DoubleClickAction(ByVal Activity As Object)
        If Not Globals.ACTUI Is Nothing Then
        End If
    End Sub

    ''' <summary>
    ''' Builds one KPI per history type defined in the database. Each is named "# " plus the type
    ''' name, and that two-character prefix is what KPICountTypes strips off.
    ''' </summary>
    Public Overrides ReadOnly Property KPIs() As List(Of KPI)
        Get
            Dim retKPIs As New List(Of KPI)

            For Each Type As Act.Framework.Histories.HistoryType In Globals.ACTApp.Histories.GetHistoryTypes
                retKPIs.Add(New KPI("# " & Type.Name, AddressOf KPICountTypes))
            Next

            Return retKPIs
        End Get
    End Property

    ''' <summary>
    ''' Counts matching histories per managing user. Every user in Users is first seeded at zero
    ''' under their display name. Each history whose type name equals the KPI name minus its prefix
    ''' then adds one under its ManageUserName, and a name that was not seeded starts at 1. Example:
    ''' KPI "# Call" compares against "Call". Reading Components here may trigger a fresh query.
    ''' </summary>
    Private Function KPICountTypes(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim counts As New Dictionary(Of String, Double)
        For Each User As Act.Framework.Users.User In Users
            counts.Add(User.DisplayName, 0.0)
        Next

        For Each History As Act.Framework.Histories.History In Components
            If History.HistoryType.Name = e.KPIName.Substring(2) Then
                If Not counts.ContainsKey(History.ManageUserName) Then
                    counts.Add(History.ManageUserName, 1)
                Else
                    counts(History.ManageUserName) += 1
                End If
            End If
        Next

        Return New KPI.KPIReturnSet(counts)
    End Function

    ''' <summary>
    ''' Email, delete and update are always offered. Go To Contact is added only when the ACT! UI
    ''' object exists, because GoToContact drives that UI.
    ''' </summary>
    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim retActions As New List(Of RightClickAction)
            retActions.Add(New RightClickAction("Email History", AddressOf SendEmail))
            retActions.Add(New RightClickAction("Delete History", AddressOf DeleteHistory))
            retActions.Add(New RightClickAction("Update Fields", AddressOf UpdateFields))

            If Not Globals.ACTUI Is Nothing Then
                retActions.Add(New RightClickAction("Go To Contact", AddressOf GoToContact))
            End If

            Return retActions
        End Get
    End Property

    ''' <summary>
    ''' Builds one plain-text body from every selected row whose Tag holds a history, then hands it
    ''' to Globals.SendEmailViaOutlook. Each entry is the formatted start date, " - ", the regarding
    ''' text, a line break, the details and a blank line. A row that fails is reported and skipped,
    ''' and the rest are still included.
    ''' </summary>
    Private Sub SendEmail(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Cursor.Current = Cursors.WaitCursor
        If e.SelectedObjects.Count > 0 Then
            Dim source As New RichTextBox
            Dim strHist As String = ""
            For Each lvi As ListViewItem In e.SelectedObjects
                If Not lvi.Tag Is Nothing Then
                    Try
                        Dim hist As Act.Framework.Histories.History = CType(lvi.Tag, Act.Framework.Histories.History)
                        ' Details that begin with "{\" are treated as RTF and loaded into the
                        ' hidden RichTextBox so its Text gives plain text. The length check keeps
                        ' Substring from failing on very short details.
                        If (hist.Details.Length > 2 AndAlso hist.Details.Substring(0, 2) = "{\") Then
                            source.Rtf = hist.Details

                            strHist += WelvoVia.Globals.GetFormattedDateString(hist.StartTime) & " - " & hist.Regarding & vbCrLf & _
                                source.Text & vbCrLf & vbCrLf
                        Else
                            strHist += WelvoVia.Globals.GetFormattedDateString(hist.StartTime) & " - " & hist.Regarding & vbCrLf & _
                                hist.Details & vbCrLf & vbCrLf

                        End If

                    Catch ex As Exception
                        ErrorController.HandleError(ex, "There was an error reading history for the email")
                    End Try
                End If
            Next
            Globals.SendEmailViaOutlook("", "ACT! Dashboard History", strHist)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Collects the Tag of every selected row and opens the update dialog modally over those
    ''' objects. The dialog opens even when nothing usable is selected.
    ''' </summary>
    Private Sub UpdateFields(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim histories As New ArrayList

        For Each lvi As ListViewItem In e.SelectedObjects
            If Not lvi.Tag Is Nothing Then
                histories.Add(lvi.Tag)
            End If
        Next

        Dim updateForm As New UpdateFields
        updateForm.Objects = histories
        updateForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' After a Yes/No confirmation, the tagged histories are deleted in one DeleteHistories call.
    ''' Rows without a Tag are ignored, and nothing is sent when none remain.
    ''' </summary>
    Private Sub DeleteHistory(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            If MsgBox("Warning: This will delete all selected history.  Are you sure that you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'Delete history
                Cursor.Current = Cursors.WaitCursor
                Dim history As New ArrayList

                For Each lvi As ListViewItem In e.SelectedObjects
                    If Not lvi.Tag Is Nothing Then
                        Try
                            history.Add(lvi.Tag)
                        Catch ex As Exception
                            Logging.WriteToLog("Could not get history - " & ex.ToString, Logging.DiagnosticLevel.Normal)
                        End Try
                    End If
                Next

                If history.Count > 0 Then
                    Try
                        Globals.ACTApp.Histories.DeleteHistories(CType(history.ToArray(GetType(Act.Framework.Histories.History)), Act.Framework.Histories.History()))
                    Catch ex As Exception
                        ErrorController.HandleError(ex, "There was an error deleting history")
                    End Try
                End If
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gathers the IDs of every contact linked to each selected history and makes them the current
    ''' contact list. A contact linked to two selected histories is added twice and counts twice
    ''' toward the view choice.
    ''' </summary>
    Private Sub GoToContact(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            Dim contactids As New ArrayList

            For Each lvi As ListViewItem In e.SelectedObjects
                If Not lvi.Tag Is Nothing Then
                    For Each contact As Act.Framework.Contacts.Contact In CType(lvi.Tag, Act.Framework.Histories.History).ContactList
                        contactids.Add(contact.ID)
                    Next
                End If
            Next

            Globals.ACTUI.ApplicationState.SetCurrentContactList(Globals.ACTApp.Contacts.GetContactsByID(Nothing, contactids.ToArray(GetType(Guid))), Nothing)

            ' With more than one ID the contact list view is shown; with one ID (or none) the
            ' detail view is shown.
            If contactids.Count > 1 Then
                Globals.ACTUI.UIContactManager.ShowListView()
            Else
                Globals.ACTUI.UIContactManager.ShowDetailView()
            End If

        End If
    End Sub
#End Region
End Class
