' Supplies the Act! add-on panel framework with an opportunity component: its name and allowed
' state, the fields it offers for lists and graphs, the filters behind its query, its XML
' settings, right-click commands and per-user KPIs. The Show flags, Process and Stages are the
' shared state. InnerSerialize and InnerDeserialize persist them, FilterCriteria turns them into
' framework criteria, and Components runs the query with those criteria. The KPI handlers then
' tally the loaded opportunities per user. KPIs registers only handlers that fit the current
' flags, and each handler works out which statuses to count from the KPI's display name.
Imports System.Drawing
Imports System.Windows.Forms
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.Users
Imports Act.Framework.Opportunities
Imports Act.Framework.Contacts
Imports Act.UI
Imports Act.Shared.UI

Imports Act.WelvoVia.QueryFramework

''' <summary>
''' Entity component for opportunities, built on ACTEntityComponent. The base class supplies Users,
''' UserNames, Group, DateFrom, DateTo, _DateField and _FilterCriteria, which this class reads.
''' </summary>
Public Class OpportunityInfo
    Inherits ACTEntityComponent

    ''' <summary>
    ''' Backing store for Stages. It stays Nothing until stages are assigned, and the Stages getter
    ''' turns that Nothing into an empty array.
    ''' </summary>
    Private _Stages As String()

