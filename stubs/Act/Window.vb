' Stand-in for ACT!'s main window as a person sees it, and for ACT!'s own views in it. The window
' shows the menus of its "Connected Menus" command bar (File holds Exit), the tool bar of the view
' shown, the nav pane (ACT!'s side bar "NavBar", whose buttons open ACT!'s views and the buttons
' plug-ins add, over the explorer bar of groups, where the group of ACT!'s view shown is selected)
' and the view shown: one of ACT!'s own views or a plug-in's (a control or a form). ACT!'s own views
' show records plainly: a list view lists the current list of its record type; a detail view shows
' the current record's fields, those its layout file names (one display name a line) or all of them
' without one, and saves the text fields changed; under a splitter it has the tabs plug-ins add to
' its layout, and the contact detail view tabs of the contact's activities, history and notes. The
' activity dialog edits an activity's regarding text, start and end.
Imports System.ComponentModel
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.UI.Core
Imports Act.UI.LayoutDesigner
Imports DevComponents.DotNetBar

Namespace Act.UI

    Partial Public Class ActApplication
        Private ReadOnly ViewHost As New Panel With {.Dock = DockStyle.Fill}
        Private ReadOnly MenuBar As New MenuStrip With {.Dock = DockStyle.Top}
        Private ReadOnly ViewToolbar As New ToolStrip With {.Dock = DockStyle.Top}
        Private ReadOnly StatusBar As New StatusStrip

        ''' <summary>
        ''' Lays the window out. Plug-ins redraw the tool bars of the window's eighth control, so the
        ''' dock of the menus and tool bar comes eighth, after the view, the nav pane, the status bar
        ''' and the docks of the other edges (empty here).
        ''' </summary>
        Private Sub BuildWindow()
            UILayoutDesignerManager.App = Me
            Size = New Size(1100, 750)
            Dim SideBar As New SideBar With {.Name = "NavBar", .Dock = DockStyle.Fill, .WrapContents = False}
            For Each View As String() In {New String() {"Contacts", "Act.UI.IContactDetailView"}, New String() {"Contact List", "Act.UI.IContactListView"},
                                          New String() {"Companies", "Act.UI.ICompanyListView"}, New String() {"Groups", "Act.UI.IGroupListView"},
                                          New String() {"Opportunities", "Act.UI.IOpportunityListView"}}
                Dim Button As New ButtonItem With {.Name = "btn" & View(0).Replace(" ", ""), .Text = View(0)}
                Dim ViewName As String = View(1)
                AddHandler Button.Click, Sub() ShowView(ViewName)
                SideBar.ExpandedPanel.SubItems.Add(Button)
            Next
            AddHandler SideBar.HandleCreated, Sub() SideBar.Invalidate()
            Dim NavPane As New Panel With {.Dock = DockStyle.Left, .Width = 170}
            NavBar.Dock = DockStyle.Bottom
            NavBar.Height = 250
            NavPane.Controls.AddRange(New Control() {SideBar, NavBar})
            Dim TopDock As New Panel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
            TopDock.Controls.AddRange(New Control() {ViewToolbar, MenuBar})
            Controls.AddRange(New Control() {ViewHost, New Splitter With {.Dock = DockStyle.Left}, NavPane, StatusBar, New Panel With {.Dock = DockStyle.Left, .Width = 0},
                                             New Panel With {.Dock = DockStyle.Right, .Width = 0}, New Panel With {.Dock = DockStyle.Bottom, .Height = 0}, TopDock})
            Dim ExitItem As New CommandBarButton("Exit", "Exit", Nothing, "act-ui://com.act/application/menu/File/Exit", Nothing, Nothing)
            Explorer.CommandBarCollection("Connected Menus").ControlCollection("act-ui://com.act/application/menu/File").AddSubItem(ExitItem)
            RegisterCommand(ExitItem.Command, Sub() Close(), 0)
            For Each Menu As CommandBarControl In Explorer.CommandBarCollection("Connected Menus").ControlCollection
                Dim Item As New ToolStripMenuItem(Menu.Text)
                Dim Source As CommandBarControl = Menu
                AddHandler Item.DropDownOpening, Sub() FillMenu(Item, Source)
                FillMenu(Item, Source)
                MenuBar.Items.Add(Item)
            Next
        End Sub

        ''' <summary>The items of a menu as its command bar control holds them when it opens.</summary>
        Private Sub FillMenu(ByVal Item As ToolStripMenuItem, ByVal Source As CommandBarControl)
            Item.DropDownItems.Clear()
            For Each c As CommandBarControl In Source.SubItems
                If c.HasSeparator Then Item.DropDownItems.Add(New ToolStripSeparator)
                Dim SubItem As New ToolStripMenuItem(c.Text) With {.Enabled = c.Enabled}
                Dim Command As String = c.Command
                If c.SubItems.Length > 0 Then FillMenu(SubItem, c) Else AddHandler SubItem.Click, Sub() ExecuteCommand(Command)
                Item.DropDownItems.Add(SubItem)
            Next
            If Item.DropDownItems.Count = 0 Then Item.DropDownItems.Add(New ToolStripMenuItem("(empty)") With {.Enabled = False})
        End Sub

        ''' <summary>ACT!'s own view of this name (Act.UI.IContactDetailView...), made when first shown.</summary>
        Private Function GetView(ByVal ViewName As String) As Control
            Dim View As RecordView = ViewHost.Controls.OfType(Of RecordView).FirstOrDefault(Function(v) v.ViewName = ViewName)
            If View Is Nothing Then View = If(ViewName = "Act.UI.IContactDetailView", New ContactDetailView(Me), New RecordView(Me, ViewName))
            View.FollowsApplication = True
            Return View
        End Function

        ''' <summary>
        ''' Shows the view in the window (unless the view shown refuses to go), raises the view events
        ''' and shows the view's tool bar.
        ''' </summary>
        Private Sub Display(ByVal View As Control, ByVal ViewName As String)
            If _CurrentView IsNot Nothing AndAlso _CurrentView IsNot View Then
                Dim ce As New CancelEventArgs
                _CurrentView.OnViewDeactivate(ce)
                If ce.Cancel Then Return
                RaiseEvent ViewUnloaded(Me, New ViewEventArgs(_CurrentViewName))
            End If
            If TypeOf View Is Form Then
                CType(View, Form).TopLevel = False
                CType(View, Form).FormBorderStyle = FormBorderStyle.None
            End If
            View.Dock = DockStyle.Fill
            If View.Parent IsNot ViewHost Then ViewHost.Controls.Add(View)
            For Each c As Control In ViewHost.Controls
                c.Visible = c Is View
            Next
            _CurrentView = TryCast(View, IView)
            _CurrentViewName = ViewName
            If TypeOf View Is RecordView Then NavBar.Groups(CType(View, RecordView).NavGroup).Selected = True
            If _CurrentView IsNot Nothing Then _CurrentView.OnViewActivate()
            RaiseEvent ViewLoaded(Me, New ViewEventArgs(ViewName))
            RaiseEvent CurrentViewChanged(Me, EventArgs.Empty)
            ViewToolbar.Items.Clear()
            If _CurrentView Is Nothing Then Return
            For Each c As CommandBarControl In _CurrentView.GetCommandBarCollection()(0).ControlCollection
                Dim Command As String = c.Command
                ViewToolbar.Items.Add(New ToolStripButton(c.Text, c.SmallImage, Sub() ExecuteCommand(Command)))
            Next
            StatusBar.Items.Clear()
            StatusBar.Items.Add(_CurrentView.InterfaceDisplayName & " - " & ActFramework.CurrentUser.DisplayName & " - " & ActFramework.CurrentDatabase)
        End Sub
    End Class

    ''' <summary>
    ''' One of ACT!'s own views, by its interface name (Act.UI.IContactListView,
    ''' Act.UI.ICompanyDetailView...). A list view lists the current list of its record type: the
    ''' row chosen is the current record, a double-click opens the detail view. A detail view shows
    ''' its record's fields (PanelDetail) that its layout names; text fields can be edited.
    ''' </summary>
    Friend Class RecordView
        Inherits UserControl
        Implements IView

        Friend ReadOnly App As ActApplication
        Friend ReadOnly ViewName As String
        Private ReadOnly Kind As String
        Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .MultiSelect = False,
                                                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Protected ReadOnly PanelDetail As New Panel With {.Name = "PanelDetail", .Dock = DockStyle.Fill, .AutoScroll = True}
        ''' <summary>A detail view's tabs under its fields: ACT!'s own and those plug-ins add to the layout.</summary>
        Protected ReadOnly Tabs As New TabControl With {.Name = "Tabs", .Dock = DockStyle.Fill}
        Private Records As IList
        Private _Layout As LayoutFileInfo
        Private Filling As Boolean

        ''' <summary>Whether the view shows the window's current list and record (ACT!'s own views do; a plug-in's copy shows what it is given).</summary>
        Friend FollowsApplication As Boolean

        ''' <summary>The record shown by a detail view.</summary>
        Protected Record As EntityRecord

        Friend Sub New(ByVal App As ActApplication, ByVal ViewName As String)
            Me.App = App
            Me.ViewName = ViewName
            Name = ViewName.Substring("Act.UI.I".Length)
            Kind = Name.Replace("DetailView", "").Replace("ListView", "")
            Dock = DockStyle.Fill
            _Layout = App.UILayoutDesignerManager.GetCurrentLayout(LayoutType)
            App.Explorer.CommandBarCollection.GetBar(InterfaceDisplayName() & " Toolbar")
            If IsList Then
                Controls.Add(Grid)
                AddHandler Grid.SelectionChanged, Sub() If Not Filling AndAlso Grid.CurrentRow IsNot Nothing Then Current = CType(Records(Grid.CurrentRow.Index), EntityRecord)
                AddHandler Grid.CellDoubleClick, Sub() App.ShowView("Act.UI.I" & Kind & "DetailView")
            Else
                PanelDetail.Dock = DockStyle.Top
                PanelDetail.Height = 300
                Controls.AddRange(New Control() {Tabs, New Splitter With {.Name = "Split", .Dock = DockStyle.Top}, PanelDetail})
            End If
        End Sub

        ''' <summary>Places a tab a plug-in adds to the current layout.</summary>
        Friend Sub AddTab(ByVal Tab As TabPage)
            If Not IsList Then Tabs.TabPages.Add(Tab)
        End Sub

        ''' <summary>The nav bar's group of the view's record type (Contacts, Companies...), selected while the view shows.</summary>
        Friend ReadOnly Property NavGroup As String
            Get
                Return If(Kind.EndsWith("y"), Kind.Substring(0, Kind.Length - 1) & "ies", Kind & "s")
            End Get
        End Property

        Private ReadOnly Property IsList As Boolean
            Get
                Return Name.EndsWith("ListView")
            End Get
        End Property

        Private ReadOnly Property LayoutType As LayoutType
            Get
                Return CType([Enum].Parse(GetType(LayoutType), Kind), LayoutType)
            End Get
        End Property

        ''' <summary>The layout whose fields a detail view shows.</summary>
        Public Property Layout As LayoutFileInfo
            Get
                Return _Layout
            End Get
            Set(ByVal value As LayoutFileInfo)
                _Layout = value
                ShowRecord()
            End Set
        End Property

        ''' <summary>The window's current record of the view's type.</summary>
        Private Property Current As EntityRecord
            Get
                Select Case Kind
                    Case "Contact" : Return App.ApplicationState.CurrentContact
                    Case "Company" : Return App.ApplicationState.CurrentCompany
                    Case "Group" : Return App.ApplicationState.CurrentGroup
                    Case Else : Return App.ApplicationState.CurrentOpportunity
                End Select
            End Get
            Set(ByVal value As EntityRecord)
                Select Case Kind
                    Case "Contact" : App.ApplicationState.CurrentContact = CType(value, Global.Act.Framework.Contacts.Contact)
                    Case "Company" : App.ApplicationState.CurrentCompany = CType(value, Companies.Company)
                    Case "Group" : App.ApplicationState.CurrentGroup = CType(value, Groups.Group)
                    Case Else : App.ApplicationState.CurrentOpportunity = CType(value, Opportunities.Opportunity)
                End Select
            End Set
        End Property

        ''' <summary>The window's current list of the view's type: the last one set (a lookup), else all records.</summary>
        Private Function CurrentList() As IList
            Dim s As ApplicationState = App.ApplicationState, fw As ActFramework = App.ActFramework
            Select Case Kind
                Case "Contact" : Return If(CType(s.CurrentContactList, IList), fw.Contacts.GetContacts(Nothing))
                Case "Company" : Return If(CType(s.CurrentCompanyList, IList), fw.Companies.GetCompanies(Nothing))
                Case "Group" : Return If(CType(s.CurrentGroupList, IList), fw.Groups.GetGroups(Nothing))
                Case Else : Return If(CType(s.CurrentOpportunities, IList), fw.Opportunities.GetOpportunities(CType(Nothing, Act.Shared.Collections.SortCriteria())))
            End Select
        End Function

        ''' <summary>The record's columns but its key, with ACT!'s descriptor where the column is one of its fields.</summary>
        Private Shared Function Columns(ByVal Record As EntityRecord) As List(Of KeyValuePair(Of String, DBFieldDescriptor))
            Dim Fields As DBFieldDescriptor() = Record.Manager.GetFieldDescriptors
            Return Record.Row.Table.Columns.Cast(Of DataColumn).Where(Function(c) c.ColumnName <> "ID").Select(Function(c) New KeyValuePair(Of String, DBFieldDescriptor)(c.ColumnName, Fields.FirstOrDefault(Function(f) f.Name = c.ColumnName))).ToList
        End Function

        Private Shared Function Caption(ByVal Column As KeyValuePair(Of String, DBFieldDescriptor)) As String
            Return If(Column.Value Is Nothing, Column.Key, Column.Value.DisplayName)
        End Function

        Private Sub ShowList()
            Filling = True
            Grid.Rows.Clear()
            Grid.Columns.Clear()
            If Records.Count > 0 Then
                Dim Cols As List(Of KeyValuePair(Of String, DBFieldDescriptor)) = Columns(CType(Records(0), EntityRecord))
                For Each c As KeyValuePair(Of String, DBFieldDescriptor) In Cols
                    Grid.Columns.Add(c.Key, Caption(c))
                Next
                For Each r As EntityRecord In Records
                    Grid.Rows.Add(Cols.Select(Function(c) Convert.ToString(r.Row(c.Key))).ToArray)
                    If Current IsNot Nothing AndAlso r.ID = Current.ID Then Grid.CurrentCell = Grid.Rows(Grid.Rows.Count - 1).Cells(0)
                Next
            End If
            Filling = False
        End Sub

        ''' <summary>
        ''' Shows the record's fields that the layout names (all of them when it names none); a text
        ''' field in ACT!'s field control, which stays while the record changes (what is hooked on it stays).
        ''' </summary>
        Protected Overridable Sub ShowRecord()
            Dim Kept As New List(Of Control)
            If Record IsNot Nothing Then
                Dim Shown As String() = App.UILayoutDesignerManager.LayoutFields(_Layout)
                Dim y As Integer = 4
                For Each c As KeyValuePair(Of String, DBFieldDescriptor) In Columns(Record)
                    If Shown IsNot Nothing AndAlso Not Shown.Contains(Caption(c)) Then Continue For
                    Kept.Add(New Label With {.Text = Caption(c), .Location = New Point(4, y + 3), .Width = 140})
                    If c.Value Is Nothing OrElse c.Value.PropertyType IsNot GetType(String) Then
                        Kept.Add(New TextBox With {.Name = c.Key, .Text = Convert.ToString(Record.Row(c.Key)), .Location = New Point(150, y), .Width = 300, .ReadOnly = True})
                    Else
                        Dim Field As PickList.NuPicklistControl = PanelDetail.Controls.OfType(Of PickList.NuPicklistControl).FirstOrDefault(Function(f) f.Name = c.Key)
                        If Field Is Nothing Then Field = New PickList.NuPicklistControl(c.Value, Record) With {.Tag = c.Value, .Width = 300, .Height = 21}
                        Field.TextBox.Text = Convert.ToString(Record.Row(c.Key))
                        Field.Location = New Point(150, y)
                        Kept.Add(Field)
                    End If
                    y += 24
                Next
            End If
            For Each Old As Control In PanelDetail.Controls.Cast(Of Control).Except(Kept).ToArray
                PanelDetail.Controls.Remove(Old)
            Next
            For i As Integer = 0 To Kept.Count - 1
                If Kept(i).Parent IsNot PanelDetail Then PanelDetail.Controls.Add(Kept(i))
                PanelDetail.Controls.SetChildIndex(Kept(i), i)
            Next
        End Sub

        ''' <summary>Writes the text fields changed back to the record.</summary>
        Public Sub Save()
            If Record Is Nothing Then Return
            Dim Changed As Boolean = False
            For Each Field As PickList.NuPicklistControl In PanelDetail.Controls.OfType(Of PickList.NuPicklistControl)
                If Field.TextBox.Text = Convert.ToString(Record.Row(Field.Name)) Then Continue For
                CType(Field.Tag, DBFieldDescriptor).SetValue(Record, If(Field.TextBox.Text = "", Nothing, Field.TextBox.Text))
                Changed = True
            Next
            If Changed Then Record.Update()
        End Sub

        ''' <summary>The record shown, read again (a copy that does not follow the window).</summary>
        Protected Overridable Function Reload() As EntityRecord
            Return Record
        End Function

        Public Sub RefreshView() Implements IView.RefreshView
            If FollowsApplication Then
                _Layout = App.UILayoutDesignerManager.GetCurrentLayout(LayoutType)
                Records = CurrentList()
                If Current Is Nothing AndAlso Records.Count > 0 Then Current = CType(Records(0), EntityRecord)
                Record = Current
            Else
                Record = Reload()
            End If
            If IsList Then ShowList() Else ShowRecord()
        End Sub

        Public Function GetCommandBarCollection() As CommandBar() Implements IView.GetCommandBarCollection
            Return {App.Explorer.CommandBarCollection(InterfaceDisplayName() & " Toolbar")}
        End Function

        Public Function InterfaceDisplayName() As String Implements IView.InterfaceDisplayName
            Return Kind & If(IsList, " List", " Detail")
        End Function

        Public Sub OnViewActivate() Implements IView.OnViewActivate
            RefreshView()
        End Sub

        ''' <summary>Leaving the view saves the changes made in it.</summary>
        Public Sub OnViewDeactivate(ByVal ce As CancelEventArgs) Implements IView.OnViewDeactivate
            Save()
        End Sub

        Public Sub OnLoad(ByVal actApp As ActApplication) Implements IView.OnLoad
        End Sub

        Public Sub OnUnLoad() Implements IView.OnUnLoad
        End Sub

        Public Sub Initialize(ByVal viewAgent As ViewAgent) Implements IView.Initialize
        End Sub
    End Class

    ''' <summary>
    ''' ACT!'s contact detail view: the fields (PanelDetail) over a splitter (Split) and the tabs
    ''' (Tabs) of the contact's activities, history and notes. The window makes one; a plug-in may
    ''' make its own copy (by reflection, with the window) that shows the contacts it is given.
    ''' </summary>
    Friend Class ContactDetailView
        Inherits RecordView

        ''' <summary>The tabs: name, text, and the table, key, date and text columns and link name of their records.</summary>
        Private Shared ReadOnly TabRecords As String()() = {
            New String() {"activitiesTab", "Activities", "TBL_ACTIVITY", "ACTIVITYID", "STARTTIME", "REGARDING", "ACTIVITY"},
            New String() {"historyTab", "History", "TBL_HISTORY", "HISTORYID", "STARTTIME", "REGARDING", "HISTORY"},
            New String() {"notesTab", "Notes", "TBL_NOTE", "NOTEID", "DISPLAYDATE", "NOTETEXT", "NOTE"}}

        Friend Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.IContactDetailView")
            For Each t As String() In TabRecords
                Tabs.TabPages.Add(t(0), t(1))
                Tabs.TabPages(t(0)).Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False})
            Next
        End Sub

        Public Sub ShowContact(ByVal Contact As Global.Act.Framework.Contacts.Contact)
            Record = Contact
            ShowRecord()
        End Sub

        Protected Overrides Function Reload() As EntityRecord
            If Record Is Nothing Then Return Nothing
            Return App.ActFramework.Contacts.GetContactsByID(Nothing, Record.ID).FirstOrDefault
        End Function

        Protected Overrides Sub ShowRecord()
            MyBase.ShowRecord()
            For Each t As String() In TabRecords
                If Not Tabs.TabPages.ContainsKey(t(0)) Then Continue For
                CType(Tabs.TabPages(t(0)).Controls(0), DataGridView).DataSource = If(Record Is Nothing, Nothing, App.ActFramework.Query(
                    "SELECT X." & t(4) & " AS Date, X." & t(5) & " AS Regarding FROM " & t(2) & " X JOIN TBL_RECORDLINK L ON L.RECORDID = X." & t(3) &
                    " WHERE L.ENTITY = @p0 AND L.LINKEDENTITY = 'CONTACT' AND L.LINKEDID = @p1 ORDER BY X." & t(4), t(6), Record.ID.ToString))
            Next
        End Sub
    End Class

    ''' <summary>ACT!'s activity dialog: the activity's regarding text, start and end; OK keeps them in the activity.</summary>
    Friend Class ActivityDialog
        Inherits Form

        Private ReadOnly Activity As Activities.Activity
        Private ReadOnly txtRegarding As New TextBox With {.Name = "txtRegarding", .Location = New Point(90, 12), .Width = 280}
        Private ReadOnly dtpStart As New DateTimePicker With {.Name = "dtpStart", .Location = New Point(90, 42), .Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm"}
        Private ReadOnly dtpEnd As New DateTimePicker With {.Name = "dtpEnd", .Location = New Point(90, 72), .Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm"}

        Friend Sub New(ByVal Activity As Activities.Activity)
            Me.Activity = Activity
            Text = "Edit Activity"
            ClientSize = New Size(390, 145)
            txtRegarding.Text = Convert.ToString(Activity.Row("Regarding"))
            dtpStart.Value = Activity.StartTime
            dtpEnd.Value = Activity.EndTime
            Dim OK As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(214, 108)}
            Dim Cancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(295, 108)}
            Controls.AddRange(New Control() {New Label With {.Text = "Regarding:", .Location = New Point(8, 15)}, txtRegarding, New Label With {.Text = "Start:", .Location = New Point(8, 45)}, dtpStart,
                                             New Label With {.Text = "End:", .Location = New Point(8, 75)}, dtpEnd, OK, Cancel})
            AcceptButton = OK
            CancelButton = Cancel
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If DialogResult = DialogResult.OK Then
                Activity.Row("Regarding") = txtRegarding.Text
                Activity.StartTime = dtpStart.Value
                Activity.EndTime = dtpEnd.Value
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

End Namespace

Namespace Act.UI.Core

    Partial Public Class CommandBarCollection
        ''' <summary>The bar of this name, added when it is missing (each of ACT!'s views has its tool bar, made with the view).</summary>
        Friend Function GetBar(ByVal Name As String) As CommandBar
            If Item(Name) Is Nothing Then Bars.Add(New CommandBar(Name))
            Return Item(Name)
        End Function
    End Class

End Namespace
