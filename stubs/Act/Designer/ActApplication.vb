' Stand-in for ACT!'s main window (Act.UI.ActApplication) as its plug-ins see it: a form that logs
' its ActFramework on and off (raising AfterLogon and BeforeLogoff), keeps the menus of its command
' bars, the commands registered for them, the current view and records, the layout tabs and the
' views that plug-ins load, and holds the nav bar (ultraExplorerBar1). Plug-ins reach a few of its
' members by reflection (ViewManager, UINavigationManager, LoadView, ViewAgent, ViewPacket).
Imports System.ComponentModel
Imports System.Reflection
Imports Act.Framework
Imports Act.UI.Core
Imports Act.UI.LayoutDesigner
Imports Infragistics.Win.UltraWinExplorerBar

Namespace Act.UI

    Public Delegate Sub CommandHandler(ByVal CommandID As String)

    Public Interface IPlugin
        Sub OnLoad(ByVal actApplication As ActApplication)
        Sub OnUnLoad()
    End Interface

    Public Interface IView
        Sub OnLoad(ByVal actApp As ActApplication)
        Sub OnUnLoad()
        Function GetCommandBarCollection() As CommandBar()
        Sub Initialize(ByVal viewAgent As ViewAgent)
        Function InterfaceDisplayName() As String
        Sub OnViewActivate()
        Sub OnViewDeactivate(ByVal ce As CancelEventArgs)
        Sub RefreshView()
    End Interface

    Public Class ViewEventArgs
        Inherits EventArgs
        Public Sub New(ByVal ViewName As String)
            Me.ViewName = ViewName
        End Sub
        Public ReadOnly Property ViewName As String
    End Class

    Public Delegate Sub ViewEventHandler(ByVal sender As Object, ByVal e As ViewEventArgs)

    Partial Public Class ActApplication
        Inherits Form

        Public Event AfterLogon As EventHandler
        Public Event BeforeLogoff As EventHandler
        Public Event ViewLoaded As ViewEventHandler
        Public Event ViewUnloaded As ViewEventHandler
        Public Event CurrentContactChanging As EventHandler
        Public Event CurrentContactChanged As EventHandler
        Public Event CurrentCompanyChanging As EventHandler
        Public Event CurrentCompanyChanged As EventHandler
        Public Event CurrentGroupChanging As EventHandler
        Public Event CurrentGroupChanged As EventHandler
        Public Event CurrentOpportunityChanging As EventHandler
        Public Event CurrentOpportunityChanged As EventHandler

        Private ReadOnly Commands As New Dictionary(Of String, CommandHandler)(StringComparer.OrdinalIgnoreCase)
        Private _CurrentViewName As String = ""

        Public ReadOnly Property ActFramework As New Global.Act.Framework.ActFramework
        Public ReadOnly Property Explorer As New Explorer
        Public ReadOnly Property ApplicationState As ApplicationState
        Public ReadOnly Property UILayoutDesignerManager As New UILayoutDesignerManager
        Public ReadOnly Property UIContactManager As UIContactManager
        Public ReadOnly Property UICompanyManager As UICompanyManager
        Public ReadOnly Property UIGroupManager As UIGroupManager
        Public ReadOnly Property UIOpportunityManager As UIOpportunityManager
        Public ReadOnly Property UIActivityManager As New UIActivityManager
        Private ReadOnly Property ViewManager As New ViewManager
        Private ReadOnly Property UINavigationManager As New UINavigationManager

        ''' <summary>The view shown: one of ACT!'s own views or a plug-in's.</summary>
        Public ReadOnly Property CurrentView As IView

        ''' <summary>The nav bar: ACT!'s groups of views, to which plug-ins add their own.</summary>
        Public ReadOnly NavBar As New UltraExplorerBar With {.Name = "ultraExplorerBar1", .Dock = DockStyle.Left, .Width = 160, .Style = UltraExplorerBarStyle.OutlookNavigationPane}

        ''' <summary>
        ''' ACT! ships the Infragistics assemblies that its plug-ins load by their versioned names
        ''' (Infragistics2.Win.UltraWinExplorerBar.v8.2...): here they are the one stand-in assembly.
        ''' </summary>
        Shared Sub New()
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, Function(sender, e) If(e.Name.StartsWith("Infragistics2."), GetType(UltraExplorerBar).Assembly, Nothing)
        End Sub

        Public Sub New()
            ApplicationState = New ApplicationState(Me)
            UIContactManager = New UIContactManager(Me)
            UICompanyManager = New UICompanyManager(Me)
            UIGroupManager = New UIGroupManager(Me)
            UIOpportunityManager = New UIOpportunityManager(Me)
            Text = "ACT!"
            For Each name As String In {"Contacts", "Groups", "Companies", "Opportunities"}
                NavBar.Groups.Add(name, name)
            Next
            NavBar.Groups("Contacts").Selected = True
            Controls.Add(NavBar)
            BuildWindow()
        End Sub

        ''' <summary>Logs the framework on to the database the .pad file names and raises AfterLogon.</summary>
        Public Sub LogOn(ByVal DatabasePath As String, ByVal UserName As String, ByVal Password As String)
            ActFramework.LogOn(DatabasePath, UserName, Password)
            _CurrentViewName = "Act.UI.IContactDetailView"
            RaiseEvent AfterLogon(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Raises BeforeLogoff, then logs the framework off.</summary>
        Public Sub LogOff()
            RaiseEvent BeforeLogoff(Me, EventArgs.Empty)
            ActFramework.LogOff()
        End Sub

        Public ReadOnly Property CurrentViewName As String
            Get
                Return _CurrentViewName
            End Get
        End Property

        Public Sub RegisterCommand(ByVal Command As String, ByVal Handler As CommandHandler, ByVal Flags As Integer)
            Commands(Command) = Handler
        End Sub

        ''' <summary>Runs the handler registered for a command (what a click on its menu item does).</summary>
        Public Sub ExecuteCommand(ByVal Command As String)
            Dim handler As CommandHandler = Nothing
            If Commands.TryGetValue(Command, handler) AndAlso handler IsNot Nothing Then handler(Command)
        End Sub

        Public Sub RefreshView()
            If CurrentView IsNot Nothing Then CurrentView.RefreshView()
        End Sub

        ''' <summary>Refreshes the view if it is the one shown.</summary>
        Public Sub RefreshView(ByVal ViewName As String)
            If ViewName = _CurrentViewName Then RefreshView()
        End Sub

        ''' <summary>Shows one of ACT!'s own views by its interface name (Act.UI.IContactDetailView...).</summary>
        Public Sub ShowView(ByVal ViewName As String)
            Display(GetView(ViewName), ViewName)
        End Sub

        ''' <summary>Shows a plug-in's view packet (reached by reflection).</summary>
        Private Sub LoadView(ByVal Packet As ViewPacket)
            Display(Packet.View, Packet.Name)
        End Sub

        Friend Sub OnCurrentContactChanging()
            RaiseEvent CurrentContactChanging(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnCurrentContactChanged()
            RaiseEvent CurrentContactChanged(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnCurrentCompanyChanging()
            RaiseEvent CurrentCompanyChanging(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnCurrentCompanyChanged()
            RaiseEvent CurrentCompanyChanged(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnCurrentGroupChanging()
            RaiseEvent CurrentGroupChanging(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnCurrentGroupChanged()
            RaiseEvent CurrentGroupChanged(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnCurrentOpportunityChanging()
            RaiseEvent CurrentOpportunityChanging(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnCurrentOpportunityChanged()
            RaiseEvent CurrentOpportunityChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The views loaded, by name (its field views is reached by reflection).</summary>
    Public Class ViewManager
        Private ReadOnly views As New Hashtable
    End Class

    Friend Class UINavigationManager
        Private initialized As Boolean = True
    End Class

    ''' <summary>The agent through which a plug-in's view talks to the main window.</summary>
    Public Class ViewAgent
        Friend ReadOnly Application As ActApplication
        Friend Sub New(ByVal Application As ActApplication)
            Me.Application = Application
        End Sub
    End Class

    ''' <summary>A view ready to show: its control, name, agent and command bars.</summary>
    Friend Class ViewPacket
        Friend ReadOnly View As Control
        Friend ReadOnly Name As String
        Friend ReadOnly Agent As ViewAgent
        Friend ReadOnly CommandBars As CommandBar()

        Friend Sub New(ByVal View As Control, ByVal Name As String, ByVal Agent As ViewAgent, ByVal CommandBars As CommandBar(), ByVal Title As String)
            Me.View = View
            Me.Name = Name
            Me.Agent = Agent
            Me.CommandBars = CommandBars
        End Sub
    End Class

    Public Class Explorer
        Public ReadOnly Property CommandBarCollection As New CommandBarCollection
    End Class

    ''' <summary>The records and lists the user works on, and the detail view layouts.</summary>
    Public Class ApplicationState
        Private ReadOnly App As ActApplication
        Private _CurrentContact As Global.Act.Framework.Contacts.Contact
        Private _CurrentCompany As Companies.Company
        Private _CurrentGroup As Groups.Group
        Private _CurrentOpportunity As Opportunities.Opportunity

        Public Event LayoutChanged(ByVal layoutInfo As LayoutFileInfo)
        Public Event LayoutChanging(ByVal layoutInfo As LayoutFileInfo, ByVal cea As CancelEventArgs)

        Friend Sub New(ByVal App As ActApplication)
            Me.App = App
        End Sub

        Public Property CurrentContactList As Global.Act.Framework.Contacts.ContactList
        Public Property CurrentCompanyList As Companies.CompanyList
        Public Property CurrentGroupList As Groups.GroupList
        Public Property CurrentOpportunities As Opportunities.OpportunityList

        Public Property CurrentContact As Global.Act.Framework.Contacts.Contact
            Get
                Return _CurrentContact
            End Get
            Set(ByVal value As Global.Act.Framework.Contacts.Contact)
                App.OnCurrentContactChanging()
                _CurrentContact = value
                App.OnCurrentContactChanged()
            End Set
        End Property

        Public Property CurrentCompany As Companies.Company
            Get
                Return _CurrentCompany
            End Get
            Set(ByVal value As Companies.Company)
                App.OnCurrentCompanyChanging()
                _CurrentCompany = value
                App.OnCurrentCompanyChanged()
            End Set
        End Property

        Public Property CurrentGroup As Groups.Group
            Get
                Return _CurrentGroup
            End Get
            Set(ByVal value As Groups.Group)
                App.OnCurrentGroupChanging()
                _CurrentGroup = value
                App.OnCurrentGroupChanged()
            End Set
        End Property

        Public Property CurrentOpportunity As Opportunities.Opportunity
            Get
                Return _CurrentOpportunity
            End Get
            Set(ByVal value As Opportunities.Opportunity)
                App.OnCurrentOpportunityChanging()
                _CurrentOpportunity = value
                App.OnCurrentOpportunityChanged()
            End Set
        End Property

        Public Sub SetCurrentContactList(ByVal List As Global.Act.Framework.Contacts.ContactList, ByVal Lookup As Object)
            CurrentContactList = List
            If List IsNot Nothing AndAlso List.Count > 0 Then CurrentContact = List(0)
        End Sub

        ''' <summary>Switches the detail view of a record type to another layout file.</summary>
        Public Sub ChangeLayout(ByVal Layout As LayoutFileInfo)
            Dim cancel As New CancelEventArgs
            RaiseEvent LayoutChanging(App.UILayoutDesignerManager.GetCurrentLayout(Layout.layoutType), cancel)
            If cancel.Cancel Then Return
            App.UILayoutDesignerManager.SetCurrentLayout(Layout)
            RaiseEvent LayoutChanged(Layout)
        End Sub
    End Class

    ''' <summary>The layout of each detail view and the tabs that plug-ins add to it.</summary>
    Public Class UILayoutDesignerManager
        Private ReadOnly Layouts As New Dictionary(Of LayoutType, LayoutFileInfo)

        ''' <summary>The tabs added to the current layouts.</summary>
        Public ReadOnly Tabs As New List(Of Control)

        Public Function GetCurrentLayout(ByVal Type As LayoutType) As LayoutFileInfo
            If Not Layouts.ContainsKey(Type) Then Layouts(Type) = New LayoutFileInfo(Type.ToString & ".lay", Type)
            Return Layouts(Type)
        End Function

        Friend Sub SetCurrentLayout(ByVal Layout As LayoutFileInfo)
            Layouts(Layout.layoutType) = Layout
        End Sub

        ''' <summary>Places the tab in the detail view shown; a tab disposed leaves the view and the list.</summary>
        Public Sub AddTabToCurrentLayout(ByVal Tab As Control)
            Tabs.Add(Tab)
            AddHandler Tab.Disposed, Sub() Tabs.Remove(Tab)
            If TypeOf App.CurrentView Is RecordView Then CType(App.CurrentView, RecordView).AddTab(CType(Tab, TabPage))
        End Sub
    End Class

    Public Class UIContactManager
        Private ReadOnly App As ActApplication
        Friend Sub New(ByVal App As ActApplication)
            Me.App = App
        End Sub
        Public Sub ShowContact(ByVal Contact As Global.Act.Framework.Contacts.Contact)
            App.ApplicationState.CurrentContact = Contact
        End Sub
        Public Sub ShowDetailView()
            App.ShowView("Act.UI.IContactDetailView")
        End Sub
        Public Sub ShowListView()
            App.ShowView("Act.UI.IContactListView")
        End Sub
    End Class

    Public Class UICompanyManager
        Private ReadOnly App As ActApplication
        Friend Sub New(ByVal App As ActApplication)
            Me.App = App
        End Sub
        Public Sub ShowCompany(ByVal Company As Companies.Company)
            App.ApplicationState.CurrentCompany = Company
        End Sub
        Public Sub ShowDetailView()
            App.ShowView("Act.UI.ICompanyDetailView")
        End Sub
        Public Sub ShowListView()
            App.ShowView("Act.UI.ICompanyListView")
        End Sub
    End Class

    Public Class UIGroupManager
        Private ReadOnly App As ActApplication
        Friend Sub New(ByVal App As ActApplication)
            Me.App = App
        End Sub
        Public Sub ShowGroup(ByVal Group As Groups.Group)
            App.ApplicationState.CurrentGroup = Group
        End Sub
        Public Sub ShowDetailView()
            App.ShowView("Act.UI.IGroupDetailView")
        End Sub
        Public Sub ShowListView()
            App.ShowView("Act.UI.IGroupListView")
        End Sub
    End Class

    Public Class UIOpportunityManager
        Private ReadOnly App As ActApplication
        Friend Sub New(ByVal App As ActApplication)
            Me.App = App
        End Sub
        Public Sub ShowOpportunity(ByVal Opportunity As Opportunities.Opportunity)
            App.ApplicationState.CurrentOpportunity = Opportunity
            App.ShowView("Act.UI.IOpportunityDetailView")
        End Sub
    End Class

    ''' <summary>ACT!'s activity dialogs: editing shows the activity's dialog and writes what OK confirms.</summary>
    Public Class UIActivityManager
        Public Function EditActivity(ByVal Activity As Activities.Activity, Optional ByVal ShowRecurring As Boolean = False) As DialogResult
            Dim Result As DialogResult
            Using Dialog As New ActivityDialog(Activity)
                Result = Dialog.ShowDialog()
            End Using
            If Result = DialogResult.OK Then Activity.Update()
            Return Result
        End Function
        Public Sub DeleteActivity(ByVal Activity As Activities.Activity, Optional ByVal Prompt As Boolean = False)
            Activity.Framework.Activities.DeleteActivity(Activity, Nothing, False)
        End Sub
        Public Function ClearActivity(ByVal Activity As Activities.Activity) As DialogResult
            Activity.Framework.Execute("UPDATE TBL_ACTIVITY SET ISCLEARED = 1 WHERE ACTIVITYID = @p0", Activity.ID.ToString)
            Activity.Framework.Activities.OnActivityCleared(Activity)
            Return DialogResult.OK
        End Function
    End Class

End Namespace

Namespace Act.UI.LayoutDesigner

    Public Enum LayoutType
        All
        Contact
        Company
        Group
        Opportunity
        ContactLead
        List
        AddressBook
        GroupWindow
    End Enum

    ''' <summary>A layout file and the record type whose detail view it lays out.</summary>
    Public Structure LayoutFileInfo
        Public fileName As String
        Public layoutType As LayoutType

        Public Sub New(ByVal fileName As String, ByVal layoutType As LayoutType)
            Me.fileName = fileName
            Me.layoutType = layoutType
        End Sub
    End Structure

