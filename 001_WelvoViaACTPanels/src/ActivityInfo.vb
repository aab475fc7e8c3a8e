' Supplies ACT! activities as a configurable data source. It names the component, lists the fields
' its lists and graphs can use, and turns the user's choices into ACT! filter criteria: status,
' regarding text, types, priorities and group scope. It then runs the activity query those
' criteria describe. FilterCriteria is rebuilt on every read and is consumed by Components, which
' picks a query by whether a Group is set, then drops resource bookings and, for the "Cleared"
' status, uncleared rows. The settings round-trip through InnerSerialize and InnerDeserialize as
' one Activity element. KPIs and the right-click actions work on the loaded activities, or on list
' rows whose Tag holds an Activity.
Imports Act
Imports Act.Framework
Imports Act.Framework.ActivityAccessors

Public Class ActivityInfo
    Inherits ACTEntityComponent

    ''' <summary>
    ''' Status text drives the cleared filter: "Cleared" keeps only cleared activities, "Both" adds
    ''' no cleared condition, and any other value, Nothing included, asks for uncleared ones.
    ''' </summary>
    Private _Status As String
    ''' <summary>
    ''' Semicolon-separated pieces of text; an activity matches when its Regarding contains any one
    ''' of them.
    ''' </summary>
    Private _Regardings As String
    ''' <summary>
    ''' Type and priority names picked by the user; Nothing or an empty array puts no restriction on
    ''' that field.
    ''' </summary>
    Private _Types As String()
    Private _Priorities As String()
    ''' <summary>
    ''' Used only when a Group is set: True queries the group's own activities, False the activities
    ''' of all the group's contacts.
    ''' </summary>
    Private _ShowActivitiesForGroup As Boolean
    Private _InvitationStatus As Framework.Activities.ActivityInvitationStatus
    Private Resources As Framework.ActivityResources.ActivityResourceCollection

#Region "Standard Stuff"

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Activity"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Activity allows users to find and filter activities in the ACT! database.  Select Activity to retrieve information regarding future activities and cleared activities."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Activity"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Activity
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            ' Both the version check and a running ACT! application are required; if either is
            ' missing this reports False.
            If Globals.IsVersionAllowed Then
                Return (Not Globals.ACTApp Is Nothing)
            End If
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' A new preferences form is built on every read and is handed this component through
            ' SetComponent before it is returned.
            Dim alp As New ActivityListPreferences

            alp.SetComponent(Me)

            Return alp
        End Get
    End Property

