' Builds a list of lookup criteria in a dialog. The user picks an entity, a field, an operator
' suited to that field's data type and a value, and each Add turns those choices into a Criteria
' appended to the shared _Lookup list. Selection changes cascade from components to fields to
' operators to values, so each reload depends on the one before it. Every read of Lookup rewrites
' the And/Or links, and lstSelected is rebuilt from that list after each edit, so row indexes
' equal list indexes. The criteria can be saved to and loaded from XML text, validated before OK
' closes the dialog, and run against contacts, companies, groups or opportunities to preview up to
' 100 matches.
Imports Act
Imports Act.Framework
Imports Act.Framework.MetaData
Imports System.IO
Imports Act.Framework.PickLists
Imports Act.Framework.Opportunities
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.ComponentModel
Imports Act.Framework.Groups
Imports Act.Framework.Lookups


Public Class QueryDialog
    Inherits WelvoVia.BaseDialog
    ''' <summary>
    ''' The numeric order of these members matters. LoadComponents uses the startup value as an
    ''' index into the entity array, and btnPreview_Click switches on LookupComponent to pick the
    ''' preview routine.
    ''' </summary>
    Enum LookupComponents
        Contact
        Opportunity
        Company
        Group
    End Enum
    ''' <summary>
    ''' The framework instance used by most lookups in this dialog. LoadComponents and LoadFromXML
    ''' use Globals.ACTApp instead in some branches.
    ''' </summary>
    Private ACTApp As Framework.ActFramework
    ''' <summary>
    ''' Decides which entities LoadComponents offers. The first two constructors never set it, so it
    ''' keeps the enum's zero value, Contact.
    ''' </summary>
    Private _StartupComponent As LookupComponents

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Keeps StartupComponent at Contact, so LoadComponents takes its branch that lists every
    ''' entity.
    ''' </summary>
    Public Sub New(ByVal ACTApp As Framework.ActFramework)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.ACTApp = ACTApp

    End Sub

    ''' <summary>
    ''' Company or Group as the startup component limits the component combo to that single entity.
    ''' Any other value lists all entities and preselects by index.
    ''' </summary>
    Public Sub New(ByVal ACTApp As Framework.ActFramework, ByVal StartupComponent As LookupComponents)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.ACTApp = ACTApp
        _StartupComponent = StartupComponent

    End Sub


    Private ReadOnly Property StartupComponent() As LookupComponents
        Get
            Return _StartupComponent
        End Get
    End Property
    ''' <summary>
    ''' Chooses which preview routine btnPreview_Click runs. It is set only by callers and is
    ''' independent of the entity chosen in cboComponents.
    ''' </summary>
    Private _LookupComponent As LookupComponents
    Public Property LookupComponent() As LookupComponents
        Get
            Return _LookupComponent
        End Get
        Set(ByVal Value As LookupComponents)
            _LookupComponent = Value
        End Set
    End Property
    ''' <summary>
    ''' Ordered list of Criteria objects that the dialog edits. lstSelected shows one row per entry
    ''' in the same order, and each row's Tag holds the entry itself.
    ''' </summary>
    Private _Lookup As ArrayList
    Public ReadOnly Property Lookup() As ArrayList
        Get
            ' Created on first use and also after LoadFromXML clears it on failure, so readers
            ' never get Nothing.
            If _Lookup Is Nothing Then
                _Lookup = New ArrayList
            End If
            ' Every read normalises the And/Or links first. Callers therefore always see the last
            ' criterion with LogicalOperator None.
            Call UpdateAndOrEnd()
            Return _Lookup
        End Get
    End Property

    ''' <summary>
    ''' Walks the criteria front to back and sets the last one to None. Any earlier criterion with
    ''' None borrows the operator of the one after it, or takes And if that one is None too.
    ''' Example: [A None, B None, C Or] becomes A And (B is None), then B Or (taken from C), then C
    ''' None. The link shown on a row therefore joins it to the next row.
    ''' </summary>
    Private Sub UpdateAndOrEnd()
        If _Lookup.Count > 0 Then
            For X As Integer = 0 To _Lookup.Count - 1
                ' The final criterion has nothing after it, so any operator set on it, even by
                ' mnuChangeAndOr, is cleared here on the next read.
                If X = _Lookup.Count - 1 Then
                    DirectCast(_Lookup.Item(X), Criteria).LogicalOperator = LogicalOperator.None
                Else
                    If DirectCast(_Lookup.Item(X), Criteria).LogicalOperator = LogicalOperator.None Then
                        If DirectCast(_Lookup.Item(X + 1), Criteria).LogicalOperator <> LogicalOperator.None Then
                            DirectCast(_Lookup.Item(X), Criteria).LogicalOperator = DirectCast(_Lookup.Item(X + 1), Criteria).LogicalOperator
                        Else
                            DirectCast(_Lookup.Item(X), Criteria).LogicalOperator = LogicalOperator.And
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub QueryDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Refills the And/Or choices on every load and starts on And. btnAdd_Click compares
        ' against these exact strings.
        Me.cboAndOr.Items.Clear()
        Me.cboAndOr.Items.Add("And")
        Me.cboAndOr.Items.Add("Or")
        Me.cboAndOr.SelectedIndex = 0

        ' Filling cboComponents raises SelectedIndexChanged, which loads fields, operators and
        ' values in turn.
        Call Me.LoadComponents()
    End Sub

    ''' <summary>
    ''' Entity instances added here are what GetComponent later matches by DisplayName when a row is
    ''' selected.
    ''' </summary>
    Private Sub LoadComponents()
        Me.cboComponents.Items.Clear()
        Me.cboComponents.DisplayMember = "DisplayName"
        ' The Company and Group branches fetch their entity through Globals.ACTApp by name. The
        ' other branch uses the ACTApp field passed to the constructor.
        If StartupComponent = LookupComponents.Company Then
            Me.cboComponents.Items.Add(Globals.ACTApp.Lookups.GetEntityByName("COMPANY"))
            Me.cboComponents.SelectedIndex = 0
        ElseIf StartupComponent = LookupComponents.Group Then
            Me.cboComponents.Items.Add(Globals.ACTApp.Lookups.GetEntityByName("GROUP"))
            Me.cboComponents.SelectedIndex = 0
        Else
            Dim Components As Framework.MetaData.Entity() = ACTApp.Lookups.GetEntities()
            Me.cboComponents.Items.AddRange(Components)
            ' Selects by the enum's numeric value (Contact 0, Opportunity 1, Company 2, Group 3)
            ' in the order Lookups hands the entities; the combo itself sorts them by name.
            Me.cboComponents.SelectedItem = Components(StartupComponent)
        End If
    End Sub

    ''' <summary>
    ''' Lists the criteria columns for the chosen entity. Selecting the first column raises
    ''' cboFields.SelectedIndexChanged, so operators and values refresh too.
    ''' </summary>
    Private Sub LoadFields(ByVal Component As Framework.MetaData.Entity)
        Me.cboFields.Items.Clear()
        Me.cboFields.DisplayMember = "DisplayName"
        Dim Fields As CriteriaColumn() = Nothing

        ' A Nothing result leaves the field combo empty, and then no selection change follows, so
        ' operators and values keep their earlier contents.
        Fields = Me.ACTApp.Lookups.GetColumnsByEntity(Component)
        If Not Fields Is Nothing Then
            Me.cboFields.Items.AddRange(Fields)
        End If
        If Me.cboFields.Items.Count > 0 Then
            Me.cboFields.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Asks for the operators valid for the selected column's data-type domain. Different field
    ''' types therefore offer different operator lists. It assumes cboFields has a selection.
    ''' </summary>
    Private Sub LoadOperators()
        Me.cboOperators.Items.Clear()
        Me.cboOperators.DisplayMember = "Name"
        Dim Operators As Framework.Lookups.Operator() = Me.ACTApp.Lookups.GetOperators(DirectCast(Me.cboFields.SelectedItem, CriteriaColumn).Column.DataType.DomainEnum)
        Me.cboOperators.Items.AddRange(Operators)
        If Me.cboOperators.Items.Count > 0 Then
            ' Selecting the first operator raises cboOperators.SelectedIndexChanged, which runs
            ' LoadValues.
            Me.cboOperators.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Fills the value choices in order of preference. It first tries the library's predefined
    ''' values for the column's domain and operator. If there are none, it uses the column's pick
    ''' list, and for Opportunity Stage or Process columns the stages or processes from
    ''' StageManager. Otherwise the combo is left empty for free typing.
    ''' </summary>
    Private Sub LoadValues()
        Me.cboValues.Items.Clear()
        ' Clearing the text as well stops a value typed for the previous field or operator from
        ' being added with the new one.
        Me.cboValues.Text = ""
        Dim Column As CriteriaColumn = DirectCast(Me.cboFields.SelectedItem, CriteriaColumn)
        Dim Values() As Value = Me.ACTApp.Lookups.GetValues(DirectCast(Me.cboFields.SelectedItem, CriteriaColumn).Column.DataType.DomainEnum, DirectCast(Me.cboOperators.SelectedItem, Framework.Lookups.Operator).OperatorEnum)
        If Values.Length <> 0 Then
            For Each V As Value In Values
                Me.cboValues.Items.Add(V)
            Next
        Else
            If Not Column Is Nothing Then
                If Column.Column.HasPickList Then
                    Dim PickLists As PickListCollection = Me.ACTApp.PickLists.GetPickLists
                    ' The pick list is looked up by name in the full collection. An unknown name
                    ' leaves the combo empty.
                    Dim PickList As PickList = PickLists(Column.Column.PickList.Name)
                    If Not PickList Is Nothing Then
                        For Each P As PickListItem In PickList.Items
                            Me.cboValues.Items.Add(P.Value)
                        Next
                    End If
                Else
                    'Add specific code for special data types
                    Select Case Me.cboComponents.SelectedItem.ToString
                        Case "Opportunity"
                            Select Case Column.DisplayName
                                Case "Stage"
                                    For Each Process As Process In Me.ACTApp.StageManager.Processes
                                        For Each Stage As Stage In Process.Stages
                                            Me.cboValues.Items.Add(Stage)
                                        Next
                                    Next
                                Case "Process"
                                    For Each Process As Process In Me.ACTApp.StageManager.Processes
                                        Me.cboValues.Items.Add(Process)
                                    Next
                            End Select
                    End Select
                End If
            End If
        End If
        ' Preselecting the first value means pressing Add without choosing adds that value.
        If Me.cboValues.Items.Count > 0 Then
            Me.cboValues.SelectedIndex = 0
        End If
    End Sub

    Private Sub cboComponents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboComponents.SelectedIndexChanged
        ' Runs whenever the entity changes, including from code in LoadComponents and
        ' lstSelected_SelectedIndexChanged, and cascades down to values.
        Call Me.LoadFields(Me.cboComponents.SelectedItem)
    End Sub

    Private Sub cboFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFields.SelectedIndexChanged
        Call Me.LoadOperators()
    End Sub

    Private Sub cboOperators_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOperators.SelectedIndexChanged
        Call Me.LoadValues()
    End Sub

    ''' <summary>
    ''' Turns the current field, operator, value and And/Or choice into a new Criteria at the end of
    ''' the list, then normalises the links and redraws. Example: with [A None] in the list and "Or"
    ''' chosen for new B, A becomes Or and B becomes None. The chosen link ends up joining B to the
    ''' criterion before it.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim Value As Object
        If Not Me.cboValues.SelectedItem Is Nothing Then
            ' Only an exact Framework.Lookups.Value stores its ValueEnum. Pick-list strings,
            ' stages, processes and typed text all become the combo's text.
            If Me.cboValues.SelectedItem.GetType Is GetType(Framework.Lookups.Value) Then
                Value = DirectCast(Me.cboValues.SelectedItem, Framework.Lookups.Value).ValueEnum
            Else
                Value = Me.cboValues.Text
            End If
        Else
            Value = Me.cboValues.Text
        End If
        Dim LogicalOperator As LogicalOperator
        If Me.cboAndOr.Text = "And" Then LogicalOperator = Framework.Lookups.LogicalOperator.And
        If Me.cboAndOr.Text = "Or" Then LogicalOperator = Framework.Lookups.LogicalOperator.Or
        Dim Criteria As New Criteria(LogicalOperator, 0, 0, DirectCast(Me.cboFields.SelectedItem, CriteriaColumn), DirectCast(Me.cboOperators.SelectedItem, Framework.Lookups.Operator).OperatorEnum, Value)
        ' Reading Lookup normalises the existing entries before the append. UpdateAndOrEnd then
        ' links the previous last entry to the new one.
        Me.Lookup.Add(Criteria)
        Call Me.UpdateAndOrEnd()
        Call Me.RefreshList()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            ' Removes by row index, which relies on RefreshList keeping rows in list order. The
            ' next read of Lookup in RefreshList re-normalises the links, so a new last entry
            ' drops its operator.
            Me.Lookup.RemoveAt(Me.lstSelected.SelectedIndices(0))
            Call Me.RefreshList()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every row from the list. Columns in order: left parentheses, entity name, field
    ''' name, operator, value, right parentheses, logical operator. lstSelected_SelectedIndexChanged
    ''' reads SubItems 1, 4 and 6 by these positions.
    ''' </summary>
    Private Sub RefreshList()
        Me.lstSelected.Items.Clear()
        For Each Criteria As Criteria In Me.Lookup
            Dim LParens As String = ""
            ' Pads an empty string to the stored count, so a LeftParentheses of 2 shows as "((".
            LParens = LParens.PadLeft(Criteria.LeftParentheses, "("c)
            Dim RParens As String = ""
            RParens = RParens.PadLeft(Criteria.RightParentheses, ")"c)
            Dim item As ListViewItem = Me.lstSelected.Items.Add(LParens)
            item.SubItems.Add(Criteria.Column.Entity.DisplayName)
            item.SubItems.Add(Criteria.Column.DisplayName)
            item.SubItems.Add(Criteria.Operator.ToString)
            item.SubItems.Add(Criteria.Value.ToString)
            item.SubItems.Add(RParens)
            item.SubItems.Add(Criteria.LogicalOperator.ToString)
            ' The row keeps the Criteria object itself, so the menu handlers edit the list entry
            ' in place and move handlers find the row by reference.
            item.Tag = Criteria
        Next
    End Sub

    ''' <summary>
    ''' Converts the list to a typed array and lets the library serialise it into a memory stream.
    ''' It returns the stream's bytes as text.
    ''' </summary>
    Public Function SaveToXML() As String
        ' ArrayList.ToArray with a type throws InvalidCastException if any entry is not a
        ' Criteria.
        Dim Criterias() As Framework.Lookups.Criteria = CType(Me.Lookup.ToArray(GetType(Framework.Lookups.Criteria)), Framework.Lookups.Criteria())

        Dim M As New MemoryStream
        Me.ACTApp.Lookups.SaveLookupCriteria(Criterias, M)
        Dim Buffer() As Byte = M.ToArray
        ' UTF-8 decoding keeps every character; the byte-order mark stays as the first one.
        Dim s As String = System.Text.Encoding.UTF8.GetString(Buffer)
        Return s
    End Function

    ''' <summary>
    ''' Replaces the whole criteria list with what the text describes and redraws it. Text of three
    ''' characters or fewer leaves the current list and display untouched.
    ''' </summary>
    Public Sub LoadFromXML(ByVal XML As String)
        Try
            If XML.Length > 3 Then
                Dim m As New MemoryStream(System.Text.Encoding.ASCII.GetBytes(XML.Substring(3)))
                Me._Lookup = New ArrayList
                Me._Lookup.Clear()
                ' The criteria are parsed from the full XML string by the Query helper with
                ' Globals.ACTApp, and they fully replace the earlier entries.
                Dim Criterias As Act.Framework.Lookups.Criteria() = Act.WelvoVia.QueryFramework.Query.LoadFromXML(Globals.ACTApp, XML)
                Me._Lookup.AddRange(Criterias)
                Me.RefreshList()
            End If
        Catch ex As Exception
            Me._Lookup = Nothing
            Me.RefreshList()
        End Try

    End Sub

    ''' <summary>
    ''' Runs the criteria as an opportunity lookup and shows at most the first 100 matches in
    ''' lstPreview, while the label reports the full count. Example: 250 matches give "Records
    ''' Found: 250" and 100 rows.
    ''' </summary>
    Private Sub PreviewOpportunities()
        Try
            Dim Opportunities As Lookups.OpportunityLookup
            Try
                ' An empty criteria list makes Criterias(0) throw IndexOutOfRangeException. The
                ' inner Catch does not handle it, so the outer Catch swallows it and the preview
                ' is left as it was.
                Dim Criterias() As Criteria = Act.WelvoVia.QueryFramework.Query.GetRealDates(CType(Me.Lookup.ToArray(GetType(Criteria)), Criteria()))
                ' The outer parenthesis counts are saved because the lookup call may change them
                ' on the first and last criteria. Restoring them afterwards keeps the user's
                ' grouping as displayed.
                Dim FirstLeftParens As Byte = Criterias(0).LeftParentheses
                Dim LastRightParens As Byte = Criterias(Criterias.Length - 1).RightParentheses
                Opportunities = Me.ACTApp.Lookups.LookupOpportunitiesReplace(Criterias)
                If Criterias(0).LeftParentheses <> FirstLeftParens Then
                    Criterias(0).LeftParentheses = FirstLeftParens
                End If
                If Criterias(Criterias.Length - 1).RightParentheses <> LastRightParens Then
                    Criterias(Criterias.Length - 1).RightParentheses = LastRightParens
                End If
            Catch ex As Act.Framework.Lookups.CriteriaValidationException
                ' Invalid criteria end the preview silently, and the Finally block still runs.
                ' btnOK_Click is where validation errors are shown to the user.
                Exit Sub
            End Try

            Me.lstPreview.Items.Clear()
            Me.lstPreview.Columns.Clear()
            Me.lstPreview.Columns.Add("Name", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("OpenDate", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("Mgr name", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("Prob", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("Total", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("W Total", 100, HorizontalAlignment.Left)

            ' Descriptors are fetched once by field name and reused for every row below.
            Dim NameDescriptor As DBFieldDescriptor = Me.ACTApp.Opportunities.GetFieldDescriptor("Name")
            Dim OpenDateDescriptor As DBFieldDescriptor = Me.ACTApp.Opportunities.GetFieldDescriptor("OpenDate")
            Dim ManagerDescriptor As DBFieldDescriptor = Me.ACTApp.Opportunities.GetFieldDescriptor("Manager")
            Dim ProbabilityDescriptor As DBFieldDescriptor = Me.ACTApp.Opportunities.GetFieldDescriptor("Probability")
            Dim TotalDescriptor As DBFieldDescriptor = Me.ACTApp.Opportunities.GetFieldDescriptor("ProductTotal")
            Dim WeightedTotalDescriptor As DBFieldDescriptor = Me.ACTApp.Opportunities.GetFieldDescriptor("WeightedTotal")

            Dim Count As Integer = 0
            ' Passing Nothing fetches the whole result set. The Count used by the label is
            ' therefore the total before the 100-row cap.
            Dim OpportunityList As Opportunities.OpportunityList = Opportunities.GetOpportunities(Nothing)
            lblRecordsFound.Text = "Records Found: " & OpportunityList.Count

            Me.lstSelected.BeginUpdate()
            For X As Integer = 0 To OpportunityList.Count - 1
                Dim Opportunity As Opportunities.Opportunity = OpportunityList(X)
                ' The opportunity preview hands descriptor values to the list view without a
                ' Nothing check, unlike the other previews.
                Dim item As ListViewItem = Me.lstPreview.Items.Add(NameDescriptor.GetValue(Opportunity))
                item.SubItems.Add(OpenDateDescriptor.GetValue(Opportunity).ToString)
                item.SubItems.Add(ManagerDescriptor.GetValue(Opportunity))
                item.SubItems.Add(ProbabilityDescriptor.GetValue(Opportunity))
                item.SubItems.Add(TotalDescriptor.GetValue(Opportunity))
                item.SubItems.Add(WeightedTotalDescriptor.GetValue(Opportunity))
                Count += 1
                ' Stops after 100 rows so large result sets do not fill the list view.
                If Count = 100 Then Exit For
            Next
        Catch ex As Exception
        Finally
            Me.lstSelected.EndUpdate()
            ' Redraws lstSelected so any parenthesis changes left on the list entries are shown
            ' again.
            Me.RefreshList()
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the opportunity preview for contacts, showing name, business city and business
    ''' state. The two True arguments go to LookupContactsReplace unchanged.
    ''' </summary>
    Private Sub PreviewContacts()
        Try
            Dim Contacts As Lookups.ContactLookup
            Try
                Dim Criterias() As Criteria = Act.WelvoVia.QueryFramework.Query.GetRealDates(CType(Me.Lookup.ToArray(GetType(Criteria)), Criteria()))
                Dim FirstLeftParens As Byte = Criterias(0).LeftParentheses
                Dim LastRightParens As Byte = Criterias(Criterias.Length - 1).RightParentheses
                Contacts = Me.ACTApp.Lookups.LookupContactsReplace(Criterias, True, True)
                If Criterias(0).LeftParentheses <> FirstLeftParens Then
                    Criterias(0).LeftParentheses = FirstLeftParens
                End If
                If Criterias(Criterias.Length - 1).RightParentheses <> LastRightParens Then
                    Criterias(Criterias.Length - 1).RightParentheses = LastRightParens
                End If
            Catch ex As Act.Framework.Lookups.CriteriaValidationException
                Exit Sub
            End Try

            Me.lstPreview.Items.Clear()
            Me.lstPreview.Columns.Clear()
            Me.lstPreview.Columns.Add("Name", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("City", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("State", 100, HorizontalAlignment.Left)

            ' Contact descriptors are fetched by table-qualified column name through the
            ' MutableEntityManager cast of the contact manager.
            Dim NameDescriptor As DBFieldDescriptor = CType(Me.ACTApp.Contacts, MutableEntities.MutableEntityManager).GetFieldDescriptor("TBL_CONTACT.FULLNAME")
            Dim CityDescriptor As DBFieldDescriptor = CType(Me.ACTApp.Contacts, MutableEntities.MutableEntityManager).GetFieldDescriptor("TBL_CONTACT.BUSINESS_CITY")
            Dim StateDescriptor As DBFieldDescriptor = CType(Me.ACTApp.Contacts, MutableEntities.MutableEntityManager).GetFieldDescriptor("TBL_CONTACT.BUSINESS_STATE")

            Dim Count As Integer = 0
            Dim ContactList As Contacts.ContactList = Contacts.GetContacts(Nothing)
            lblRecordsFound.Text = "Records Found: " & ContactList.Count
            Me.lstSelected.BeginUpdate()
            For X As Integer = 0 To ContactList.Count - 1
                Dim Contact As Contacts.Contact = ContactList(X)
                Dim item As New ListViewItem
                ' A Nothing value becomes an empty cell, so ToString is never called on Nothing
                ' and each row keeps all three columns.
                If Not NameDescriptor.GetValue(Contact) Is Nothing Then
                    item.Text = NameDescriptor.GetValue(Contact).ToString
                Else
                    item.Text = ""
                End If
                If Not CityDescriptor.GetValue(Contact) Is Nothing Then
                    item.SubItems.Add(CityDescriptor.GetValue(Contact).ToString)
                Else
                    item.SubItems.Add("")
                End If
                If Not StateDescriptor.GetValue(Contact) Is Nothing Then
                    item.SubItems.Add(StateDescriptor.GetValue(Contact).ToString)
                Else
                    item.SubItems.Add("")
                End If
                Me.lstPreview.Items.Add(item)
                Count += 1
                If Count = 100 Then Exit For
            Next
        Catch ex As Exception
        Finally
            Me.lstSelected.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Same steps for companies, showing name, category and billing city. Companies have their own
    ''' descriptor method on the company manager.
    ''' </summary>
    Private Sub PreviewCompanies()
        Try
            Dim Companies As Lookups.CompanyLookup
            Try
                Dim Criterias() As Criteria = Act.WelvoVia.QueryFramework.Query.GetRealDates(CType(Me.Lookup.ToArray(GetType(Criteria)), Criteria()))
                Dim FirstLeftParens As Byte = Criterias(0).LeftParentheses
                Dim LastRightParens As Byte = Criterias(Criterias.Length - 1).RightParentheses
                Companies = Me.ACTApp.Lookups.LookupCompaniesReplace(Criterias)
                If Criterias(0).LeftParentheses <> FirstLeftParens Then
                    Criterias(0).LeftParentheses = FirstLeftParens
                End If
                If Criterias(Criterias.Length - 1).RightParentheses <> LastRightParens Then
                    Criterias(Criterias.Length - 1).RightParentheses = LastRightParens
                End If
            Catch ex As Act.Framework.Lookups.CriteriaValidationException
                Exit Sub
            End Try

            Me.lstPreview.Items.Clear()
            Me.lstPreview.Columns.Clear()
            Me.lstPreview.Columns.Add("Name", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("ID/Status", 100, HorizontalAlignment.Left)
            Me.lstPreview.Columns.Add("Billing City", 100, HorizontalAlignment.Left)

            Dim NameDescriptor As DBFieldDescriptor = Me.ACTApp.Companies.GetCompanyFieldDescriptor("TBL_COMPANY.NAME")
            Dim CategoryDescriptor As DBFieldDescriptor = Me.ACTApp.Companies.GetCompanyFieldDescriptor("TBL_COMPANY.CATEGORY")
            Dim CityDescriptor As DBFieldDescriptor = Me.ACTApp.Companies.GetCompanyFieldDescriptor("TBL_COMPANY.BILLING_CITY")

            Dim Count As Integer = 0
            Dim CompanyList As Companies.CompanyList = Companies.GetCompanies(Nothing)
            lblRecordsFound.Text = "Records Found: " & CompanyList.Count
            Me.lstSelected.BeginUpdate()
            For X As Integer = 0 To CompanyList.Count - 1
                Dim Company As Companies.Company = CompanyList(X)
                Dim item As New ListViewItem
                If Not NameDescriptor.GetValue(Company) Is Nothing Then
                    item.Text = NameDescriptor.GetValue(Company).ToString
                Else
                    item.Text = ""
                End If
                If Not CategoryDescriptor.GetValue(Company) Is Nothing Then
                    item.SubItems.Add(CategoryDescriptor.GetValue(Company).ToString)
                Else
                    item.SubItems.Add("")
                End If

                If Not CityDescriptor.GetValue(Company) Is Nothing Then
                    item.SubItems.Add(CityDescriptor.GetValue(Company).ToString)
                Else
                    item.SubItems.Add("")
                End If
                Me.lstPreview.Items.Add(item)
                Count += 1
                If Count = 100 Then Exit For
            Next
        Catch ex As Exception
        Finally
            Me.lstSelected.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Same steps for groups, showing only the group name.
    ''' </summary>
    Private Sub PreviewGroups()
        Try
            Dim Groups As Lookups.GroupLookup
            Try
                Dim Criterias() As Criteria = Act.WelvoVia.QueryFramework.Query.GetRealDates(CType(Me.Lookup.ToArray(GetType(Criteria)), Criteria()))
                Dim FirstLeftParens As Byte = Criterias(0).LeftParentheses
                Dim LastRightParens As Byte = Criterias(Criterias.Length - 1).RightParentheses
                Groups = Me.ACTApp.Lookups.LookupGroupsReplace(Criterias)
                If Criterias(0).LeftParentheses <> FirstLeftParens Then
                    Criterias(0).LeftParentheses = FirstLeftParens
                End If
                If Criterias(Criterias.Length - 1).RightParentheses <> LastRightParens Then
                    Criterias(Criterias.Length - 1).RightParentheses = LastRightParens
                End If
            Catch ex As Act.Framework.Lookups.CriteriaValidationException
                Exit Sub
            End Try

            Me.lstPreview.Items.Clear()
            Me.lstPreview.Columns.Clear()
            Me.lstPreview.Columns.Add("Name", 100, HorizontalAlignment.Left)

            Dim NameDescriptor As DBFieldDescriptor = Me.ACTApp.Groups.GetGroupFieldDescriptor("TBL_GROUP.NAME")

            Dim Count As Integer = 0
            Dim GroupList As GroupList = Groups.GetGroups(Nothing)
            lblRecordsFound.Text = "Records Found: " & GroupList.Count
            Me.lstSelected.BeginUpdate()
            For X As Integer = 0 To GroupList.Count - 1
                Dim Group As Groups.Group = GroupList(X)
                Dim item As New ListViewItem
                If Not NameDescriptor.GetValue(Group) Is Nothing Then
                    item.Text = NameDescriptor.GetValue(Group).ToString
                Else
                    item.Text = ""
                End If
                Me.lstPreview.Items.Add(item)
                Count += 1
                If Count = 100 Then Exit For
            Next
        Catch ex As Exception
        Finally
            Me.lstSelected.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Validates the criteria before closing. On failure it shows the library's message, keeps the
    ''' dialog open and redraws the list, and any exception from the date conversion or validation
    ''' is handled the same way.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim Criterias As Framework.Lookups.Criteria() = Act.WelvoVia.QueryFramework.Query.GetRealDates(CType(Me.Lookup.ToArray(GetType(Framework.Lookups.Criteria)), Framework.Lookups.Criteria()))
            Me.ACTApp.Lookups.ValidateCriteria(Criterias)
        Catch ex As Exception
            Call MsgBox("Your criteria is invalid: " & ex.Message)
            ' Resetting DialogResult to None cancels a close that the button's own DialogResult
            ' would otherwise cause.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Call Me.RefreshList()
            Exit Sub
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the selected row back into the editors. Each combo assignment fires the next reload
    ''' (component to fields, field to operators, operator to values), so the order matters. The
    ''' value text is set after LoadValues has cleared it.
    ''' </summary>
    Private Sub lstSelected_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSelected.SelectedIndexChanged
        If Me.lstSelected.SelectedItems.Count = 1 Then
            Me.cboComponents.SelectedItem = GetComponent(Me.lstSelected.SelectedItems(0).SubItems(1).Text)
            Me.cboFields.SelectedItem = DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria).Column
            ' Operators are matched on OperatorEnum, since LoadOperators has just created a fresh
            ' list of Operator objects.
            Me.cboOperators.SelectedItem = Me.cboOperators.Items.Cast(Of Framework.Lookups.Operator).FirstOrDefault(Function(o) o.OperatorEnum = DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria).Operator)
            Me.cboValues.Text = Me.lstSelected.SelectedItems(0).SubItems(4).Text
            ' The row's operator text is used as the combo item. Only "And" or "Or" match an
            ' existing entry.
            Me.cboAndOr.SelectedItem = Me.lstSelected.SelectedItems(0).SubItems(6).Text
        End If
    End Sub

    ''' <summary>
    ''' Finds the listed entity whose DisplayName equals the row text. It returns Nothing when none
    ''' matches, which clears the component selection.
    ''' </summary>
    Private Function GetComponent(ByVal Text As String) As Framework.MetaData.Entity
        For Each c As Framework.MetaData.Entity In Me.cboComponents.Items
            If c.DisplayName = Text Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Swaps the selected criterion with the one above it, then reselects it by reference so it
    ''' stays highlighted. Reselecting also reloads the editors through
    ''' lstSelected_SelectedIndexChanged. The top row cannot move up.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            Dim iIndex As Integer = Me.lstSelected.SelectedIndices(0)
            If iIndex > 0 Then
                Dim c As Criteria = Me.Lookup.Item(iIndex)
                ' Remove finds the same object that was just read at iIndex, so the insert at the
                ' neighbouring index moves exactly that entry.
                Me.Lookup.Remove(c)
                Me.Lookup.Insert(iIndex - 1, c)
                Me.RefreshList()
                For Each item As ListViewItem In Me.lstSelected.Items
                    If item.Tag Is c Then
                        item.Selected = True
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of move up. The bottom row cannot move down. The And/Or links are re-normalised on
    ''' the next read of Lookup, so the row that becomes last loses its operator.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            Dim iIndex As Integer = Me.lstSelected.SelectedIndices(0)
            If iIndex < Me.lstSelected.Items.Count - 1 Then
                Dim c As Criteria = Me.Lookup.Item(iIndex)
                Me.Lookup.Remove(c)
                Me.Lookup.Insert(iIndex + 1, c)
                Me.RefreshList()
                For Each item As ListViewItem In Me.lstSelected.Items
                    If item.Tag Is c Then
                        item.Selected = True
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Adds one opening parenthesis to the selected criterion with no upper limit. Balance is
    ''' checked only when the criteria are validated.
    ''' </summary>
    Private Sub mnuAddlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddlp.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            With DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria)
                .LeftParentheses += 1
                Call Me.RefreshList()
            End With
        End If
    End Sub

    Private Sub mnuAddrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddrp.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            With DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria)
                .RightParentheses += 1
                Call Me.RefreshList()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Counts are only decremented while above zero, so they never go negative.
    ''' </summary>
    Private Sub mnuRemovelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemovelp.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            If DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria).LeftParentheses > 0 Then
                With DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria)
                    .LeftParentheses -= 1
                End With
            End If
            Call Me.RefreshList()
        End If
    End Sub

    Private Sub mnuRemoverp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoverp.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            If DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria).RightParentheses > 0 Then
                With DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria)
                    .RightParentheses -= 1
                End With
                Call Me.RefreshList()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Chooses the operator from the menu text that mnuSelected_Popup set just before, so that
    ''' handler must run first. On the last row the change is undone by the next normalisation,
    ''' because the last row is always None.
    ''' </summary>
    Private Sub mnuChangeAndOr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeAndOr.Click
        If Me.lstSelected.SelectedItems.Count = 1 Then
            If Me.mnuChangeAndOr.Text = "Change To 'Or'" Then
                DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria).LogicalOperator = LogicalOperator.Or
            Else
                DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria).LogicalOperator = LogicalOperator.And
            End If
            Call Me.RefreshList()
        End If
    End Sub

    ''' <summary>
    ''' Sets the menu caption from the selected criterion. An And link offers Or, and an Or or None
    ''' link offers And.
    ''' </summary>
    Private Sub mnuSelected_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelected.Popup
        If Me.lstSelected.SelectedItems.Count = 1 Then
            If DirectCast(Me.lstSelected.SelectedItems(0).Tag, Criteria).LogicalOperator = LogicalOperator.And Then
                Me.mnuChangeAndOr.Text = "Change To 'Or'"
            Else
                Me.mnuChangeAndOr.Text = "Change To 'And'"
            End If
        End If
    End Sub

    Private Sub cboValues_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboValues.KeyPress
        ' Enter in the value box adds the criterion as if Add were clicked. The null sender and
        ' arguments are unused by that handler.
        If e.KeyChar = ChrW(Keys.Enter) Then
            Call Me.btnAdd_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picks the preview from LookupComponent, which the caller sets, not from the entity in
    ''' cboComponents. A value outside the four members does nothing.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Select Case Me.LookupComponent
            Case LookupComponents.Opportunity
                Call Me.PreviewOpportunities()
            Case LookupComponents.Contact
                Call Me.PreviewContacts()
            Case LookupComponents.Company
                Call Me.PreviewCompanies()
            Case LookupComponents.Group
                Call Me.PreviewGroups()
        End Select
    End Sub
End Class