End Namespace

Namespace Act.UI.Core

    ''' <summary>The main window's command bars (menus and toolbars), by name or position.</summary>
    Public Class CommandBarCollection
        Implements IEnumerable

        Private ReadOnly Bars As New List(Of CommandBar)

        Public Sub New()
            Dim menus As New CommandBar("Connected Menus")
            For Each name As String In {"File", "Edit", "View", "Lookup", "Contacts", "Groups", "Companies", "Schedule", "Write", "Reports", "Tools", "Help"}
                menus.ControlCollection.Add(New CommandBarButton(name, name, Nothing, "act-ui://com.act/application/menu/" & name, Nothing, Nothing))
            Next
            Bars.Add(menus)
            Bars.Add(New CommandBar("Contact Detail Toolbar"))
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As CommandBar
            Get
                Return Bars.Find(Function(b) b.Name = Name)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As CommandBar
            Get
                Return Bars(Index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Bars.GetEnumerator
        End Function
    End Class

    Public Class CommandBar
        Public Sub New(ByVal Name As String)
            Me.Name = Name
            ControlCollection = New CommandBarControlCollection
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property ControlCollection As CommandBarControlCollection
    End Class

    ''' <summary>A bar's items; the indexer finds an item at any depth by its command.</summary>
    Public Class CommandBarControlCollection
        Implements IEnumerable

        Private ReadOnly Items As New List(Of CommandBarControl)

        Public Sub Add(ByVal Control As CommandBarControl)
            Items.Add(Control)
        End Sub

        Default Public ReadOnly Property Item(ByVal Command As String) As CommandBarControl
            Get
                Return Find(Items, Command)
            End Get
        End Property

        Private Shared Function Find(ByVal Controls As IEnumerable(Of CommandBarControl), ByVal Command As String) As CommandBarControl
            For Each c As CommandBarControl In Controls
                If String.Equals(c.Command, Command, StringComparison.OrdinalIgnoreCase) Then Return c
                Dim found As CommandBarControl = Find(c.SubItems, Command)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList.GetEnumerator
        End Function
    End Class

    Public MustInherit Class CommandBarControl
        Public Enum ItemDisplayStyle
            [Default]
            TextOnly
            ImageOnly
            ImageAndText
            Text = TextOnly
            TextAndIcon = ImageAndText
        End Enum

        Private ReadOnly Items As New List(Of CommandBarControl)

        Public Property Text As String
        Public Property Command As String
        Public Property DisplayStyle As ItemDisplayStyle
        Public Property SmallImage As Image
        Public Property HasSeparator As Boolean
        Public Property Enabled As Boolean = True

        ''' <summary>The items under this one (a copy, so callers may remove while they go through it).</summary>
        Public ReadOnly Property SubItems As CommandBarControl()
            Get
                Return Items.ToArray
            End Get
        End Property

        Public Sub AddSubItem(ByVal Item As CommandBarControl)
            Items.Add(Item)
        End Sub

        Public Sub AddSubItem(ByVal Item As CommandBarControl, ByVal Index As Integer)
            Items.Insert(Index, Item)
        End Sub

        Public Sub RemoveSubItem(ByVal Item As CommandBarControl)
            Items.Remove(Item)
        End Sub

        Public Function ContainsSubItem(ByVal Command As String) As Boolean
            Return Items.Exists(Function(i) String.Equals(i.Command, Command, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl

        Public Sub New(ByVal Text As String, ByVal ToolTip As String, ByVal Image As Image, ByVal Command As String, ByVal Shortcut As Object, ByVal Tag As Object)
            Me.Text = Text
            Me.SmallImage = Image
            Me.Command = Command
        End Sub
    End Class

End Namespace