#End Region

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            ' The record-manager field for activities is ScheduledFor, looked up by name on the
            ' Activity component.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "ScheduledFor")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim oList As New ArrayList

            ' A new ArrayList is built on each read, holding the activity fields first, then the
            ' contact fields, then the company fields.
            oList.AddRange(ACTComponentController.GetActivityFields)
            oList.AddRange(ACTComponentController.GetContactFields)
            oList.AddRange(ACTComponentController.GetCompanyFields)

            Return oList
        End Get
    End Property

    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            Dim FieldList As New ArrayList

            ' Nine named activity fields, followed by the short field list of a fresh
            ' ContactQueryInfo, make up the fields offered for graphs.
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "CreateDate"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "DurationHours"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "EditDate"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "IsCleared"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "PriorityName"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "ScheduledBy"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "ScheduledFor"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "ScheduledContacts"))
            FieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "Type"))

            FieldList.AddRange(New ContactQueryInfo().GraphShortFieldList)

            Return FieldList
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            'OccurDate, Duration, ScheduledContacts, Details, ScheduledFor
            Dim oFields As New ArrayList

            ' Every default column is 100 wide, and the order of these Add calls is the order of
            ' the columns.
            oFields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "Type"), 100))
            oFields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "OccurDate"), 100))
            oFields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "Duration"), 100))
            oFields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "ScheduledContacts"), 100))
            oFields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "Details"), 100))
            oFields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Activity, ACTComponentController.FieldNameType.Name, "ScheduledFor"), 100))

            Return oFields
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            ' The default graph category is a contact field, the manager user name, even though
            ' the rows are activities.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return MyBase.DefaultGraphGroupField
        End Get
    End Property

    ''' <summary>
    ''' Writes the base settings first, then one Activity element that carries Status, Regardings
    ''' and ShowActivitiesForGroup as attributes, with optional Types and Priorities children.
    ''' </summary>
    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)

        xw.WriteStartElement("Activity")
        xw.WriteAttributeString("Status", Me.Status)
        xw.WriteAttributeString("Regardings", Me.Regardings)
        ' The Boolean is converted to the text "True" or "False", which Boolean.TryParse reads
        ' back in InnerDeserialize.
        xw.WriteAttributeString("ShowActivitiesForGroup", ShowActivitiesForGroup)

        ' An empty or missing list writes no element, so loading such settings leaves Types as it
        ' was, which is Nothing on a new instance.
        If Not Me.Types Is Nothing AndAlso Me.Types.Length > 0 Then
            xw.WriteStartElement("Types")
            For Each Type As String In Me.Types
                xw.WriteStartElement("Type")
                xw.WriteAttributeString("Name", Type)
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
        End If

        If Not Me.Priorities Is Nothing AndAlso Me.Priorities.Length > 0 Then
            xw.WriteStartElement("Priorities")
            For Each Priority As String In Me.Priorities
                xw.WriteStartElement("Priority")
                xw.WriteAttributeString("Name", Priority)
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
        End If

        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads nodes until the Activity element ends. It handles the Activity attributes and the
    ''' Types and Priorities blocks in whatever order they come. The base part is read first,
    ''' matching the order InnerSerialize writes them.
    ''' </summary>
    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)

        Dim showActivitiesForGroupText As String
        Dim Types As ArrayList
        Dim Priorities As ArrayList
        Logging.WriteBeginDeserializationLoopToLog()
        ' The loop stops at the Activity end tag. It also stops right after the Activity element
        ' itself when that element was written self-closing, with no Types or Priorities, because
        ' such an element has no end tag.
        Do
            reader.Read()
            Logging.WriteReaderToLog(reader)
            ' Only element nodes are examined; text, whitespace and end tags just move the reader
            ' on.
            If reader.NodeType = Xml.XmlNodeType.Element Then
                Logging.WriteBeginElementToLog(reader)
                Select Case reader.LocalName
                    Case "Activity"
                        Me.Status = reader.Item("Status")
                        Me.Regardings = reader.Item("Regardings")
                        showActivitiesForGroupText = reader("ShowActivitiesForGroup")
                        ' TryParse writes False back into the property when the attribute is
                        ' missing or isn't a Boolean, so settings saved without it load as False.
                        Boolean.TryParse(showActivitiesForGroupText, Me.ShowActivitiesForGroup)

                    Case "Types"
                        Types = New ArrayList
                        Logging.WriteBeginDeserializationLoopToLog()
                        Do
                            reader.Read()
                            Logging.WriteReaderToLog(reader)
                            ' Each Type is written as an empty element, so it shows up once as a
                            ' node and its Name is added once; other nodes inside Types are passed
                            ' over.
                            If reader.LocalName = "Type" Then
                                Types.Add(reader("Name"))
                            End If
                        Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.LocalName = "Types"
                        Logging.WriteEndDeserializationLoopToLog()
                        ' ToArray with GetType(String) yields a String() that fits the Types
                        ' property; Priorities below is handled the same way.
                        Me.Types = Types.ToArray(GetType(String))

                    Case "Priorities"
                        Priorities = New ArrayList
                        Logging.WriteBeginDeserializationLoopToLog()
                        Do
                            reader.Read()
                            Logging.WriteReaderToLog(reader)
                            If reader.LocalName = "Priority" Then
                                Priorities.Add(reader("Name"))
                            End If
                        Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.LocalName = "Priorities"
                        Logging.WriteEndDeserializationLoopToLog()
                        Me.Priorities = Priorities.ToArray(GetType(String))
                End Select
                Logging.WriteEndElementToLog(reader)
            End If

        Loop Until (reader.NodeType = Xml.XmlNodeType.EndElement OrElse reader.IsEmptyElement) AndAlso reader.LocalName = "Activity"
        Logging.WriteEndDeserializationLoopToLog()
    End Sub

    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            ' The component's date field is the activity OccurDate, looked up through the running
            ' ACT! application, so this needs Globals.ACTApp.
            Return New ACTField(Globals.ACTApp.Activities.GetFieldDescriptor("OccurDate"), Globals.ComponentTypes.Activity)
        End Get
    End Property

    Public ReadOnly Property ShowCleared() As Boolean
        Get
            ' Only a Status equal to "Cleared" turns this on; "Both" and every other value leave
            ' it False.
            Return (Status = "Cleared")
        End Get
    End Property

    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal Value As String)
            _Status = Value
        End Set
    End Property

    Public Property Regardings() As String
        Get
            Return _Regardings
        End Get
        Set(ByVal Value As String)
            _Regardings = Value
        End Set
    End Property

    Public Property Types() As String()
        Get
            Return _Types
        End Get
        Set(ByVal Value As String())
            _Types = Value
        End Set
    End Property

    Public Property Priorities() As String()
        Get
            Return _Priorities
        End Get
        Set(ByVal Value As String())
            _Priorities = Value
        End Set
    End Property

    Public Property InvitationStatus() As Framework.Activities.ActivityInvitationStatus
        Get
            Return _InvitationStatus
        End Get
        Set(ByVal Value As Framework.Activities.ActivityInvitationStatus)
            _InvitationStatus = Value
        End Set
    End Property

    Public Property ShowActivitiesForGroup() As Boolean
        Get
            Return _ShowActivitiesForGroup
        End Get
        Set(ByVal Value As Boolean)
            _ShowActivitiesForGroup = Value
        End Set
    End Property

    Public Overrides ReadOnly Property FilterCriteria() As Framework.IFilterCriteria()
        Get
            ' Rebuilt from the current settings on every read; Components reads this property once
            ' for each query it runs.
            _FilterCriteria = New ArrayList

            ' A type criterion is added only when at least one type name is set, so no types means
            ' no type restriction; priorities below follow the same rule.
            If Not Types Is Nothing Then
                If Types.Length <> 0 Then
                    Dim acfc As Framework.Activities.ActivityInFilterCriteria = ACTHelper.GetActivityTypeFilterCriteria(Globals.ACTApp, Types)

                    _FilterCriteria.Add(acfc)
                End If
            End If

            If Not Priorities Is Nothing Then
                If Priorities.Length <> 0 Then
                    Dim acfc As Framework.Activities.ActivityInFilterCriteria = ACTHelper.GetActivityPriorityFilterCriteria(Globals.ACTApp, Priorities)

                    _FilterCriteria.Add(acfc)
                End If
            End If

            ' ShowCleared supplies the compared value, so the query already limits cleared state;
            ' Components repeats the cleared check on the rows that come back.
            If Not Status Is Nothing OrElse Status = "" Then
                If Status <> "Both" Then
                    Dim acfc As New Framework.Activities.ActivityComparisonFilterCriteria(New Framework.Activities.ActivityFieldDescriptor(Framework.Activities.ActivityField.IsCleared), Framework.ComparisonFilterCriteria.Operation.Equals, ShowCleared)
                    _FilterCriteria.Add(acfc)
                End If
            End If

            ' Example: Regardings "demo;quote" becomes two criteria, A.Regarding like '%demo%' and
            ' A.Regarding like '%quote%', joined with Or so either text matches. An empty piece,
            ' as from a trailing semicolon, gives '%%', which any non-null Regarding matches.
            If Not Regardings Is Nothing AndAlso Regardings <> "" Then
                Dim acfcArray As New ArrayList
                Dim RegardingList() As String = Regardings.Split(";"c)

                For Each s As String In RegardingList
                    ' Single quotes in the text are doubled, as SQL string literals require, so a
                    ' piece like it's becomes it''s inside the quoted pattern.
                    Dim acfc As New Framework.Activities.ActivityStaticTextFilterCriteria("A.Regarding like '%" & s.Replace("'", "''") & "%'")
                    acfcArray.Add(acfc)
                Next

                Dim afc As New Framework.Activities.ActivityFilterClause(acfcArray.ToArray(GetType(Framework.Activities.IActivityFilterCriteria)), Framework.FilterClause.LogicalConnector.Or)
                _FilterCriteria.Add(afc)
            End If


            ' Owner IDs come from the Users collection, skipping Nothing entries. This owner
            ' criterion is added on every read, limiting results to activities owned by those
            ' users.
            Dim oUserIDs As New ArrayList()

            For Each u As Framework.Users.User In Users
                If Not u Is Nothing Then
                    oUserIDs.Add(u.ID)
                End If
            Next

            _FilterCriteria.Add(New Framework.Activities.ActivityInFilterCriteria(New Framework.Activities.ActivityFieldDescriptor(Framework.Activities.ActivityField.OwnerID), oUserIDs.ToArray(GetType(Guid))))

            Return _FilterCriteria.ToArray(GetType(Framework.Activities.IActivityFilterCriteria))
        End Get
    End Property

    Public Overrides Property Components() As System.Collections.ICollection
        Get
            ' A collection already held by the base, for example one assigned through the setter,
            ' is returned as is and no query runs.
            If Not MyBase.Components Is Nothing Then
                Return MyBase.Components
            End If

            ' Every return below this point raises onRetrieveDataComplete first, so begin and
            ' complete stay paired; exceptions that are rethrown leave without it.
            onRetrieveDataBegin(Me, New EventArgs)

            Dim activities As Framework.Activities.ActivityList = Nothing
            Dim Results As New ArrayList

            Try
                ' With no Group, activities come from the task-list query; with a Group, from one
                ' of the two group queries.
                If Group Is Nothing Then
                    Try
                        ' With the Wellspring custom option the query passes
                        ' FirstInstanceRestriction.NotSet; otherwise it passes
                        ' OnlyIfActivityCriteriaMatchesSeriesDefinition, as the group queries also
                        ' do.
                        If Globals.CheckCustomOption("Wellspring") Then
                            ' DateFrom and DateTo are text; Date.Parse throws on text it can't
                            ' read, and that exception isn't caught anywhere in this getter.
                            activities = Globals.ACTApp.Activities.GetTaskListItems(New Framework.Activities.ActivitySortCriteria(New Framework.Activities.ActivityFieldDescriptor(Framework.Activities.ActivityField.OccurDate), System.ComponentModel.ListSortDirection.Ascending), _
                                                                                         FilterCriteria, _
                                                                                         Date.Parse(DateFrom), _
                                                                                         Date.Parse(DateTo), _
                                                                                         Framework.Activities.FirstInstanceRestriction.NotSet, _
                                                                                         False)
                        Else
                            activities = Globals.ACTApp.Activities.GetTaskListItems(New Framework.Activities.ActivitySortCriteria(New Framework.Activities.ActivityFieldDescriptor(Framework.Activities.ActivityField.OccurDate), _
                                                                                             System.ComponentModel.ListSortDirection.Ascending), _
                                                                                         FilterCriteria, _
                                                                                         Date.Parse(DateFrom), _
                                                                                         Date.Parse(DateTo), _
                                                                                         Framework.Activities.FirstInstanceRestriction.OnlyIfActivityCriteriaMatchesSeriesDefinition, _
                                                                                         False)
                        End If
                    Catch e As SqlClient.SqlException
                        ' A timeout is shown to the user and yields Nothing rather than an empty
                        ' list; any other SQL error is rethrown wrapped, with the original as
                        ' InnerException.
                        If Globals.IsErrorATimeoutMessage(e) Then
                            Globals.ShowTimeoutError(e, "ActivitiesList - No Group")
                            onRetrieveDataComplete(Me, New EventArgs)
                            Return Nothing
                        Else
                            Throw New Exception("", e)
                        End If
                    End Try
                Else
                    ' Group results are sorted by OccurDate newest first, the reverse of the
                    ' ascending no-group query.
                    Dim sortBy As New Act.Framework.Activities.ActivitySortCriteria(New Act.Framework.Activities.ActivityFieldDescriptor(Act.Framework.Activities.ActivityField.OccurDate), System.ComponentModel.ListSortDirection.Descending)
                    Try
                        If ShowActivitiesForGroup Then
                            activities = Globals.ACTApp.Activities.GetActivitiesForGroups(sortBy, FilterCriteria, Group, Date.Parse(DateFrom), Date.Parse(DateTo), Framework.Activities.FirstInstanceRestriction.OnlyIfActivityCriteriaMatchesSeriesDefinition, True)
                        Else
                            activities = Globals.ACTApp.Activities.GetActivitiesForAllGroupContacts(sortBy, FilterCriteria, Group, Date.Parse(DateFrom), Date.Parse(DateTo), Framework.Activities.FirstInstanceRestriction.OnlyIfActivityCriteriaMatchesSeriesDefinition, True)
                        End If
                    Catch e As SqlClient.SqlException
                        If Globals.IsErrorATimeoutMessage(e) Then
                            Globals.ShowTimeoutError(e, "ActivitiesList - No Group")
                            onRetrieveDataComplete(Me, New EventArgs)
                            Return Nothing
                        Else
                            Throw New Exception("", e)
                        End If
                    Catch ex As OutOfMemoryException
                        ' Out-of-memory is logged and shown to the user, and Components returns
                        ' an empty list.
                        Logging.WriteToLog("There was too much data for ACT! to return.  " & _
                                    "Please refine your filters to show less data", Logging.DiagnosticLevel.Normal)
                        ErrorController.HandleError(ex, "There was too much data for ACT! to return.  " & _
                                    "Please refine your filters to show less data", False)
                        onRetrieveDataComplete(Me, New EventArgs)
                        Return Results

                    End Try

                End If
            Catch e As SqlClient.SqlException
                If Globals.IsErrorATimeoutMessage(e) Then
                    Globals.ShowTimeoutError(e, "ActivitiesList - No Group")
                    onRetrieveDataComplete(Me, New EventArgs)
                    Return Nothing
                Else
                    Throw New Exception("", e)
                End If
            End Try


            ' A Nothing result from the query makes the getter return Nothing too, not an empty
            ' list.
            If Not activities Is Nothing Then
                For Each a As Act.Framework.Activities.Activity In activities
                    'if activity not filtered out
                    If Not a Is Nothing Then
                        'if activity is not a resource
                        If Not IsResource(a.AccessorName) Then
                            'if activity should be shown if cleared
                            If ShowCleared Then
                                'if activity is cleared
                                If a.IsCleared Then
                                    'add activity to components
                                    Results.Add(a)
                                End If
                            Else
                                'add activity
                                Results.Add(a)
                            End If
                        End If
                    End If
                Next

                ' Results holds the kept activities in query order. The getter doesn't store it,
                ' so each read of Components runs the query again unless a value was assigned.
                onRetrieveDataComplete(Me, New EventArgs)
                Return Results
            End If

            onRetrieveDataComplete(Me, New EventArgs)
            Return Nothing
        End Get
        Set(ByVal Value As System.Collections.ICollection)
            MyBase.Components = Value
        End Set
    End Property

    ''' <summary>
    ''' Case-insensitive check of whether ItemToFind contains any user's display name as a
    ''' substring. For example, "Team North" contains "NORTH" once both are upper-cased. A user with
    ''' an empty display name matches any text, since IndexOf of "" is 0.
    ''' </summary>
    Private Shared Function ContainsUser(ByVal Items() As Act.Framework.Users.User, ByVal ItemToFind As String) As Boolean
        For Each i As Act.Framework.Users.User In Items
            If UCase(ItemToFind).IndexOf(UCase(i.DisplayName)) <> -1 Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Compares an activity's accessor name with each resource name; a match means the activity is
    ''' booked to a resource, and Components leaves it out. Resources are loaded on the first call
    ''' and reused for the life of the instance.
    ''' </summary>
    Private Function IsResource(ByVal Name As String) As Boolean
        If Resources Is Nothing Then
            Resources = Globals.ACTApp.ActivityResources.GetResources
        End If

        For Each rc As Framework.ActivityResources.ActivityResource In Resources
            If rc.Name = Name Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' The activity opens in the ACT! editor only when the ACT! UI is present; the argument must be
    ''' an Activity, or DirectCast throws.
    ''' </summary>
    Public Overrides Sub DoubleClickAction(ByVal Activity As Object)
        Clone()
        If Not Globals.ACTUI Is Nothing Then
            Globals.ACTUI.UIActivityManager.EditActivity(DirectCast(Activity, Framework.Activities.Activity), False)
        End If
    End Sub

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            Dim oReturn As New Generic.List(Of KPI)

            ' Adds one KPI per active activity type, named "# " plus the type name; KPICountTypes
            ' strips those two characters to get the type name back.
            For Each atype As Framework.Activities.ActivityType In Globals.ACTApp.Activities.GetActivityTypes
                If atype.IsActive Then
                    oReturn.Add(New KPI("# " & atype.Name, AddressOf KPICountTypes))
                End If
            Next

            Return oReturn
        End Get
    End Property

    ''' <summary>
    ''' Counts the loaded activities of this KPI's type per user display name, for activities whose
    ''' AccessorId belongs to one of the Users. Example: KPI "# Call" compares a.Type.Name with
    ''' "Call". An activity of that type whose AccessorId matches a user shown as X adds 1 to X's
    ''' count.
    ''' </summary>
    Private Function KPICountTypes(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim oCounts As New Generic.Dictionary(Of String, Double)
        Dim oUsers As New Generic.Dictionary(Of String, Framework.Users.User)

        'Add a default count value of 0 for each user
        For Each User As Framework.Users.User In Users
            ' Every user starts at 0 so that users without matching activities still appear; two
            ' users sharing a display name or an ID make Dictionary.Add throw.
            oCounts.Add(User.DisplayName, 0)
            oUsers.Add(User.ID.ToString, User)
        Next

        ' For Each over Nothing throws. Components returns Nothing after a timeout.
        For Each a As Framework.Activities.Activity In Components
            ' Components is read here, so each KPI evaluation runs a fresh activity query unless a
            ' collection was assigned.
            If a.Type.Name = e.KPIName.Substring(2) Then
                If oUsers.ContainsKey(a.AccessorId.ToString) Then
                    If Not oCounts.ContainsKey(oUsers.Item(a.AccessorId.ToString).DisplayName) Then
                        oCounts.Add(oUsers.Item(a.AccessorId.ToString).DisplayName, 1)
                    Else
                        oCounts(oUsers.Item(a.AccessorId.ToString).DisplayName) += 1
                    End If
                End If
            End If
        Next

        Return New KPI.KPIReturnSet(oCounts)
    End Function

    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim oReturn As New Generic.List(Of RightClickAction)

            ' Reschedule and Update Fields open a dialog of this program. The other four call
            ' Globals.ACTUI, so they are offered only when the ACT! UI is present.
            oReturn.Add(New RightClickAction("Reschedule Activity", AddressOf Reschedule))
            oReturn.Add(New RightClickAction("Update Fields", AddressOf UpdateFields))

            If Not Globals.ACTUI Is Nothing Then
                oReturn.Add(New RightClickAction("Clear Activity", AddressOf ClearActivity))
                oReturn.Add(New RightClickAction("Delete Activity", AddressOf DeleteActivity))
                oReturn.Add(New RightClickAction("Go To Contact", AddressOf GoToContact))
                oReturn.Add(New RightClickAction("Go To Company", AddressOf GoToCompany))
            End If

            Return oReturn
        End Get
    End Property

    Private Sub UpdateFields(ByVal sender As System.Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim alTagValues As New ArrayList
        ' Rows without a Tag are skipped; the tags are passed to the dialog as a plain ArrayList.
        For Each Item As ListViewItem In e.SelectedObjects
            If Not Item.Tag Is Nothing Then
                alTagValues.Add(Item.Tag)
            End If
        Next

        Dim UpdateScreen As New UpdateFields

        UpdateScreen.Objects = alTagValues
        UpdateScreen.ShowDialog()
    End Sub

    Private Sub Reschedule(ByVal sender As System.Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim alTagValues As New ArrayList
        For Each Item As ListViewItem In e.SelectedObjects
            If Not Item.Tag Is Nothing Then
                alTagValues.Add(Item.Tag)
            End If
        Next

        Dim UpdateScreen As New UpdateFields

        UpdateScreen.Objects = alTagValues
        ' Same as UpdateFields, but the dialog gets DefaultFieldName set to OccurDate, the
        ' activity's date.
        UpdateScreen.DefaultFieldName = "OccurDate"
        UpdateScreen.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each tagged row's activity is cleared through the ACT! UI activity manager, one call per
    ''' row.
    ''' </summary>
    Private Sub ClearActivity(ByVal sender As System.Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            For Each Item As ListViewItem In e.SelectedObjects
                If Not Item.Tag Is Nothing Then
                    Globals.ACTUI.UIActivityManager.ClearActivity(DirectCast(Item.Tag, Framework.Activities.Activity))
                End If
            Next
        End If
    End Sub

    Private Sub DeleteActivity(ByVal sender As System.Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            ' One confirmation covers all the selected rows; answering No deletes nothing.
            If MsgBox("Are you sure you want to delete these activities?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each Item As ListViewItem In e.SelectedObjects
                    If Not Item.Tag Is Nothing Then
                        Dim Activity As Act.Framework.Activities.Activity = DirectCast(Item.Tag, Framework.Activities.Activity)

                        ' The accessor passed to DeleteActivity is rebuilt from the activity's own
                        ' accessor ID and name.
                        Dim aa As New ActivityAccessor(Activity.AccessorId, Activity.AccessorName, Nothing)

                        ' A cleared activity is uncleared first, with SelfAsGrantor as the
                        ' grantor; a failure there is ignored and the delete is still attempted.
                        If Activity.IsCleared Then
                            Try
                                Globals.ACTApp.Activities.UnClearActivity(Activity, Globals.ACTUI.UIActivityManager.SelfAsGrantor)
                            Catch
                            End Try
                        End If
                        Globals.ACTApp.Activities.DeleteActivity(DirectCast(Item.Tag, Framework.Activities.Activity), aa, False)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gathers contact IDs from every selected activity's contacts, loads those contacts and then
    ''' their companies, and opens either the company list or a single company.
    ''' </summary>
    Private Sub GoToCompany(ByVal sender As System.Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            Dim oAList As New ArrayList

            For Each Item As ListViewItem In e.SelectedObjects
                If Not Item.Tag Is Nothing Then
                    For Each ac As Framework.Activities.ActivityContact In DirectCast(Item.Tag, Framework.Activities.Activity).ActivityContacts
                        oAList.Add(ac.Key)
                    Next
                End If
            Next

            Dim contactsList As Framework.Contacts.ContactList = Globals.ACTApp.Contacts.GetContactsByID(Nothing, oAList.ToArray(GetType(Guid)))

            Dim companyIDs As New ArrayList
            For Each c As Framework.Contacts.Contact In contactsList
                ' A contact with no company carries Guid.Empty and is left out.
                If Not c.CompanyID.Equals(Guid.Empty) Then
                    companyIDs.Add(c.CompanyID)
                End If
            Next
            Dim cl As Framework.Companies.CompanyList = Globals.ACTApp.Companies.GetCompaniesByID(Nothing, companyIDs.ToArray(GetType(Guid)))
            ' companyIDs holds one entry per contact with a company, not per distinct company, so two contacts of
            ' one company still open the list view. The company query has already run at this
            ' point, even with no IDs.
            If companyIDs.Count = 0 Then
                Exit Sub
            ElseIf companyIDs.Count > 1 Then
                Globals.ACTUI.ApplicationState.CurrentCompanyList = cl
                Globals.ACTUI.UICompanyManager.ShowListView()
            Else
                ' With exactly one ID, that company is made current and shown in the detail view.
                Globals.ACTUI.UICompanyManager.ShowCompany(cl.Item(0))
                Globals.ACTUI.UICompanyManager.ShowDetailView()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The contacts of the selected activities become the current contact list. More than one
    ''' contact ID opens the list view; otherwise the detail view opens, even when the selected
    ''' activities have no contacts.
    ''' </summary>
    Private Sub GoToContact(ByVal sender As System.Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            Dim oAList As New ArrayList

            For Each Item As ListViewItem In e.SelectedObjects
                If Not Item.Tag Is Nothing Then
                    For Each ac As Framework.Activities.ActivityContact In DirectCast(Item.Tag, Framework.Activities.Activity).ActivityContacts
                        ' A contact linked to several selected activities is added once per
                        ' activity, and each copy counts toward the choice between list and detail
                        ' view.
                        oAList.Add(ac.Key)
                    Next
                End If
            Next

            Globals.ACTUI.ApplicationState.SetCurrentContactList(Globals.ACTApp.Contacts.GetContactsByID(Nothing, oAList.ToArray(GetType(Guid))), Nothing)

            If oAList.Count > 1 Then
                Globals.ACTUI.UIContactManager.ShowListView()
            Else
                Globals.ACTUI.UIContactManager.ShowDetailView()
            End If
        End If
    End Sub


End Class
