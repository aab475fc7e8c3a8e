' Base class for scripts hosted by the application. The IACTScript event entry points look up the
' current contact, company or group in ApplicationState, or take the payload from e.Args(0), and
' pass it to empty Overridable hooks that a derived script overrides. The constructor stores the
' framework, UI and MetadataManager references; every helper method works through
' MetadataManager.ActFwk and MetadataManager.ActUI. The SetValue and GetValue overloads pick the
' current entity from the view name, resolve a field by name through MetadataManager's ATM or CTM
' tables, and convert values by field type. Other helpers create activities and histories, find
' detail-view controls, and add menu commands and layout tabs.
Imports System
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.Activities
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.CustomEntities
Imports Act.Framework.Groups
Imports Act.Framework.Users
Imports Act.Framework.Opportunities
Imports Act.Framework.Histories

Imports Act.UI
Imports Act.Shared.ComponentModel
Imports Act.Shared.Windows.Forms
Imports Act.UI.PickList
Imports Act.UI.Core

Public Class ACTScriptBaseClass : Implements IACTScript


    ''' <summary>
    ''' Set only by the constructor. The ACT_ event handlers read ApplicationState through ACTUI,
    ''' while the helper members go through MetadataManager.ActUI and MetadataManager.ActFwk
    ''' instead.
    ''' </summary>
    Public ACTFwk As ActFramework
    Public ACTUI As ACTApplication
    Public MetadataManager As MetaDataManager
    ''' <summary>
    ''' Fixed at "1.0" and exposed to scripts only through the read-only Version property.
    ''' </summary>
    Private _Version As String = "1.0"

    Public Sub New(ByVal ACTFwk As ActFramework, ByVal ACTUI As ACTApplication, ByVal MetadataManager As MetaDataManager)
        Me.ACTFwk = ACTFwk
        Me.ACTUI = ACTUI
        Me.MetadataManager = MetadataManager
    End Sub

    ' the following are accessible to scripts               
    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property
    ''' <summary>
    ''' The event arguments are ignored. Logon and logoff are passed straight to the parameterless
    ''' hooks.
    ''' </summary>
    Public Sub ACT_AfterLogon(ByVal e As ScriptRunEventArgs) Implements IACTScript.ACT_AfterLogon
        AfterLogon()
    End Sub
    Public Sub ACT_BeforeLogOff(ByVal e As ScriptRunEventArgs) Implements IACTScript.ACT_BeforeLogOff
        BeforeLogOff()
    End Sub
    ''' <summary>
    ''' The contact is read from ApplicationState when the event fires, not taken from e, so the
    ''' hook receives whatever the UI holds as current at that moment.
    ''' </summary>
    Public Sub ACT_CurrentContactChanged(ByVal e As ScriptRunEventArgs) Implements IACTScript.ACT_CurrentContactChanged
        Dim TheContact As Contact = Me.ACTUI.ApplicationState.CurrentContact
        CurrentContactChanged(TheContact)
    End Sub
    Public Sub ACT_CurrentCompanyChanged(ByVal e As ScriptRunEventArgs) Implements IACTScript.ACT_CurrentCompanyChanged
        Dim TheCompany As Company = Me.ACTUI.ApplicationState.CurrentCompany
        CurrentCompanyChanged(TheCompany)
    End Sub
    Public Sub ACT_CurrentGroupChanged(ByVal e As ScriptRunEventArgs) Implements IACTScript.ACT_CurrentGroupChanged
        Dim TheGroup As Group = Me.ACTUI.ApplicationState.CurrentGroup
        CurrentGroupChanged(TheGroup)
    End Sub
    Public Sub ACT_CurrentOpportunityChanged(ByVal e As ScriptRunEventArgs) Implements IACTScript.ACT_CurrentOpportunityChanged
    End Sub
    ''' <summary>
    ''' Dispatches the remaining host events by EventType. Creation, clear and tab events carry
    ''' their object in e.Args(0), which CType casts to the expected type and which throws if the
    ''' payload is of another type. Deletion and ViewLoaded events pass nothing to their hooks, and
    ''' event types with no Case here are ignored.
    ''' </summary>
    Public Sub ACT_OtherEventOccured(ByVal EventType As IACTScript.EventTypes, ByVal e As ScriptRunEventArgs) Implements IACTScript.ACT_OtherEventOccured
        Select Case EventType
            Case IACTScript.EventTypes.HistoryCreated
                Dim TheHistory As History = CType(e.Args(0), History)
                HistoryCreated(TheHistory)
            Case IACTScript.EventTypes.HistoryDeleted
                HistoryDeleted()
            Case IACTScript.EventTypes.OpportunityCreated
                Dim TheOpportunity As Opportunity = CType(e.Args(0), Opportunity)
                OpportunityCreated(TheOpportunity)
            Case IACTScript.EventTypes.OpportunityDeleted
                OpportunityDeleted()
            Case IACTScript.EventTypes.ActivityCreated
                Dim Activity As IActivity = CType(e.Args(0), IActivity)
                ActivityCreated(Activity)
            Case IACTScript.EventTypes.ActivityCleared
                Dim Activity As IActivity = CType(e.Args(0), IActivity)
                ActivityCleared(Activity)
            Case IACTScript.EventTypes.ViewLoaded
                ViewLoaded()
            Case IACTScript.EventTypes.CurrentOpportunityChanged

            ' The tab being loaded arrives as an ACTTabPage in e.Args(0) and is handed to
            ' TabLoading so a script can add controls to it.
            Case IACTScript.EventTypes.TabsLoading
                Dim Tab As ACTTabPage = CType(e.Args(0), ACTTabPage)
                TabLoading(Tab)
        End Select
    End Sub

    ''' <summary>
    ''' Returns Nothing, without creating anything, unless both a user whose UserLogOn equals
    ''' UserName and an activity type whose Name equals sActivityType are found; the first match in
    ''' each list wins. Otherwise it builds a template with ScheduleWith as the only added contact,
    ''' saves it with Update, and then loads the first instance found under the template's
    ''' ActivityId. With ShowDialog set, the edit dialog decides the outcome: OK returns the
    ''' activity, and any other result deletes the activity that was just saved and returns Nothing.
    ''' </summary>
    Public Overridable Function CreateActivity(ByVal sActivityType As String, ByVal StartTime As Date, ByVal EndTime As Date, ByVal UserName As String, ByVal ScheduleWith As Contact, ByVal Regarding As String, ByVal Details As String, ByVal ShowDialog As Boolean) As Activity
        Dim User As User = Nothing
        For Each TUser As User In MetadataManager.ActFwk.Users.Users
            If TUser.UserLogOn = UserName Then
                User = TUser
                Exit For
            End If
        Next
        Dim ActivityType As ActivityType = Nothing
        For Each TActivityType As ActivityType In MetadataManager.ActFwk.Activities.GetActivityTypes
            If TActivityType.Name = sActivityType Then
                ActivityType = TActivityType
                Exit For
            End If
        Next

        If User IsNot Nothing AndAlso ActivityType IsNot Nothing Then
            Dim ActivityTemplate As ActivityTemplate = MetadataManager.ActFwk.Activities.CreateActivity(ActivityType, StartTime, EndTime, User.ID)
            ActivityTemplate.ActivityContacts.Add(ScheduleWith)
            ActivityTemplate.Details = Details
            ActivityTemplate.Regarding = Regarding
            ActivityTemplate.Update()
            Dim Activity As Activity = MetadataManager.ActFwk.Activities.GetActivityInstancesByActivityId(New Guid() {ActivityTemplate.ActivityId})(0)
            If ShowDialog Then
                If MetadataManager.ActUI.UIActivityManager.EditActivity(Activity, False) = DialogResult.OK Then
                    Return Activity
                Else
                    MetadataManager.ActUI.UIActivityManager.DeleteActivity(Activity, False)
                    Return Nothing
                End If
            Else
                Return Activity
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Looks up the history type by exact Name, taking the first match, and returns Nothing if none
    ''' matches. HistoryDate is passed as both the start and end time, with Guid.Empty and False
    ''' filling the other framework arguments.
    ''' </summary>
    Public Overridable Function CreateHistory(ByVal Contact As Contact, ByVal sHistoryType As String, ByVal HistoryDate As DateTime, ByVal Regarding As String, ByVal Details As String) As History
        Dim HistoryType As HistoryType = Nothing
        For Each THistoryType As HistoryType In MetadataManager.ActFwk.Histories.GetHistoryTypes
            If THistoryType.Name = sHistoryType Then
                HistoryType = THistoryType
                Exit For
            End If
        Next
        If HistoryType IsNot Nothing Then
            Dim History As History = MetadataManager.ActFwk.Histories.CreateHistory(Contact, Guid.Empty, HistoryType, False, HistoryDate, HistoryDate, Regarding, Details)
            Return History
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Tests the lower-cased view name for "contact", then "company", then "group", and the first
    ''' hit wins. For example, "ContactDetailView" gives "Contact", and a name matching none of the
    ''' three gives "". CurrentViewControl and PanelDetailControl append "DetailView" to this result
    ''' to build a control name.
    ''' </summary>
    Public Overridable Overloads ReadOnly Property CurrentView() As String ' returns Contact, Company or Group
        Get
            If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
                Return "Contact"
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
                Return "Company"
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
                Return "Group"
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Picks the current entity with the same substring order as CurrentView and does nothing when
    ''' none is found. It calls the overload without UpdateComponent, so the value is changed on the
    ''' object but Update is not called.
    ''' </summary>
    Public Overridable Overloads Sub SetValue(ByVal Field As String, ByVal Value As Object)
        Dim CurrentComponent As Object = Nothing
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            CurrentComponent = MetadataManager.ActUI.ApplicationState.CurrentContact
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            CurrentComponent = MetadataManager.ActUI.ApplicationState.CurrentCompany
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            CurrentComponent = MetadataManager.ActUI.ApplicationState.CurrentGroup
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
        End If
        If CurrentComponent IsNot Nothing Then SetValue(CurrentComponent, Field, Value)
    End Sub
    ''' <summary>
    ''' Uses an empty custom table name, so a CustomSubEntity passed here returns without being
    ''' changed.
    ''' </summary>
    Public Overridable Overloads Sub SetValue(ByVal Component As Object, ByVal Field As String, ByVal Value As Object, Optional ByVal UpdateComponent As Boolean = False)
        SetValue(Component, "", Field, Value, UpdateComponent)
    End Sub
    ''' <summary>
    ''' The entity kind is chosen by exact type identity, so a subclass of Contact or Company
    ''' matches no branch and EntityType keeps its default enum value. Component must not be
    ''' Nothing, because GetType is called on it before the check further down. A CustomSubEntity
    ''' with no table name returns without doing anything.
    ''' </summary>
    Public Overridable Overloads Sub SetValue(ByVal Component As Object, ByVal CustomTable As String, ByVal Field As String, ByVal Value As Object, Optional ByVal UpdateComponent As Boolean = False)
        Dim EntityType As MetaDataManager.EntityTypes
        If Component.GetType Is GetType(Contact) Then
            EntityType = MetaDataManager.EntityTypes.Contact
        ElseIf Component.GetType Is GetType(Company) Then
            EntityType = MetaDataManager.EntityTypes.Company
        ElseIf Component.GetType Is GetType(Group) Then
            EntityType = MetaDataManager.EntityTypes.Group
        ElseIf Component.GetType Is GetType(Opportunity) Then
            EntityType = MetaDataManager.EntityTypes.Opportunity
        ElseIf Component.GetType Is GetType(CustomSubEntity) Then
            EntityType = MetaDataManager.EntityTypes.CustomEntity
            If CustomTable = "" Then Exit Sub
        End If
        If Component IsNot Nothing Then
            Dim TheField As Field
            ' Custom entities resolve the field in the named custom table of CTM, and all other
            ' kinds use the ATM entry for EntityType. A field name that is not found leaves
            ' TheField as Nothing, and the method then does nothing.
            If EntityType = MetaDataManager.EntityTypes.CustomEntity Then
                TheField = MetadataManager.CTM.CustomTable(CustomTable).GetField(Field)
            Else
                TheField = MetadataManager.ATM(EntityType).GetField(Field)
            End If
            If TheField IsNot Nothing Then
                Dim OldValue As Object
                OldValue = TheField.GetValue(Component)
                ' This is a late-bound comparison. If the values are equal the method exits before
                ' the UpdateComponent step, so Update is skipped even when requested. If the
                ' comparison throws, for example on incompatible types, the exception is swallowed
                ' and the write goes ahead.
                Try
                    If OldValue = Value Then Exit Sub 'no change.
                Catch
                End Try
                ' Passing Nothing clears the field whatever its type.
                If Value Is Nothing Then
                    TheField.SetValue(Component, Nothing)
                Else
                    ' Converts Value to the field's data type before writing it. The CType
                    ' conversions throw on input that cannot convert, such as "abc" for Number. A
                    ' Number field rounds fractions the VB way, so 2.5 is stored as 2 and 3.5 as
                    ' 4. Any type not listed is written as a String.
                    Select Case TheField.ACTFieldType
                        Case MetaDataManager.FieldDataTypes.Currency, MetaDataManager.FieldDataTypes.Decimal
                            TheField.SetValue(Component, CType(Value, Decimal))
                        Case MetaDataManager.FieldDataTypes.Date, MetaDataManager.FieldDataTypes.DateTime, MetaDataManager.FieldDataTypes.Time
                            Dim DateValue As Date
                            ' The date is parsed from CStr(Value). Input that does not parse, such
                            ' as "2/30", leaves the field unchanged without an error, yet the
                            ' UpdateComponent step below still runs.
                            If Date.TryParse(CStr(Value), DateValue) Then TheField.SetValue(Component, DateValue)
                        Case MetaDataManager.FieldDataTypes.Number
                            TheField.SetValue(Component, CType(Value, Integer))
                        Case MetaDataManager.FieldDataTypes.YesNo
                            TheField.SetValue(Component, CType(Value, Boolean))
                        Case Else
                            TheField.SetValue(Component, CType(Value, String))
                    End Select
                End If
                ' Update is called late-bound on the Object. Any failure is rethrown wrapped, with
                ' the original exception kept as InnerException.
                If UpdateComponent Then
                    Try
                        Component.Update()
                    Catch ex As Exception
                        Throw New Exception("Could not update component.", ex)
                    End Try
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Mirrors the single-argument SetValue: it uses the same view-name test to pick the current
    ''' entity and returns Nothing when there is none.
    ''' </summary>
    Public Overridable Overloads Function GetValue(ByVal Field As String) As Object
        Dim CurrentComponent As Object = Nothing
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            CurrentComponent = MetadataManager.ActUI.ApplicationState.CurrentContact
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            CurrentComponent = MetadataManager.ActUI.ApplicationState.CurrentCompany
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            CurrentComponent = MetadataManager.ActUI.ApplicationState.CurrentGroup
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
        End If
        If CurrentComponent IsNot Nothing Then
            Return GetValue(CurrentComponent, Field)
        Else
            Return Nothing
        End If
    End Function
    Public Overridable Overloads Function GetValue(ByVal Component As Object, ByVal Field As String) As Object
        Return GetValue(Component, "", Field)
    End Function
    ''' <summary>
    ''' Uses the same type dispatch and field lookup as SetValue. A CustomSubEntity with no table
    ''' name returns "" rather than Nothing, so callers may see either value for "no value". An
    ''' unknown field name returns Nothing.
    ''' </summary>
    Public Overridable Overloads Function GetValue(ByVal Component As Object, ByVal CustomTable As String, ByVal Field As String) As Object
        Dim EntityType As MetaDataManager.EntityTypes
        If Component.GetType Is GetType(Contact) Then
            EntityType = MetaDataManager.EntityTypes.Contact
        ElseIf Component.GetType Is GetType(Company) Then
            EntityType = MetaDataManager.EntityTypes.Company
        ElseIf Component.GetType Is GetType(Group) Then
            EntityType = MetaDataManager.EntityTypes.Group
        ElseIf Component.GetType Is GetType(Opportunity) Then
            EntityType = MetaDataManager.EntityTypes.Opportunity
        ElseIf Component.GetType Is GetType(CustomSubEntity) Then
            EntityType = MetaDataManager.EntityTypes.CustomEntity
            If CustomTable = "" Then Return ""
        End If
        If Component IsNot Nothing Then
            Dim TheField As Field
            If EntityType = MetaDataManager.EntityTypes.CustomEntity Then
                TheField = MetadataManager.CTM.CustomTable(CustomTable).GetField(Field)
            Else
                TheField = MetadataManager.ATM(EntityType).GetField(Field)
            End If
            If TheField IsNot Nothing Then
                Return TheField.GetValue(Component)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' These current-record properties read through MetadataManager.ActUI, whereas the ACT_
    ''' handlers above read through Me.ACTUI.
    ''' </summary>
    Public Overridable ReadOnly Property CurrentContact() As Contact
        Get
            Return MetadataManager.ActUI.ApplicationState.CurrentContact
        End Get
    End Property
    Public Overridable ReadOnly Property CurrentCompany() As Company
        Get
            Return MetadataManager.ActUI.ApplicationState.CurrentCompany
        End Get
    End Property
    Public Overridable ReadOnly Property CurrentGroup() As Group
        Get
            Return MetadataManager.ActUI.ApplicationState.CurrentGroup
        End Get
    End Property

    ''' <summary>
    ''' Searches the whole UI control tree, including nested children, for a control named
    ''' CurrentView &amp; "DetailView", such as "ContactDetailView", and returns the first one
    ''' found. It returns Nothing when there is none, including when CurrentView is "".
    ''' </summary>
    Public Overridable ReadOnly Property CurrentViewControl() As Windows.Forms.Control
        Get
            Dim DetailViews() As Windows.Forms.Control
            DetailViews = MetadataManager.ActUI.Controls.Find(CurrentView & "DetailView", True)
            If DetailViews.Length > 0 Then
                Return DetailViews(0)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Finds the current detail view as CurrentViewControl does, then searches inside it for a
    ''' nested control named "PanelDetail". It returns Nothing if either search comes up empty.
    ''' </summary>
    Public Overridable ReadOnly Property PanelDetailControl() As Windows.Forms.Control
        Get
            Dim Panels() As Windows.Forms.Control
            Panels = MetadataManager.ActUI.Controls.Find(CurrentView & "DetailView", True)
            Dim ParentControl As Control
            Dim PanelDetail() As Control
            If Panels.Length > 0 Then
                ParentControl = Panels(0)
                PanelDetail = ParentControl.Controls.Find("PanelDetail", True)
                If PanelDetail.Length > 0 Then
                    Return PanelDetail(0)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Searches only within the current detail view, so it returns Nothing when no detail view for
    ''' the current view is found.
    ''' </summary>
    Public Overridable Function FindFieldControl(ByVal DisplayName As String) As Windows.Forms.Control
        Return ACTControl(CurrentViewControl, DisplayName)
    End Function
    ''' <summary>
    ''' Walks the control tree depth-first and returns the first control that derives from
    ''' BasePickListControl and whose field descriptor DisplayName equals DisplayName. IsSubclassOf
    ''' excludes BasePickListControl itself. Pick-list and ActCheckBox controls are not searched
    ''' into; any other control is searched recursively. An error while reading a descriptor is
    ''' logged, and the scan continues with the next control.
    ''' </summary>
    Public Overridable Function ACTControl(ByVal ParentControl As Control, ByVal DisplayName As String) As Control
        If ParentControl Is Nothing Then Return Nothing
        For Each TheControl As Control In ParentControl.Controls
            Dim SecondControl As Control = Nothing
            If TheControl.GetType.IsSubclassOf(GetType(BasePickListControl)) Then
                Try
                    Dim TempControl As BasePickListControl = CType(TheControl, BasePickListControl)
                    If TempControl.MutableEntityFieldDescriptor IsNot Nothing AndAlso TempControl.MutableEntityFieldDescriptor.DisplayName = DisplayName Then
                        Return TempControl
                    End If
                Catch ex As Exception
                    Log.WriteToLog("There was an error setting a field handler.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            ElseIf TheControl.GetType.IsSubclassOf(GetType(ActCheckBox)) Then
                Try
                Catch ex As Exception
                    Log.WriteToLog("There was an error setting a field handler.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            Else
                Dim FoundControl As Object = ACTControl(TheControl, DisplayName)
                If FoundControl IsNot Nothing Then Return FoundControl
            End If
        Next
        Return Nothing
    End Function
    Public Overridable Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String) As Boolean
        ' Delegates to Globals.SendEmailViaOutlook and returns its result unchanged.
        Return Globals.SendEmailViaOutlook(ToEmail, Subject, Message, 0)
    End Function

    ''' <summary>
    ''' MenuPath is appended to a fixed prefix to form the command id. The parent menu is that id
    ''' cut at its last "/", so "tools/myitem" adds the item under the ".../menu/tools" entry of the
    ''' "Connected Menus" bar. The handler is registered under the same id as the button. Any
    ''' failure, such as a missing parent menu, is rethrown wrapped with the menu text.
    ''' </summary>
    Public Overridable Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As CommandHandler)
        Try
            If MetadataManager.ActUI Is Nothing Then Exit Sub
            ' This local string named Guid hides System.Guid within the method.
            Dim Guid As String = "act-ui://com.act/application/menu/" & MenuPath
            Dim ParentMenuItem As CommandBarControl
            ParentMenuItem = MetadataManager.ActUI.Explorer.CommandBarCollection.Item("Connected Menus").ControlCollection.Item(Guid.Substring(0, Guid.LastIndexOf("/")))
            Dim SubItem As New CommandBarButton(MenuText, MenuText, _
                Nothing, _
                Guid, _
                Nothing, Nothing)
            SubItem.DisplayStyle = CType(0, CommandBarControl.ItemDisplayStyle)
            MetadataManager.ActUI.RegisterCommand(Guid, Handler, CType(0, RegisterType))
            ParentMenuItem.AddSubItem(SubItem)
        Catch ex As Exception
            Throw New Exception("Error creating menu: " & MenuText, ex)
        End Try
    End Sub

    Public Overridable Overloads Function CreateTab(ByVal Name As String) As System.Windows.Forms.TabPage
        ' Creates the page, titles it, and adds it to the layout currently shown. The caller
        ' receives the page and fills it.
        Dim TabPage As New TabPage
        TabPage.Text = Name
        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(TabPage)
        Return TabPage
    End Function

    ''' <summary>
    ''' Empty overridable hooks that the ACT_ event handlers above call. A derived script overrides
    ''' only the ones it needs, and the base versions do nothing.
    ''' </summary>
    Public Overridable Sub AfterLogon()

    End Sub
    Public Overridable Sub BeforeLogOff()

    End Sub
    Public Overridable Sub ViewLoaded()

    End Sub
    Public Overridable Sub CurrentContactChanged(ByVal Contact As Contact)

    End Sub
    Public Overridable Sub CurrentCompanyChanged(ByVal Company As Company)

    End Sub
    Public Overridable Sub CurrentGroupChanged(ByVal Group As Group)

    End Sub
    Public Overridable Sub CurrentOpportunityChanged(ByVal Opportunity As Opportunity)

    End Sub

    ''' <summary>
    ''' Called from ACT_OtherEventOccured with the object cast from e.Args(0). The deletion hooks
    ''' receive no argument because nothing is read from the event for them.
    ''' </summary>
    Public Overridable Sub HistoryCreated(ByVal History As History)

    End Sub
    Public Overridable Sub HistoryDeleted()

    End Sub
    Public Overridable Sub OpportunityCreated(ByVal Opportunity As Opportunity)

    End Sub
    Public Overridable Sub OpportunityDeleted()

    End Sub
    Public Overridable Sub ActivityCreated(ByVal Activity As IActivity)

    End Sub
    Public Overridable Sub ActivityCleared(ByVal Activity As IActivity)

    End Sub

    ''' <summary>
    ''' Receives the tab cast from e.Args(0) when the host raises the TabsLoading event.
    ''' </summary>
    Public Overridable Sub TabLoading(ByVal Tab As ACTTabPage)

    End Sub
End Class