#Region "Component Information"

    ' The following functions provide information about this entity component, as well as
    ' the forms required to manage it.

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Opportunity"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Opportunity allows users to view filtered opportunities."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Opportunity"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Opportunity
        End Get
    End Property

    ''' <summary>
    ''' Needs both the version check and a live Globals.ACTApp. FilterCriteria, Components and the
    ''' right-click handlers all dereference ACTApp, so without it the component reports itself
    ''' unavailable.
    ''' </summary>
    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            If Globals.IsVersionAllowed Then
                If Globals.ACTApp Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ' Form managing this entity component
    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' Builds a new preferences form on every read and binds it to this instance through
            ' SetComponent, so changes made in the form act on this component's settings.
            Dim ofPreferences As New OpportunityListPreferences
            ofPreferences.SetComponent(Me)
            Return ofPreferences
        End Get
    End Property

#End Region

#Region "Field Information"

    ' The field used to assign an Opportunity to a user
    ' For example, this field determines which users will see the Opportunity in their orbit.
    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            ' Looks up the field by internal name "Manager". DefaultGraphCategoryField resolves
            ' the same field the same way.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Manager")
        End Get
    End Property

    ' Fields available for use by this entity component
    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            ' The pool is built in a fixed order: opportunity fields, then contact, company and
            ' activity fields. Icon margin fields are appended last when the option is on.
            Dim myFields As New ArrayList
            myFields.AddRange(ACTComponentController.GetOpportunityFields)
            myFields.AddRange(ACTComponentController.GetContactFields)
            myFields.AddRange(ACTComponentController.GetCompanyFields)
            myFields.AddRange(ACTComponentController.GetActivityFields)
            ' Icon margin fields are offered only when the "Icon" or "WelvoVia" custom option
            ' is on.
            If Global.WelvoVia.Globals.CheckCustomOption("Icon") OrElse Global.WelvoVia.Globals.CheckCustomOption("WelvoVia") Then
                myFields.AddRange(ACTComponentController.GetIconIdentityMarginFields)
            End If
            Return myFields
        End Get
    End Property
    ' Fields available by default for use by this entity component
    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            ' UPDATED FOR INFR10468
            Dim myList As New ArrayList
            ' Seven default columns, each 100 wide. Six are opportunity fields found by internal
            ' name, and one is a contact field found by the name "TBL_CONTACT.CATEGORY".
            myList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "EstimatedCloseDate"), 100))
            myList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Company"), 100))
            myList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Contact"), 100))
            myList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Stage"), 100))
            myList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "ProductTotal"), 100))
            myList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.CATEGORY"), 100))
            myList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Manager"), 100))
            Return myList
        End Get
    End Property
    ' Returns suggested fields to be used as default in graphs.
    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            ' Unlike the other lookups, these go by DisplayName, so they depend on the labels the
            ' fields carry. The contact suggestions from a fresh ContactQueryInfo are appended
            ' after the eight opportunity fields.
            Dim myFields As New ArrayList
            myFields.Add((ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Actual Close Date")))
            myFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Competitor"))
            myFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Create Date"))
            myFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Estimated Close Date"))
            myFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Record Manager"))
            myFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Process"))
            myFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Stage"))
            myFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Status"))
            myFields.AddRange(New ContactQueryInfo().GraphShortFieldList)
            Return myFields
        End Get
    End Property

    ' Field available by default for use by graphing this entity component
    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Manager")
        End Get
    End Property

    ' Field available by default for use by graphing this entity component

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            ' Keeps the base class's group field unchanged.
            Return MyBase.DefaultGraphGroupField
        End Get
    End Property


    Public Overrides ReadOnly Property DefaultGraphValueField() As IField
        Get
            ' Looks up "Total" by display name. This is the value that graphs of this component
            ' plot by default.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.DisplayName, "Total")
        End Get
    End Property
#End Region

#Region "Serialization and Deserialization"

    ''' <summary>
    ''' Writes the base settings first, then an Opportunity element that always carries the three
    ''' Show flags. A Process child is added only when Process is non-empty, and its Stages child
    ''' only when there is at least one stage. For example, Process "Sales" with stages A and B
    ''' yields Opportunity &gt; Process Name="Sales" &gt; Stages &gt; Stage Name="A", Stage
    ''' Name="B".
    ''' </summary>
    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)
        xw.WriteStartElement("Opportunity")
        ' The Booleans are written through VB string conversion, as "True" or "False".
        ' InnerDeserialize converts them back the same way.
        xw.WriteAttributeString("ShowOpen", ShowOpen)
        xw.WriteAttributeString("ShowWon", ShowWon)
        xw.WriteAttributeString("ShowLost", ShowLost)
        ' Stages are written only inside Process. Stages set while Process is empty are not saved.
        If Process <> "" Then
            xw.WriteStartElement("Process")
            xw.WriteAttributeString("Name", Process)
            If Stages.Length > 0 Then
                xw.WriteStartElement("Stages")
                For Each sCurrentStage As String In Stages
                    xw.WriteStartElement("Stage")
                    xw.WriteAttributeString("Name", sCurrentStage)
                    xw.WriteEndElement()
                Next
                xw.WriteEndElement()
            End If
            xw.WriteEndElement()
        End If
        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Runs after the base deserializer and reads forward until it has consumed this component's
    ''' Opportunity element. The element layout it expects is the one InnerSerialize writes.
    ''' </summary>
    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
        Logging.WriteBeginDeserializationLoopToLog()
        ' Reads node by node until the closing Opportunity element, or the Opportunity element
        ' itself when it is empty (saved without a process). Unknown elements are skipped.
        Do
            ' Each pass advances exactly one node; only element nodes are acted on.
            reader.Read()
            Logging.WriteReaderToLog(reader)
            If reader.NodeType = Xml.XmlNodeType.Element Then
                Logging.WriteBeginElementToLog(reader)
                Select Case reader.LocalName
                    Case "Opportunity"
                        ' Attributes are read while the reader sits on the Opportunity start tag,
                        ' before the loop condition can end the loop on an empty Opportunity
                        ' element.
                        ShowOpen = reader("ShowOpen")
                        ShowWon = reader("ShowWon")
                        ShowLost = reader("ShowLost")
                    Case "Process"
                        ' Stage names are collected into a new list, so stages from earlier
                        ' settings are replaced rather than merged.
                        Process = reader("Name")
                        Dim myStages As New ArrayList
                        Logging.WriteBeginDeserializationLoopToLog()
                        ' A process saved without stages is an empty element with no end
                        ' element to wait for.
                        If Not reader.IsEmptyElement Then
                            ' Stage elements are written empty, so no nested end tags appear. The
                            ' first EndElement named Process closes the stage list, including the
                            ' end tag of the Stages wrapper that comes before it.
                            Do
                                reader.Read()
                                Logging.WriteReaderToLog(reader)
                                Logging.WriteBeginElementToLog(reader)
                                Select Case reader.LocalName
                                    Case "Stage"
                                        myStages.Add(reader("Name"))
                                End Select
                                Logging.WriteEndElementToLog(reader)
                            Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.LocalName = "Process"
                        End If
                        Logging.WriteEndDeserializationLoopToLog()
                        ' Always assigns, so a process with no stages leaves Stages as an empty
                        ' array.
                        Stages = myStages.ToArray(GetType(String))
                End Select
                Logging.WriteEndElementToLog(reader)
            End If
        Loop Until (reader.NodeType = Xml.XmlNodeType.EndElement OrElse reader.IsEmptyElement) AndAlso reader.LocalName = "Opportunity"
        Logging.WriteEndDeserializationLoopToLog()
    End Sub


