' Provides a dashboard panel component that lists ACT opportunities matched by a user-built query
' and summarises them as per-manager KPIs. The query is edited in a QueryDialog returned by
' PropertiesForm. When that dialog closes with OK, QL_Closing stores both the parsed criteria and
' their XML form. Serialize and Deserialize persist only the XML and rebuild the criteria from it
' on load. Components runs the stored criteria through the ACT lookup on every read unless a
' collection was assigned through its setter, and the right-click actions and KPI handlers all
' work on the list items or on that collection.
Imports System.Xml
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Opportunities
Imports Act.Framework.Lookups
Imports Act.Shared.Collections
Imports Act.WelvoVia.QueryFramework

Public Class OpportunityQueryInfo
    Inherits BaseACTComponent

    ''' <summary>
    ''' Parsed query rows that Components runs. They are set by QL_Closing after an OK close or by
    ''' Deserialize from the saved XML. While this is Nothing or empty, Components skips the lookup
    ''' and returns Nothing.
    ''' </summary>
    Private Criteria() As Lookups.Criteria
    ''' <summary>
    ''' Query text as produced by QueryDialog.SaveToXML, kept alongside Criteria so the dialog can
    ''' be reopened on the same query and so Serialize has something to write. The empty string
    ''' stands for "no query saved yet".
    ''' </summary>
    Private XML As String = ""

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Opportunity Query"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Opportunity Query allows users to view filtered opportunities by a query from any opportunity or contact field."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Opportunity"
        End Get
    End Property

    ''' <summary>
    ''' The same enum value is written as the Type attribute by Serialize and passed to
    ''' ACTComponentController.GetField for the opportunity fields below.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Opportunity
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            ' The component is usable only when the version check passes and an ACT application
            ' object is present; either condition failing gives False.
            If Globals.IsVersionAllowed Then
                Return Globals.ACTApp IsNot Nothing
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
        ' Draws nothing and returns False, so this panel contributes no printed output.
        Return False
    End Function

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' A new dialog is built on every read of this property, and the Closing handler is
            ' attached before it is returned. The caller is responsible for showing the form,
            ' because this property only prepares it.
            Dim QL As New QueryDialog(Globals.ACTApp, QueryDialog.LookupComponents.Opportunity)
            QL.LookupComponent = QueryDialog.LookupComponents.Opportunity
            AddHandler QL.Closing, AddressOf QL_Closing

            ' A previous query is loaded only when one has been saved. With an empty XML string
            ' the dialog opens in its default, empty state.
            If Not XML = "" Then
                QL.LoadFromXML(XML)
            End If

            Return QL
        End Get
    End Property

    Private Sub QL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The handler detaches itself first. After that, the dialog no longer holds a delegate
        ' back to this component, and closing the same form again cannot overwrite the stored
        ' query a second time.
        RemoveHandler DirectCast(sender, System.Windows.Forms.Form).Closing, AddressOf QL_Closing
        ' The criteria and the XML are both captured only when the dialog closes with OK.
        ' Together they replace the stored query.
        If DirectCast(sender, System.Windows.Forms.Form).DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' ToArray(Type) builds a typed array from the dialog's Lookup collection. The
            ' DirectCast to Criteria() succeeds only because the array was created with that
            ' element type.
            Criteria = DirectCast(DirectCast(sender, QueryDialog).Lookup.ToArray(GetType(Lookups.Criteria)), Lookups.Criteria())
            XML = DirectCast(sender, QueryDialog).SaveToXML()
        End If
    End Sub

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            ' Resolves the opportunity field named "Manager" by its name.
            ' DefaultGraphCategoryField returns the same field, so graphs are grouped by record
            ' manager by default.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Manager")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            ' Fields from four record types are combined in a fixed order: opportunity, contact,
            ' company, activity. Nothing removes duplicates between the groups.
            Dim arr As New ArrayList
            arr.AddRange(ACTComponentController.GetOpportunityFields())
            arr.AddRange(ACTComponentController.GetContactFields())
            arr.AddRange(ACTComponentController.GetCompanyFields())
            arr.AddRange(ACTComponentController.GetActivityFields())
            Return arr
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim defaults As New ArrayList
            ' Seven default columns, each 100 wide, are listed in display order. All but one are
            ' opportunity fields looked up by name. The category column comes from the contact
            ' type through its table-qualified column name.
            defaults.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "EstimatedCloseDate"), 100))
            defaults.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Company"), 100))
            defaults.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Contact"), 100))
            defaults.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Stage"), 100))
            defaults.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "ProductTotal"), 100))
            defaults.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.CATEGORY"), 100))
            defaults.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Manager"), 100))
            Return defaults
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Manager")
        End Get
    End Property
    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            ' No second grouping field is offered for graphs; only the category field above is
            ' set.
            Return Nothing
        End Get
    End Property

    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        ' The outer ACTComponent element carries the component type. The query itself travels only
        ' as the string in the inner element's Data attribute, so Deserialize must rebuild
        ' Criteria from that string.
        xw.WriteStartElement("ACTComponent")
        xw.WriteAttributeString("Type", Globals.ComponentTypes.Opportunity)

        xw.WriteStartElement("OpportunityQuery")
        ' The whole query XML is stored as one attribute value. XmlWriter escapes the markup
        ' characters so the text reads back unchanged.
        xw.WriteAttributeString("Data", XML)
        xw.WriteEndElement()

        xw.WriteEndElement()
    End Sub

    Public Overrides Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        ' Reads forward one node at a time and ignores every element except OpportunityQuery. The
        ' loop ends on the first node whose LocalName is OpportunityQuery, so it leaves the reader
        ' positioned there for the caller.
        Do
            reader.Read()
            If reader.NodeType = XmlNodeType.Element Then
                Select Case reader.LocalName
                    Case "ACTComponent"
                        'Do Nothing
                    Case "OpportunityQuery"
                        ' reader.Item reads the Data attribute of the element the reader currently
                        ' sits on.
                        XML = (reader.Item("Data"))
                        ' Criteria are rebuilt straight from the XML without opening a dialog, so
                        ' Components can run the query right after loading.
                        Criteria = Query.LoadFromXML(Globals.ACTApp, XML)
                End Select
            End If
        Loop Until reader.LocalName = "OpportunityQuery"
    End Sub

    Public Overloads Overrides Property Components() As System.Collections.ICollection
        Get
            ' A collection assigned through the setter is returned as it is. In that case no
            ' lookup runs and no retrieve events are raised.
            If _Components IsNot Nothing Then
                Return _Components
            End If

            ' The begin event is raised before any work. Every Return below is reached only after
            ' onRetrieveDataComplete has been raised, so listeners see the pair on each of those
            ' paths.
            onRetrieveDataBegin(Me, New EventArgs)
            ' A missing or empty criteria array skips the lookup entirely. Control falls through
            ' to the final complete event and a Nothing result.
            If Criteria IsNot Nothing AndAlso Criteria.Length > 0 Then
                Dim newCriteria As Act.Framework.Lookups.Criteria()
                Try
                    ' The array returned by Query.GetRealDates is what actually runs. If that call
                    ' fails, the user is shown a message, the error is logged, and the property
                    ' returns Nothing instead of throwing.
                    newCriteria = Query.GetRealDates(Criteria)
                Catch ex As Exception
                    MsgBox("Your query is invalid.", MsgBoxStyle.Critical)
                    Logging.WriteToLog("Your query is invalid. " + ex.ToString, Logging.DiagnosticLevel.Error)
                    onRetrieveDataComplete(Me, New EventArgs)
                    Return Nothing
                End Try
                Dim oppList As OpportunityList
                Try
                    'Fix for the left parentheses issue with multiple queries.
                    Dim lp As Byte = newCriteria(0).LeftParentheses
                    Dim rp As Byte = newCriteria(newCriteria.Length - 1).RightParentheses
                    Dim l As Act.Framework.Lookups.OpportunityLookup = Globals.ACTApp.Lookups.LookupOpportunitiesReplace(newCriteria)
                    ' lp and rp were read before LookupOpportunitiesReplace ran. Writing them back
                    ' afterwards leaves the first row's left parentheses and the last row's right
                    ' parentheses as they were before the lookup. Because Criteria is reused on
                    ' the next read, this keeps those values the same from one run to the next.
                    If newCriteria(0).LeftParentheses <> lp Then newCriteria(0).LeftParentheses = lp
                    If newCriteria(newCriteria.Length - 1).RightParentheses <> rp Then newCriteria(newCriteria.Length - 1).RightParentheses = rp

                    ' The returned OpportunityList becomes the collection that the KPI handlers
                    ' enumerate and cast to Opportunity.
                    oppList = l.GetOpportunities(Nothing)
                    onRetrieveDataComplete(Me, New EventArgs)
                Catch CriteriaValEx As CriteriaValidationException
                    ErrorController.HandleError(CriteriaValEx, "Your query is invalid.", False)
                    Logging.WriteToLog("Your query is invalid. " + CriteriaValEx.ToString, Logging.DiagnosticLevel.Error)
                    onRetrieveDataComplete(Me, New EventArgs)
                    Return Nothing
                End Try
                Return oppList
            End If

            onRetrieveDataComplete(Me, New EventArgs)
            Return Nothing
        End Get
        Set(ByVal value As System.Collections.ICollection)
            ' Assigning a collection makes the getter return it from then on. Assigning Nothing
            ' makes the next read run the query again.
            _Components = value
        End Set
    End Property

    Public Overrides Sub DoubleClickAction(ByVal Component As Object)
        'We can use this to show the opportunity in detail view
        If Globals.ACTUI IsNot Nothing Then
            ' The clicked item must be an Opportunity for the DirectCast to succeed. Without a UI
            ' object, a double-click does nothing.
            Globals.ACTUI.UIOpportunityManager.ShowOpportunity(DirectCast(Component, Act.Framework.Opportunities.Opportunity))
        End If
    End Sub

    ''' <summary>
    ''' Five actions are added on every read. The contact-related actions need the ACT UI object, so
    ''' they are added only when it exists. In that case SampleData.Count is read, so SampleData
    ''' must then be a collection rather than Nothing.
    ''' </summary>
    Default Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim rcas As New List(Of RightClickAction)

            rcas.Add(New RightClickAction("Update Record Manager", AddressOf UpdateRecordManager))
            rcas.Add(New RightClickAction("Update Stage", AddressOf UpdateStage))
            rcas.Add(New RightClickAction("Update Status", AddressOf UpdateStatus))
            rcas.Add(New RightClickAction("Delete Opportunity", AddressOf DeleteOpportunity))
            rcas.Add(New RightClickAction("Update Fields", AddressOf UpdateFields))

            If Globals.ACTUI IsNot Nothing Then
                ' Create Follow Up is offered only when exactly one item is in the sample,
                ' matching the single-opportunity check inside CreateFollowUp.
                If SampleData.Count = 1 Then
                    rcas.Add(New RightClickAction("Create Follow Up", AddressOf CreateFollowUp))
                End If
                rcas.Add(New RightClickAction("Go To Contact", AddressOf GoToContact))
            End If

            Return rcas
        End Get
    End Property

    Private Sub UpdateFields(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        ' Each selected list item's Tag holds the underlying record, and untagged items are
        ' skipped. The dialog then opens modally with no preset field, so the user picks which
        ' field to change.
        Dim arr As New ArrayList
        For Each lvi As ListViewItem In e.SelectedObjects
            If lvi.Tag IsNot Nothing Then _
            arr.Add(lvi.Tag)
        Next
        Dim uf As New UpdateFields
        uf.Objects = arr
        uf.ShowDialog()
    End Sub

    Private Sub UpdateRecordManager(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim arr As New ArrayList
        For Each lvi As ListViewItem In e.SelectedObjects
            If lvi.Tag IsNot Nothing Then _
            arr.Add(lvi.Tag)
        Next
        Dim uf As New UpdateFields
        uf.Objects = arr
        ' Presetting "Manager" opens the dialog on that field. UpdateStage and UpdateStatus follow
        ' the same pattern with their own field names, but collect the records through
        ' GetSelectedComponents.
        uf.DefaultFieldName = "Manager"
        uf.ShowDialog()
    End Sub

    Private Sub UpdateStage(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim arr As ArrayList = GetSelectedComponents(e.SelectedObjects)
        Dim uf As New UpdateFields
        uf.Objects = arr
        uf.DefaultFieldName = "Stage"
        uf.ShowDialog()
    End Sub

    Private Sub UpdateStatus(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim arr As ArrayList = GetSelectedComponents(e.SelectedObjects)
        Dim uf As New UpdateFields
        uf.Objects = arr
        uf.DefaultFieldName = "Status"
        uf.ShowDialog()
    End Sub

    Private Sub CreateFollowUp(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        Dim arr As ArrayList = GetSelectedComponents(e.SelectedObjects)
        ' Acts only when exactly one tagged item is selected. With none or several, nothing is
        ' scheduled.
        If arr.Count = 1 Then
            Dim armcid As New ArrayList
            ' The IDs of the contacts linked to the opportunity are collected and reloaded as a
            ' ContactList, because ScheduleNewActivity takes a ContactList.
            For Each contact As Act.Framework.Contacts.Contact In (CType(arr(0), Act.Framework.Opportunities.Opportunity)).Contacts
                armcid.Add(contact.ID)
            Next
            Dim cl As Act.Framework.Contacts.ContactList = _
                Globals.ACTApp.Contacts.GetContactsByID(Nothing, CType(armcid.ToArray(GetType(Guid)), Guid()))
            ' The activity type is obtained from a StandardActivityType value, and both the start
            ' and end are the current time. The user then adjusts them in ACT's own scheduling UI.
            Globals.ACTUI.UIActivityManager.ScheduleNewActivity( _
            Globals.ACTApp.Activities.GetActivityType(CType(0, Act.Framework.Activities.StandardActivityType)), Now, Now, cl)
        End If
    End Sub

    ''' <summary>
    ''' Returns the Tag of each selected item in selection order and skips items without a Tag. An
    ''' empty selection gives an empty list. Every element must be a ListViewItem, or the For Each
    ''' conversion throws.
    ''' </summary>
    Protected Overrides Function GetSelectedComponents(ByVal SelectedObjects As System.Collections.ICollection) As ArrayList
        Dim arr As New ArrayList
        For Each lvi As ListViewItem In SelectedObjects
            If lvi.Tag IsNot Nothing Then _
            arr.Add(lvi.Tag)
        Next
        Return arr
    End Function

    Private Sub DeleteOpportunity(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            ' One confirmation covers the whole selection. Each deletion runs in its own Try, so a
            ' failure is reported for that opportunity and the loop continues with the rest.
            If MsgBox("Warning: This will delete all selected opportunities.  Are you sure that you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each lvi As ListViewItem In e.SelectedObjects
                    If lvi.Tag IsNot Nothing Then
                        Try
                            Globals.ACTApp.Opportunities.DeleteOpportunity(DirectCast(lvi.Tag, Act.Framework.Opportunities.Opportunity))
                        Catch ex As Exception
                            ErrorController.HandleError(ex, "Could not Delete Opportunity")
                        End Try
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub GoToContact(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            Dim arr As New ArrayList
            For Each lvi As ListViewItem In e.SelectedObjects
                If lvi.Tag IsNot Nothing Then
                    ' Contact IDs from every selected opportunity go into one list. A contact
                    ' linked to two selected opportunities is therefore added twice.
                    For Each co As Act.Framework.Contacts.Contact In DirectCast(lvi.Tag, Act.Framework.Opportunities.Opportunity).Contacts
                        arr.Add(co.ID)
                    Next
                End If
            Next
            ' The collected contacts become ACT's current contact list, and the view is then
            ' chosen from the number of IDs.
            Globals.ACTUI.ApplicationState.SetCurrentContactList(Globals.ACTApp.Contacts.GetContactsByID(Nothing, DirectCast(arr.ToArray(GetType(Guid)), Guid())), Nothing)
            ' More than one ID opens the list view. One ID, or none at all (for example when the
            ' opportunities have no contacts), opens the detail view.
            If arr.Count > 1 Then
                Globals.ACTUI.UIContactManager.ShowListView()
            Else
                Globals.ACTUI.UIContactManager.ShowDetailView()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Return a list of all KPIs for this Panel
    ''' </summary>
    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            ' The handlers decide what to compute from words in the KPI name: "Won", "Lost",
            ' "Open" and "Weighted". Renaming a KPI here therefore changes its result. The amount
            ' KPIs and Average Sale pass True as the extra constructor argument, and Winning Ratio
            ' passes False.
            Dim list As New List(Of KPI)

            ' The four count KPIs share one handler. "# of Opps" contains none of Won, Lost or
            ' Open, so it counts opportunities of every status.
            list.Add(New KPI("# of Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))
            list.Add(New KPI("# Open Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))
            list.Add(New KPI("# Won Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))
            list.Add(New KPI("# Lost Opps", New KPI.KPIEventHandler(AddressOf KPINumOpportunities)))

            list.Add(New KPI("$ Open Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            list.Add(New KPI("$ Won Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            list.Add(New KPI("$ Lost Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))

            ' Each weighted name contains both "Weighted" and a status word, so the amount handler
            ' applies the status filter and the weighting together.
            list.Add(New KPI("$ Weighted Open Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            list.Add(New KPI("$ Weighted Won Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))
            list.Add(New KPI("$ Weighted Lost Opps", True, New KPI.KPIEventHandler(AddressOf KPIAmtOpportunities)))

            list.Add(New KPI("Average Sale", True, New KPI.KPIEventHandler(AddressOf KPIAvgSale)))
            list.Add(New KPI("Winning Ratio", False, New KPI.KPIEventHandler(AddressOf KPIWinningRatio)))

            Return list
        End Get
    End Property

    Private Function KPINumOpportunities(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim returnGroups As System.Collections.Generic.Dictionary(Of String, Double) = New System.Collections.Generic.Dictionary(Of String, Double)
        Dim initGroups As Boolean = True
        ' users is keyed by each user's DisplayName, while returnGroups is keyed by the
        ' opportunity's ManagerName.
        Dim users As New System.Collections.Generic.Dictionary(Of String, Act.Framework.Users.User)

        If Me.Components Is Nothing Then Return New KPI.KPIReturnSet(returnGroups)
        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components
            Dim managerName As String = o.ManagerName

            ' The manager's key is added with a zero count before the user lookup runs. If GetUser
            ' fails, or users already holds that display name, the exception is only logged. That
            ' manager keeps a zero entry in the result but gets no users entry.
            If returnGroups.ContainsKey(managerName) = False Then
                Try
                    returnGroups.Add(managerName, 0)
                    users.Add(Globals.ACTApp.Users.GetUser(managerName).DisplayName, Globals.ACTApp.Users.GetUser(managerName))
                Catch ex As Exception
                    Logging.WriteToLog("Could not find user " + managerName, Logging.DiagnosticLevel.Warning)
                End Try


            End If 'contains key
        Next '.Components


        Dim AddAll As Boolean = False
        Dim AddWon As Boolean = False
        Dim AddLost As Boolean = False
        Dim AddOpen As Boolean = False

        ' Tests run in the order Won, Lost, Open, and the first match wins. For example, "# Won
        ' Opps" sets only AddWon, while "# of Opps" falls through to AddAll.
        If e.KPIName.Contains("Won") Then
            AddWon = True
        ElseIf e.KPIName.Contains("Lost") Then
            AddLost = True
        ElseIf e.KPIName.Contains("Open") Then
            AddOpen = True
        Else
            AddAll = True
        End If

        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components
            Dim addItem As Boolean = False
            ' Worked example: under "# Open Opps", one manager's opportunities with statuses Open,
            ' Won and Open pass the filter twice, so that manager ends with a count of 2.
            If AddAll OrElse (AddWon AndAlso o.Status = Act.Framework.Opportunities.OpportunityStatus.Won) _
            OrElse (AddLost AndAlso o.Status = Act.Framework.Opportunities.OpportunityStatus.Lost) _
            OrElse (AddOpen AndAlso o.Status = Act.Framework.Opportunities.OpportunityStatus.Open) Then
                addItem = True
            End If

            If addItem Then
                Dim managerName As String = o.ManagerName

                ' An opportunity is counted only when its ManagerName is also a key of users,
                ' which holds display names.
                If users.ContainsKey(managerName) Then
                    If returnGroups.ContainsKey(managerName) = False Then
                        returnGroups.Add(managerName, 1)
                    Else
                        returnGroups(managerName) += 1
                    End If
                End If

            End If

        Next

        Return New KPI.KPIReturnSet(returnGroups)
    End Function
    ''' <summary>
    ''' Gives won / (won + lost) * 100 per manager. Open opportunities are left out. For
    ''' example, 3 won, 1 lost and 2 open give 3 / 4 * 100 = 75.
    ''' </summary>
    Private Function KPIWinningRatio(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        Dim returnGroups As System.Collections.Generic.Dictionary(Of String, Double) = New System.Collections.Generic.Dictionary(Of String, Double)
        Dim Won As System.Collections.Generic.Dictionary(Of String, Double) = New System.Collections.Generic.Dictionary(Of String, Double)
        Dim Lost As System.Collections.Generic.Dictionary(Of String, Double) = New System.Collections.Generic.Dictionary(Of String, Double)
        ' Won, Lost, returnGroups and users all receive the same display-name keys together in the
        ' first pass.
        Dim users As New System.Collections.Generic.Dictionary(Of String, Act.Framework.Users.User)

        If Me.Components Is Nothing Then Return New KPI.KPIReturnSet(returnGroups)
        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components
            Dim managerName As String = o.ManagerName

            ' The check uses ManagerName, but the entries are added under the user's DisplayName.
            ' The second test on DisplayName prevents a duplicate Add when several manager names
            ' resolve to the same display name. Managers that GetUser does not resolve get no
            ' entry at all.
            If Won.ContainsKey(managerName) = False Then
                Dim user As Act.Framework.Users.User = Globals.ACTApp.Users.GetUser(managerName)
                If user IsNot Nothing AndAlso Won.ContainsKey(user.DisplayName) = False Then
                    Won.Add(user.DisplayName, 0)
                    Lost.Add(user.DisplayName, 0)
                    returnGroups.Add(user.DisplayName, 0)
                    users.Add(user.DisplayName, user)
                End If
            End If 'contains key
        Next '.Components

        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components
            Dim managerName As String = o.ManagerName
            ' Only opportunities whose ManagerName is a users key are tallied, and opportunities
            ' in any status other than Won or Lost are counted in neither dictionary.
            If users.ContainsKey(managerName) Then
                If o.Status = Act.Framework.Opportunities.OpportunityStatus.Won Then
                    If Won.ContainsKey(managerName) = False Then
                        Won.Add(managerName, 1)
                    Else
                        Won(managerName) += 1
                    End If
                ElseIf o.Status = Act.Framework.Opportunities.OpportunityStatus.Lost Then
                    If Lost.ContainsKey(managerName) = False Then
                        Lost.Add(managerName, 1)
                    Else
                        Lost(managerName) += 1
                    End If
                End If
            End If

        Next


        For Each key As String In Won.Keys
            ' Won and Lost always hold the same keys, so Lost(key) exists for each key read
            ' here. A manager with only open opportunities keeps a ratio of 0.
            If Won(key) + Lost(key) > 0 Then returnGroups(key) = (Won(key) / (Won(key) + Lost(key))) * 100
        Next

        Return New KPI.KPIReturnSet(returnGroups)
    End Function
    Private Function KPIAmtOpportunities(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        ' Sums either Amount or WeightedTotal per manager over the opportunities that pass the
        ' status filter taken from the KPI name.
        Dim returnGroups As System.Collections.Generic.Dictionary(Of String, Double) = New System.Collections.Generic.Dictionary(Of String, Double)
        Dim initGroups As Boolean = True
        Dim users As New System.Collections.Generic.Dictionary(Of String, Act.Framework.Users.User)


        If Me.Components Is Nothing Then Return New KPI.KPIReturnSet(returnGroups)
        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components
            Dim managerName As String = o.ManagerName

            If returnGroups.ContainsKey(managerName) = False Then
                Dim user As Act.Framework.Users.User = Globals.ACTApp.Users.GetUser(managerName)
                ' A manager that GetUser cannot resolve is left out of the result entirely. This
                ' differs from the count handler, which keeps such a manager with a zero count.
                If (Not user Is Nothing) AndAlso (Not o Is Nothing) Then
                    returnGroups.Add(managerName, 0)
                    users.Add(user.DisplayName, user)
                End If
            End If 'contains key
        Next '.Components

        Dim AddAll As Boolean = False
        Dim AddWon As Boolean = False
        Dim AddLost As Boolean = False
        Dim AddOpen As Boolean = False
        Dim AddWeightedTotal As Boolean

        If e.KPIName.Contains("Won") Then
            AddWon = True
        ElseIf e.KPIName.Contains("Lost") Then
            AddLost = True
        ElseIf e.KPIName.Contains("Open") Then
            AddOpen = True
        Else
            AddAll = True
        End If

        ' The weighting choice is independent of the status choice. For example, "$ Weighted Won
        ' Opps" sets both AddWon and AddWeightedTotal.
        If e.KPIName.Contains("Weighted") Then
            AddWeightedTotal = True
        Else
            AddWeightedTotal = False
        End If

        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components

            Dim addItem As Boolean = False
            If AddAll OrElse (AddWon AndAlso o.Status = Act.Framework.Opportunities.OpportunityStatus.Won) _
            OrElse (AddLost AndAlso o.Status = Act.Framework.Opportunities.OpportunityStatus.Lost) _
            OrElse (AddOpen AndAlso o.Status = Act.Framework.Opportunities.OpportunityStatus.Open) Then
                addItem = True
            End If

            If addItem Then
                Dim managerName As String = o.ManagerName
                ' Amounts are Decimal and are converted to Double for the result dictionary.
                ' Worked example: under "$ Won Opps", won amounts of 1000 and 2500 for one manager
                ' total 3500. Under the weighted name, WeightedTotal is summed instead.
                Dim amt As Decimal = o.Amount
                ' As in the count handler, an amount is added only when the opportunity's
                ' ManagerName is also a key of users.
                If users.ContainsKey(managerName) Then
                    If returnGroups.ContainsKey(managerName) = False Then
                        If AddWeightedTotal Then
                            returnGroups.Add(managerName, Convert.ToDouble(o.WeightedTotal))
                        Else
                            returnGroups.Add(managerName, Convert.ToDouble(amt))

                        End If
                    Else
                        If AddWeightedTotal Then
                            returnGroups(managerName) += Convert.ToDouble(o.WeightedTotal)
                        Else
                            returnGroups(managerName) += Convert.ToDouble(amt)
                        End If
                    End If
                End If

            End If


        Next

        Return New KPI.KPIReturnSet(returnGroups)
    End Function

    Private Function KPIAvgSale(ByVal sender As Object, ByVal e As KPI.KPIEventHandlerEventArgs) As KPI.KPIReturnSet
        ' groups is keyed by ManagerName and gets a zero for every manager seen. wonGroups and
        ' users are keyed by DisplayName, and only for managers that GetUser resolves.
        Dim groups As System.Collections.Generic.Dictionary(Of String, Double) = New System.Collections.Generic.Dictionary(Of String, Double)
        Dim wonGroups As System.Collections.Generic.Dictionary(Of String, System.Collections.ArrayList) = New System.Collections.Generic.Dictionary(Of String, System.Collections.ArrayList)
        Dim users As New System.Collections.Generic.Dictionary(Of String, Act.Framework.Users.User)
        If Me.Components Is Nothing Then Return New KPI.KPIReturnSet(groups)
        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components
            Dim managerName As String = o.ManagerName

            If groups.ContainsKey(managerName) = False Then
                Dim user As Act.Framework.Users.User = Globals.ACTApp.Users.GetUser(managerName)
                groups.Add(managerName, 0)
                If user IsNot Nothing Then
                    wonGroups.Add(user.DisplayName, New System.Collections.ArrayList)
                    users.Add(user.DisplayName, user)
                End If
            End If 'contains key
        Next '.Components

        For Each o As Act.Framework.Opportunities.Opportunity In Me.Components
            ' Only opportunities with Won status enter the average, and only when their
            ' ManagerName is a users key.
            If o.Status = Act.Framework.Opportunities.OpportunityStatus.Won Then
                Dim managerName As String = o.ManagerName
                If users.ContainsKey(managerName) Then
                    If wonGroups.ContainsKey(managerName) = False Then
                        Dim arr As New ArrayList
                        arr.Add(o)
                        wonGroups.Add(managerName, arr)
                    Else
                        wonGroups(managerName).Add(o)
                    End If
                End If
            End If
        Next
        'for each manager in wonGroups, calculate if we need an average sale.
        For Each s As String In wonGroups.Keys
            ' Each wonGroups key is given an entry in groups before it is assigned, so the
            ' assignment below never targets a missing key.
            If Not groups.ContainsKey(s) Then
                groups.Add(s, 0)
            End If
            ' A manager with no won opportunities gets 0 instead of dividing by zero. Worked
            ' example: won amounts of 1000, 2000 and 6000 total 9000, and 9000 / 3 = 3000.
            If wonGroups(s).Count > 0 Then
                groups(s) = GetOpportunitiesTotal(wonGroups(s)) / wonGroups(s).Count
            Else
                groups(s) = 0
            End If
        Next

        Return New KPI.KPIReturnSet(groups)
    End Function

    ''' <summary>
    ''' Adds up the Decimal Amount of each item into a Double. Every element must be an Opportunity,
    ''' and an empty collection gives 0. The function is Shared, so KPIAvgSale and other code can
    ''' call it without an instance.
    ''' </summary>
    Public Shared Function GetOpportunitiesTotal(ByVal Components As System.Collections.ICollection) As Double
        Dim total As Double = 0

        For Each o As Act.Framework.Opportunities.Opportunity In Components
            total += o.Amount
        Next

        Return total
    End Function


    Public Overrides ReadOnly Property IsDepricated() As Boolean
        Get
            ' The component always reports itself as not deprecated.
            Return False
        End Get
    End Property
End Class