#End Region

#Region "Date Selection"

    ''' <summary>
    ''' Default start of the date window. DateFrom and DateTo later pass through CDate in
    ''' FilterCriteria.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultDateFrom() As String
        Get
            Return "Today"
        End Get
    End Property

    Public Overrides ReadOnly Property DateField() As ACTField ' Need to return ACTField because Business Object Inheritance prevented use of IField
        Get
            ' Falls back to the opportunity's EstimatedCloseDate when no date field has been
            ' chosen, so the date filter always has a field to use.
            If _DateField Is Nothing Then
                Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "EstimatedCloseDate")
            Else
                Return _DateField
            End If
        End Get
    End Property

#End Region

#Region "Filtering By Options"

    ''' <summary>
    ''' Process name to filter on. An empty string means no process filter and no Process element
    ''' when saving.
    ''' </summary>
    Public Property Process() As String

    ''' <summary>
    ''' Status flags used by FilterCriteria to pick statuses and by KPIs to decide which indicators
    ''' to offer.
    ''' </summary>
    Public Property ShowOpen() As Boolean
    Public Property ShowWon() As Boolean
    Public Property ShowLost() As Boolean
    Public Property Stages() As String()
        Get
            ' Never returns Nothing, so callers can test Length directly, as InnerSerialize and
            ' FilterCriteria do.
            If _Stages Is Nothing Then
                Return New String() {}
            Else
                Return _Stages
            End If
        End Get
        Set(ByVal value As String())
            _Stages = value
        End Set
    End Property

    Public Overrides ReadOnly Property FilterCriteria() As Act.Framework.IFilterCriteria()
        Get
            ' Rebuilt from scratch on every read, so the criteria always match the current flags,
            ' Process, Stages, users and dates.
            _FilterCriteria = New ArrayList

            ' Status codes: open adds 0, won adds 1, lost adds 2. When no flag is set the list
            ' falls back to {0}. For example, ShowWon plus ShowLost gives {1, 2}, and no flags
            ' give {0}.
            Dim myStatusIDs As New ArrayList
            If ShowOpen Then myStatusIDs.Add(0)
            If ShowWon Then myStatusIDs.Add(1)
            If ShowLost Then myStatusIDs.Add(2)
            If myStatusIDs.Count = 0 Then myStatusIDs.Add(0)

            Dim fdProcess As DBFieldDescriptor = Globals.ACTApp.Opportunities.GetFieldDescriptor(OpportunityField.Process)
            Dim fdStatus As DBFieldDescriptor = Globals.ACTApp.Opportunities.GetFieldDescriptor(OpportunityField.Status)
            Dim fdDate As DBFieldDescriptor = DateField.FieldDescriptor
            Dim fdStage As DBFieldDescriptor = Globals.ACTApp.Opportunities.GetFieldDescriptor(OpportunityField.Stage)

            Dim fdUserID As DBFieldDescriptor = Globals.ACTApp.Opportunities.GetFieldDescriptor(OpportunityField.ManagerName)
            ' Process, stage and user criteria are optional, while the status and date criteria
            ' are always added. With a blank Process, no stages and no users selected, the array
            ' holds just two criteria: status and date.
            If Process <> "" Then _FilterCriteria.Add(New ComparisonFilterCriteria(fdProcess, ComparisonFilterCriteria.Operation.Equal, Process))
            If Stages.Length <> 0 Then _FilterCriteria.Add(New InFilterCriteria(fdStage, Stages))
            If UserNames.Length <> 0 Then _FilterCriteria.Add(New InFilterCriteria(fdUserID, UserNames))
            _FilterCriteria.Add(New InFilterCriteria(fdStatus, myStatusIDs.ToArray(GetType(Integer))))
            ' DateFrom and DateTo are converted with CDate here, so they must hold strings CDate
            ' can parse.
            _FilterCriteria.Add(New DateFilterCriteria(fdDate, CDate(DateFrom), CDate(DateTo)))
            Return _FilterCriteria.ToArray(GetType(Act.Framework.IFilterCriteria))
        End Get
    End Property

    ''' <summary>
    ''' When the base holds no collection, the query runs on every read and its result is returned
    ''' without being stored. The setter's value is returned as is. A Group switches the query to
    ''' that group's contacts' opportunities, and either way the criteria from FilterCriteria apply.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            If MyBase.Components Is Nothing Then
                onRetrieveDataBegin(Me, New EventArgs)
                Dim myOpportunities As OpportunityList = Nothing
                If Me.Group Is Nothing Then
                    Try
                        ' On a SqlException the timeout error is shown and Nothing is returned.
                        ' Loops such as the KPI handlers that walk Components depend on this
                        ' value.
                        myOpportunities = Globals.ACTApp.Opportunities.GetOpportunities(Nothing, Me.FilterCriteria) ' nonresponsive
                    Catch ex As SqlClient.SqlException
                        Globals.ShowTimeoutError(ex, "OpportunityInfo - No Group")
                    End Try
                Else
                    Try
                        myOpportunities = Globals.ACTApp.Opportunities.GetGroupContactOpportunities(Nothing, Me.Group, Me.FilterCriteria, False) ' nonresponsive
                    Catch ex As SqlClient.SqlException
                        Globals.ShowTimeoutError(ex, "OpportunityInfo - Group")
                    End Try
                End If
                ' Raised after the query whether or not it failed, so every begin notification has
                ' a matching complete.
                onRetrieveDataComplete(Me, New EventArgs)
                Return myOpportunities
            Else
                Return MyBase.Components
            End If
        End Get
        Set(ByVal value As System.Collections.ICollection)
            MyBase.Components = value
        End Set
    End Property

#End Region

#Region "Right-click/Double-click Features"

    ' Default double Click Action.
    Public Overrides Sub DoubleClickAction(ByVal Opportunity As Object)
        ' Does nothing when no UI is attached, for example when the component runs without the
        ' Act! interface.
        If Globals.ACTUI IsNot Nothing Then
            Globals.ACTUI.UIOpportunityManager.ShowOpportunity(Opportunity)
        End If
    End Sub

    ' This property returns the right click actions available after selecting
    ' your entity component from the explorer.
    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get

            ' Five actions are always listed. Create Follow Up needs the UI and exactly one sample
            ' item, and Go To Contact needs the UI, because both handlers call Globals.ACTUI.
            Dim actionlist As New List(Of RightClickAction)

            ' This right click item will become available when a user selects an opportunity using this entity component from the explorer
            actionlist.Add(New RightClickAction("Update Record Manager", New RightClickAction.RightClickActionEventHandler(AddressOf UpdateRecordManager)))
            actionlist.Add(New RightClickAction("Update Stage", New RightClickAction.RightClickActionEventHandler(AddressOf UpdateStage)))
            actionlist.Add(New RightClickAction("Update Status", New RightClickAction.RightClickActionEventHandler(AddressOf UpdateStatus)))
            actionlist.Add(New RightClickAction("Delete Opportunity", New RightClickAction.RightClickActionEventHandler(AddressOf DeleteOpportunity)))
            actionlist.Add(New RightClickAction("Update Fields", New RightClickAction.RightClickActionEventHandler(AddressOf UpdateFields)))
            If Globals.ACTUI IsNot Nothing Then
                If SampleData.Count = 1 Then
                    actionlist.Add(New RightClickAction("Create Follow Up", New RightClickAction.RightClickActionEventHandler(AddressOf CreateFollowUp)))
                End If
                actionlist.Add(New RightClickAction("Go To Contact", New RightClickAction.RightClickActionEventHandler(AddressOf GoToContact)))
            End If
            Return actionlist

        End Get
    End Property

    ''' <summary>
    ''' Performs the mass update of the selected opportunities.
    ''' Shows the update Opportunity form.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The e.</param>
    Private Sub UpdateFields(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        ' The four Update handlers differ only in DefaultFieldName, the field the UpdateFields
        ' dialog preselects. Each converts the selection with GetSelectedComponents and shows the
        ' dialog modally.
        Dim myComponents As ArrayList = GetSelectedComponents(e.SelectedObjects)
        Dim myForm As New UpdateFields
        myForm.Objects = myComponents
        myForm.DefaultFieldName = "EstimatedCloseDate"
        myForm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Show the update opportunity form where the default field for update is the record manager.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The e.</param>
    Private Sub UpdateRecordManager(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim myComponents As ArrayList = GetSelectedComponents(e.SelectedObjects)
        Dim myForm As New UpdateFields
        myForm.Objects = myComponents
        myForm.DefaultFieldName = "Manager"
        myForm.ShowDialog()
    End Sub


    ''' <summary>
    ''' Show the update opportunity form where the default field for update is the Stage.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The e.</param>
    Private Sub UpdateStage(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim myComponents As ArrayList = GetSelectedComponents(e.SelectedObjects)
        Dim myForm As New UpdateFields
        myForm.Objects = myComponents
        myForm.DefaultFieldName = "Stage"
        myForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Show the update opportunity form where the default field for update is the status.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The e.</param>
    Private Sub UpdateStatus(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim myComponents As ArrayList = GetSelectedComponents(e.SelectedObjects)
        Dim myForm As New UpdateFields
        myForm.Objects = myComponents
        myForm.DefaultFieldName = "Status"
        myForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Schedules the next activity.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="Act.UI.RightClickAction.RightClickActionEventArgs" /> instance containing the event data.</param>
    Private Sub CreateFollowUp(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        ' Acts only on a single selection. It collects that opportunity's contact IDs, reloads
        ' them as a ContactList by ID, and schedules a phone call starting and ending now for
        ' those contacts.
        Dim myObjects As ArrayList = GetSelectedComponents(e.SelectedObjects)
        If myObjects.Count = 1 Then
            Dim myIDs As New ArrayList
            For Each myCurrentContact As Contact In DirectCast(myObjects(0), Opportunity).Contacts
                myIDs.Add(myCurrentContact.ID)
            Next
            Dim myList As ContactList = Globals.ACTApp.Contacts.GetContactsByID(Nothing, myIDs.ToArray(GetType(Guid)))
            Globals.ACTUI.UIActivityManager.ScheduleNewActivity(Globals.ACTApp.Activities.GetActivityType(Act.Framework.Activities.StandardActivityType.PhoneCall), Now, Now, myList)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the opportunity.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The e.</param>
    Private Sub DeleteOpportunity(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        ' Asks once for the whole selection, then fetches the selection again to iterate. A failed
        ' delete is reported and the loop moves on to the next opportunity.
        If GetSelectedComponents(e.SelectedObjects).Count > 0 Then
            If MsgBox("Warning: This will delete all selected opportunities.  Are you sure that you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each oCurrentOpportunity As Opportunity In GetSelectedComponents(e.SelectedObjects)
                    If oCurrentOpportunity IsNot Nothing Then
                        Try
                            Globals.ACTApp.Opportunities.DeleteOpportunity(oCurrentOpportunity)
                        Catch ex As Exception
                            ErrorController.HandleError(ex, "Could not Delete Opportunity")
                        End Try
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Brings up the contact list view and adds all contacts opportunity to the list.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="Act.UI.RightClickAction.RightClickActionEventArgs" /> instance containing the event data.</param>
    Private Sub GoToContact(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        ' Gathers the contact IDs of every selected opportunity and makes them the current contact
        ' list. A contact shared by two opportunities is added once per opportunity.
        If GetSelectedComponents(e.SelectedObjects).Count > 0 Then
            Dim myIDs As New ArrayList
            For Each oCurrentOpportunity As Opportunity In GetSelectedComponents(e.SelectedObjects)
                If oCurrentOpportunity IsNot Nothing Then
                    For Each myCurrentContact As Contact In oCurrentOpportunity.Contacts
                        myIDs.Add(myCurrentContact.ID)
                    Next
                End If
            Next
            Globals.ACTUI.ApplicationState.SetCurrentContactList(Globals.ACTApp.Contacts.GetContactsByID(Nothing, myIDs.ToArray(GetType(Guid))), Nothing)
            ' The choice counts IDs, not distinct contacts. For example, two opportunities sharing
            ' one contact give a count of 2 and open the list view, while a single ID, or none,
            ' opens the detail view.
            If myIDs.Count > 1 Then
                Globals.ACTUI.UIContactManager.ShowListView()
            Else
                Globals.ACTUI.UIContactManager.ShowDetailView()
            End If
        End If
    End Sub

#End Region

#Region "KPIs"

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            ' "# of Opps" is always offered. Count and amount KPIs appear per enabled status,
            ' Average Sale needs won, and Winning Ratio needs both won and lost. The handlers pick
            ' their statuses from words in the name, so a renamed KPI must still contain "Won",
            ' "Lost", "Open" or "Weighted" as it does now.
            Dim myKPIs As New List(Of KPI)
            myKPIs.Add(New KPI("# of Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))
            If ShowOpen Then myKPIs.Add(New KPI("# Open Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))
            If ShowWon Then myKPIs.Add(New KPI("# Won Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))
            If ShowLost Then myKPIs.Add(New KPI("# Lost Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))

            If ShowOpen Then myKPIs.Add(New KPI("$ Open Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            If ShowWon Then myKPIs.Add(New KPI("$ Won Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            If ShowLost Then myKPIs.Add(New KPI("$ Lost Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            If ShowOpen Then myKPIs.Add(New KPI("$ Weighted Open Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            If ShowWon Then myKPIs.Add(New KPI("$ Weighted Won Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            If ShowLost Then myKPIs.Add(New KPI("$ Weighted Lost Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))

            If ShowWon Then myKPIs.Add(New KPI("Average Sale", True, New KPI.KPIEventHandler(AddressOf KPIAvgSale)))

            If ShowWon AndAlso ShowLost Then myKPIs.Add(New KPI("Winning Ratio", False, New KPI.KPIEventHandler(AddressOf KPIWinningRatio)))
            Return myKPIs
        End Get
    End Property

    ''' <summary>
    ''' Counts opportunities per user, keyed by user display name and seeded at 0 for every user in
    ''' Users. Opportunities whose ManagerName matches no user's display name are not counted. Two
    ''' users sharing a display name make the seeding Add throw.
    ''' </summary>
    Private Function KPINumOpportunities(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim dtotals As New Dictionary(Of String, Double)
        Dim Results As KPI.KPIReturnSet
        Dim myUsers As New Dictionary(Of String, User)
        For Each oCurrentUser As User In Users
            dtotals.Add(oCurrentUser.DisplayName, 0)
            myUsers.Add(oCurrentUser.DisplayName, oCurrentUser)
        Next

        Dim bAll, bWon, bLost, bOpen As Boolean
        ' Checked in this order, so a name containing both "Won" and "Open" counts won only. "# of
        ' Opps" matches none of the words and counts every status.
        If e.KPIName.Contains("Won") Then
            bWon = True
        ElseIf e.KPIName.Contains("Lost") Then
            bLost = True
        ElseIf e.KPIName.Contains("Open") Then
            bOpen = True
        Else
            bAll = True
        End If
        ' put \* sum up totals for each User *\
        For Each oCurrentOpportunity As Opportunity In Components
            If bAll OrElse (bWon AndAlso oCurrentOpportunity.Status = OpportunityStatus.Won) OrElse (bLost AndAlso oCurrentOpportunity.Status = OpportunityStatus.Lost) OrElse (bOpen AndAlso oCurrentOpportunity.Status = OpportunityStatus.Open) Then
                If myUsers.ContainsKey(oCurrentOpportunity.ManagerName) Then
                    If dtotals.ContainsKey(oCurrentOpportunity.ManagerName) = False Then
                        dtotals.Add(oCurrentOpportunity.ManagerName, 1)
                    Else
                        dtotals(oCurrentOpportunity.ManagerName) += 1
                    End If
                End If
            End If
        Next
        Results = New KPI.KPIReturnSet(dtotals)
        Return Results
    End Function

    ''' <summary>
    ''' Per user, won divided by won plus lost, times 100. For example, 3 won and 1 lost gives 3 / 4
    ''' * 100 = 75.
    ''' </summary>
    Private Function KPIWinningRatio(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim dWon As New Dictionary(Of String, Double)
        Dim dLost As New Dictionary(Of String, Double)

        Dim dratio As New Dictionary(Of String, Double)
        Dim Results As KPI.KPIReturnSet
        Dim myUsers As New Dictionary(Of String, User)
        For Each oCurrentUser As User In Users
            dWon.Add(oCurrentUser.DisplayName, 0)
            dLost.Add(oCurrentUser.DisplayName, 0)
            dratio.Add(oCurrentUser.DisplayName, 0)
            myUsers.Add(oCurrentUser.DisplayName, oCurrentUser)
        Next

        For Each oCurrentOpportunity As Opportunity In Components
            Dim myManagerName As String = oCurrentOpportunity.ManagerName
            If myUsers.ContainsKey(myManagerName) Then
                ' Only won and lost opportunities are tallied; open ones, when they are loaded,
                ' are left out of the ratio.
                If oCurrentOpportunity.Status = OpportunityStatus.Won Then
                    If dWon.ContainsKey(myManagerName) = False Then
                        dWon.Add(myManagerName, 1)
                    Else
                        dWon(myManagerName) += 1
                    End If
                ElseIf oCurrentOpportunity.Status = OpportunityStatus.Lost Then
                    If dLost.ContainsKey(myManagerName) = False Then
                        dLost.Add(myManagerName, 1)
                    Else
                        dLost(myManagerName) += 1
                    End If
                End If
            End If
        Next

        ' dLost can be indexed by every key of dWon because both were seeded from the same Users
        ' loop.
        For Each sCurrentName As String In dWon.Keys
            ' A user with no won or lost opportunities keeps a ratio of 0.
            If dWon(sCurrentName) + dLost(sCurrentName) > 0 Then dratio(sCurrentName) = dWon(sCurrentName) / (dWon(sCurrentName) + dLost(sCurrentName)) * 100
        Next
        Results = New KPI.KPIReturnSet(dratio)
        Return Results
    End Function

    ''' <summary>
    ''' Sums money per user, with status selection as in KPINumOpportunities. Names containing
    ''' "Weighted" add WeightedTotal, the others add Amount. For example, "$ Weighted Open Opps"
    ''' sums WeightedTotal over open opportunities only.
    ''' </summary>
    Private Function KPIAmtOpportunities(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim dtotals As New Dictionary(Of String, Double)
        Dim Results As KPI.KPIReturnSet
        Dim myUsers As New Dictionary(Of String, User)
        For Each oCurrentUser As User In Users
            dtotals.Add(oCurrentUser.DisplayName, 0)
            myUsers.Add(oCurrentUser.DisplayName, oCurrentUser)
        Next

        Dim bAll, bWon, bLost, bOpen, bWeighted As Boolean
        If e.KPIName.Contains("Won") Then
            bWon = True
        ElseIf e.KPIName.Contains("Lost") Then
            bLost = True
        ElseIf e.KPIName.Contains("Open") Then
            bOpen = True
        Else
            bAll = True
        End If
        If e.KPIName.Contains("Weighted") Then
            bWeighted = True
        Else
            bWeighted = False
        End If
        ' put \* sum up totals for each User *\
        For Each oCurrentOpportunity As Opportunity In Components
            If bAll OrElse (bWon AndAlso oCurrentOpportunity.Status = OpportunityStatus.Won) OrElse (bLost AndAlso oCurrentOpportunity.Status = OpportunityStatus.Lost) OrElse (bOpen AndAlso oCurrentOpportunity.Status = OpportunityStatus.Open) Then

                Dim myManagerName As String = oCurrentOpportunity.ManagerName
                ' Amount is a Decimal and is widened to Double when added to the totals.
                Dim d As Decimal = oCurrentOpportunity.Amount
                If myUsers.ContainsKey(myManagerName) Then
                    If dtotals.ContainsKey(myManagerName) = False Then
                        If bWeighted Then
                            dtotals.Add(myManagerName, oCurrentOpportunity.WeightedTotal)
                        Else
                            dtotals.Add(myManagerName, d)
                        End If
                    Else
                        If bWeighted Then
                            dtotals(myManagerName) += oCurrentOpportunity.WeightedTotal
                        Else
                            dtotals(myManagerName) += d
                        End If
                    End If
                End If
            End If
        Next
        Results = New KPI.KPIReturnSet(dtotals)
        Return Results
    End Function

    ''' <summary>
    ''' Average of Amount over won opportunities per user. For example, wins of 100 and 300 give
    ''' (100 + 300) / 2 = 200. Users with no wins keep 0, which avoids dividing by zero.
    ''' </summary>
    Private Function KPIAvgSale(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim dvalue As New Dictionary(Of String, Double)
        Dim dOpportunities As New Dictionary(Of String, ArrayList)
        Dim Results As KPI.KPIReturnSet
        Dim myUsers As New Dictionary(Of String, User)
        For Each oCurrentUser As User In Users
            dvalue.Add(oCurrentUser.DisplayName, 0)
            dOpportunities.Add(oCurrentUser.DisplayName, New ArrayList)
            myUsers.Add(oCurrentUser.DisplayName, oCurrentUser)
        Next

        For Each oCurrentOpportunity As Opportunity In Components

            If oCurrentOpportunity.Status = OpportunityStatus.Won Then
                Dim myManagerName As String = oCurrentOpportunity.ManagerName
                If myUsers.ContainsKey(myManagerName) Then
                    If dOpportunities.ContainsKey(myManagerName) = False Then
                        Dim alValues As New ArrayList
                        alValues.Add(oCurrentOpportunity)
                        dOpportunities.Add(myManagerName, alValues)
                    Else
                        dOpportunities(myManagerName).Add(oCurrentOpportunity)
                    End If
                End If
            End If
        Next
        ' sum up totals For each user
        For Each sCurrentName As String In dOpportunities.Keys
            ' Every key here came from the Users seeding, so the existing 0 entry is normally
            ' overwritten.
            If dvalue.ContainsKey(sCurrentName) = False Then
                dvalue.Add(sCurrentName, 0)
            End If
            If dOpportunities(sCurrentName).Count > 0 Then
                dvalue(sCurrentName) = GetOpportunitiesTotal(dOpportunities(sCurrentName)) / dOpportunities(sCurrentName).Count
            Else
                dvalue(sCurrentName) = 0
            End If
        Next
        Results = New KPI.KPIReturnSet(dvalue)
        Return Results
    End Function

#End Region

    ''' <summary>
    ''' Sums Amount over the collection, casting each item to Opportunity. An empty collection
    ''' returns 0.
    ''' </summary>
    Public Shared Function GetOpportunitiesTotal(ByVal Components As ICollection) As Double
        Dim d As Double = 0
        For Each myOpportunity As Opportunity In Components
            d = d + myOpportunity.Amount
        Next
        Return d
    End Function

End Class
