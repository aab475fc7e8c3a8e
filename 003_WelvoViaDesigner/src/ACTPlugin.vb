' Hosts the plugin inside the Act! desktop application and wires its features to that host's
' sessions, views and menus. OnLoad only subscribes to logon and logoff. Each logon runs Startup,
' which builds a fresh MetaDataManager, loads metadata and scripts, subscribes to UI and framework
' events and adds menus and navigation groups. ACTApp_BeforeLogOff undoes those subscriptions and
' clears the manager. Between those two points, view and layout events drive the four per-entity
' tab lists: LayoutChanging and EntityManagerOpening tear tabs down, while LayoutChanged,
' ViewLoaded and EntityManagerClosed rebuild them and attach Leave handlers to detail-view field
' controls once per build cycle.
Imports Act.ComponentModel
Imports Act.UI
Imports Act.UI.LayoutDesigner
Imports Act.Framework.Actions
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.Framework.Activities
Imports Act.Framework.Histories
Imports System.ComponentModel
Imports Act.Framework.Database
Imports System.Reflection
Imports WelvoVia.Designer.My.Resources
Imports WelvoVia.Designer.Scripting.Script
Imports WelvoVia.Designer.Scripting


Partial Public Class ACTPlugin
    Implements IPlugin
    ''' <summary>
    ''' Created anew in each Startup and set to Nothing as the last step of ACTApp_BeforeLogOff. It
    ''' is Nothing before the first logon and between sessions, which ViewLoaded checks before
    ''' touching the UI.
    ''' </summary>
    Private _MetadataManager As MetaDataManager

    ''' <summary>
    ''' Each flag records whether Leave handlers are already attached to that entity's detail-view
    ''' field controls. The Create*Tabs methods attach handlers only while the flag is False and
    ''' then set it. RemoveAllTabs resets the flags, so a layout rebuild does not attach the same
    ''' handler twice.
    ''' </summary>
    Private ContactTabsLoaded As Boolean
    Private CompanyTabsLoaded As Boolean
    Private GroupTabsLoaded As Boolean
    Private OpportunityTabsLoaded As Boolean
    ''' <summary>
    ''' Tabs currently added to the layout for each entity's detail view. LayoutChanged disposes
    ''' them before the matching Create*Tabs method clears and refills the list. RemoveAllTabs
    ''' disposes and clears all four lists.
    ''' </summary>
    Private ContactTabs As New List(Of ACTTabPage)
    Private CompanyTabs As New List(Of ACTTabPage)
    Private GroupTabs As New List(Of ACTTabPage)
    Private OpportunityTabs As New List(Of ACTTabPage)
    Private Menus As New ArrayList
    ''' <summary>
    ''' Emptied at logoff together with the menu items.
    ''' </summary>
    Private ViewMenuLists As New Hashtable
    ''' <summary>
    ''' mnuQuickView replaces this with a new form whenever the held one is not visible.
    ''' ACTApp_BeforeLogOff closes whichever instance is held at that point.
    ''' </summary>
    Private frmQuickView As QuickView = New QuickView(MetadataManager) 'aded An opened instantiation so we can always make refernce to it, even when we check if it's visible.
    ''' <summary>
    ''' True between EntityManagerOpening and EntityManagerClosed. While it is set, LayoutChanged
    ''' does nothing, so tabs are not rebuilt while the entity manager is open.
    ''' </summary>
    Private EntityManagerOpened As Boolean = False
    Private LastExitedField As String = ""
    ''' <summary>
    ''' When False, Startup skips every event subscription, including the global script events, but
    ''' menus and navigation groups are still created.
    ''' </summary>
    Public CreateEventHandlers As Boolean = True 'Added to allow for disbaling of eventhandlers during MDI testing
    Public ActApp As Act.UI.ActApplication
    Public ActFwk As Act.Framework.ActFramework
    ''' <summary>
    ''' The single shared instance that OnLoadPlugin forwards to. Because it is Shared, it is
    ''' created when the class is first used.
    ''' </summary>
    Private Shared App As New ACTPlugin()

    Friend ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    ''' <summary>
    ''' Static entry point that delegates to the shared instance, so both load paths work on the
    ''' same fields and handlers.
    ''' </summary>
    Public Shared Sub OnLoadPlugin(ByVal actApplication As Act.UI.ActApplication)
        App.OnLoad(actApplication)
    End Sub

    ''' <summary>
    ''' Stores the host references and subscribes to the session events. Work that needs a logged-on
    ''' database, such as loading metadata, runs later in Startup on each AfterLogon.
    ''' </summary>
    Public Sub OnLoad(ByVal actApplication As Act.UI.ActApplication) Implements Act.UI.IPlugin.OnLoad
        Try
            'I'm keeping this function as lean as possible to ensure all the dependant
            'assemblies load properly
            ActApp = actApplication
            ActFwk = actApplication.ActFramework

            AddHandler actApplication.AfterLogon, AddressOf ACTApp_Logon
            AddHandler actApplication.BeforeLogoff, AddressOf ACTApp_BeforeLogOff

        Catch ex As Exception
            ' A startup failure is shown to the user with the full exception text rather than
            ' being passed back into the host.
            MsgBox("There was an error starting WelvoVia Designer: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the two session-level handlers added in OnLoad. Per-session handlers are
    ''' removed in ACTApp_BeforeLogOff.
    ''' </summary>
    Public Sub OnUnLoad() Implements IPlugin.OnUnLoad
        RemoveHandler ActApp.AfterLogon, AddressOf ACTApp_Logon
        RemoveHandler ActApp.BeforeLogoff, AddressOf ACTApp_BeforeLogOff
    End Sub


    ''' <summary>
    ''' Runs as the last step of Startup. It does anything only when AllowSolutionPlace is set, the
    ''' UI assembly exists in ProgramFilesFolder, and the framework directory tested below exists.
    ''' </summary>
    Private Sub LoadSolutionPlace()
        If AllowSolutionPlace Then
            If System.IO.File.Exists(ProgramFilesFolder & "\WelvoVia.SolutionPlace.UI.dll") Then
                Dim assem As Assembly
                Dim purchasesToDesignerUserMI As MethodInfo
                Dim designerLoadedMI As MethodInfo
                Dim mainType As Type
                Dim obj As Object
                Dim isWinXP As Boolean

                ' The flag depends only on whether that directory exists on disk. Its name is kept
                ' as it stands.
                isWinXP = IO.Directory.Exists("C:\Windows\Microsoft.NET\Framework\v3.5")

                If isWinXP = True Then

                    ' The assembly is loaded from its full path under ProgramFilesFolder.
                    assem = [Assembly].LoadFrom(ProgramFilesFolder & "\WelvoVia.SolutionPlace.UI.dll")

                    'Overall setup
                    mainType = assem.GetType("WelvoVia.SolutionPlace.UI.Main", True)
                    ' GetMethod looks up exact signatures: DesignerLoaded taking a
                    ' MetaDataManager, and SavePurchasesToDesignerUser taking no parameters. If
                    ' either is not found it returns Nothing and the Invoke lines throw. Startup's
                    ' outer Try catches and logs that exception.
                    designerLoadedMI = mainType.GetMethod("DesignerLoaded", New Type() {GetType(MetaDataManager)})
                    purchasesToDesignerUserMI = mainType.GetMethod("SavePurchasesToDesignerUser", New Type() {})
                    obj = Activator.CreateInstance(mainType)
                    ' Both methods are called on the same new instance, DesignerLoaded first.
                    designerLoadedMI.Invoke(obj, New Object() {MetadataManager})
                    purchasesToDesignerUserMI.Invoke(obj, New Object() {})
                    '/Overall setup

                    ' Add the Big button for solutions
                    Dim HelperUI As New UIHelper(MetadataManager)
                    ' ACTApp_BeforeLogOff removes this button by passing the same caption and
                    ' callback.
                    HelperUI.CreateBigButton("Solutions", My.Resources.Globe_Connected, AddressOf mnuSolutionCenter_Click)

                    'Make sure our button spans as much as possible of the action pane
                    Try
                        ' Searches the main window's whole control tree for the toolbar by name.
                        ' The Bar cast, the grandparent cast to TableLayoutPanel and the column
                        ' index can each throw. The empty Catch swallows those errors so that
                        ' startup continues.
                        Dim ACTControl() As Control = MetadataManager.ActUI.Controls.Find("ACT! Toolbar", True)
                        If ACTControl.Length > 0 Then
                            Dim Toolbar As DevComponents.DotNetBar.Bar = ACTControl(0)
                            Dim TableLayoutPanel As TableLayoutPanel = Toolbar.Parent.Parent
                            ' Widens the first column of the toolbar's container so the big button
                            ' has more room.
                            TableLayoutPanel.ColumnStyles(0).Width = 125
                        End If
                    Catch
                        'I realize this is bad practice, but we don't really care about this functionality
                    End Try
                    '/make our"Toolbar" the most useful it can be
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Each logon starts a session with the base metadata name "Metadata".
    ''' </summary>
    Public Sub ACTApp_Logon(ByVal sender As Object, ByVal e As EventArgs)
        Startup("Metadata")
    End Sub

    Private Delegate Sub dStartup(ByVal MetadataFile As String)
    ''' <summary>
    ''' Order matters here. The manager must exist before Globals.Initialize, activation, user
    ''' checks and file names. Metadata must load before permissions, scripts and menus, which read
    ''' it. Event handlers are added only after scripts compile.
    ''' </summary>
    Private Sub Startup(ByVal MetadataFile As String)
        Dim UserControl As DesignerUserController

        ' Each session gets its own manager. ACTApp_BeforeLogOff discards it.
        _MetadataManager = New MetaDataManager(ActApp.ActFramework, ActApp)
        Globals.Initialize(Me, MetadataManager)

        Log.WriteToEventLog("Starting WelvoVia Designer DLL")

        Log.WriteToEventLog("Checking Designer Activation")
        ' The activation result is only logged here, together with the edition.
        MetadataManager.Activate()
        If Not MetadataManager.IsActivated Then
        End If
        Log.WriteToEventLog("Activation Verified: " & MetadataManager.Edition)

        UserControl = New DesignerUserController(MetadataManager)
        ' The database id created here is cached by DesignerUserController. ACTApp_BeforeLogOff
        ' calls ResetCachedDatabaseId so the next logon does not reuse it.
        UserControl.VerifyDesignerUser()

        UserControl.CreateDatabaseId()

        ' With "Metadata" passed from ACTApp_Logon, this becomes "Metadata.draravan.xml". The
        ' backup name is fixed at "Designer.draravan.xml".
        MetadataManager.MetadataFile = MetadataFile & ".draravan.xml"
        MetadataManager.MetadataBackupFile = "Designer.draravan.xml"
        ' Without the MoreThanOneTable feature, templates are looked up in the "Single Table"
        ' subfolder of TemplateFolder.
        If MetadataManager.ContainsFeature(Globals.Features.MoreThanOneTable) = False Then
            TemplateFolder &= "\Single Table"
        End If

        Try

            If Not ActApp Is Nothing Then

                Try
                    Log.WriteToLog("Creating Script Manager", Log.DiagnosticLevel.InfoLog)

                    ' Any existing script manager has its scripts cleared before it is replaced.
                    ' If construction throws, the error is logged and startup continues.
                    If MetadataManager.ScriptManager IsNot Nothing Then
                        MetadataManager.ScriptManager.ClearScripts()
                    End If
                    MetadataManager.ScriptManager = New Scripting.ScriptManager(ActApp.ActFramework, ActApp, MetadataManager)
                Catch exScriptManager As Exception
                    Log.WriteToLog("There was a problem starting the WelvoVia Designer Scripting Engine.", Log.DiagnosticLevel.ErrorLog, False)
                End Try

                ' Resetting the flags makes the first tab build of the session attach field
                ' handlers.
                ContactTabsLoaded = False
                CompanyTabsLoaded = False
                GroupTabsLoaded = False
                Log.WriteToLog("Loading metadata file", Log.DiagnosticLevel.WarningLog)
                ' A failed load or a version problem ends Startup early. That session then gets no
                ' event handlers, menus, designer reference control or SolutionPlace setup.
                If MetadataManager.LoadMetaData() = False Then
                    Exit Sub
                End If

                If MetadataManager.DeserializedFailedVersionProblem Then
                    Exit Sub
                End If

                Log.WriteToLog("Loading personal settings", Log.DiagnosticLevel.InfoLog)
                MetadataManager.LoadPersonalSettingsFromFile()

                Log.WriteToLog("Setting user permissions", Log.DiagnosticLevel.InfoLog)
                MetadataManager.SetPermissionsFlags()

                Log.WriteToLog("Compiling Scripts", Log.DiagnosticLevel.InfoLog)
                Try
                    ' A compile failure is logged and startup continues with the remaining setup.
                    MetadataManager.ScriptManager.CompileScripts()
                Catch ex As Exception
                    Log.WriteToLog("Error compiling scripts.  ", ex, Log.DiagnosticLevel.ErrorLog)
                End Try

                ' When the host has no main UI, all UI setup is skipped, but LoadSolutionPlace
                ' below still runs.
                If Not MetadataManager.ActUI Is Nothing Then
                    If CreateEventHandlers Then
                        ' Every subscription here has a matching RemoveHandler in
                        ' ACTApp_BeforeLogOff. Adding a subscription requires adding its removal
                        ' there too, or the handler outlives the session.
                        MetadataManager.ScriptManager.RegisterGlobalScriptEvents()
                        AddHandler MetadataManager.ActUI.ViewLoaded, AddressOf Me.ViewLoaded
                        AddHandler MetadataManager.ActUI.ViewUnloaded, AddressOf Me.ViewUnloaded
                        AddHandler MetadataManager.ActUI.ApplicationState.LayoutChanged, AddressOf Me.LayoutChanged
                        AddHandler MetadataManager.ActUI.ApplicationState.LayoutChanging, AddressOf Me.LayoutChanging
                        AddHandler MetadataManager.ActUI.CurrentContactChanging, AddressOf ACTUI_CurrentContactChanging
                        AddHandler MetadataManager.ActUI.CurrentContactChanged, AddressOf ACTUI_CurrentContactChanged
                        AddHandler MetadataManager.ActUI.CurrentCompanyChanging, AddressOf ACTUI_CurrentCompanyChanging
                        AddHandler MetadataManager.ActUI.CurrentCompanyChanged, AddressOf ACTUI_CurrentCompanyChanged
                        AddHandler MetadataManager.ActUI.CurrentGroupChanging, AddressOf ACTUI_CurrentGroupChanging
                        AddHandler MetadataManager.ActUI.CurrentGroupChanged, AddressOf ACTUI_CurrentGroupChanged

                        AddHandler MetadataManager.ActUI.CurrentOpportunityChanging, AddressOf ACTUI_CurrentOpportunityChanging
                        AddHandler MetadataManager.ActUI.CurrentOpportunityChanged, AddressOf ACTUI_CurrentOpportunityChanged

                        AddHandler MetadataManager.ActFwk.Histories.CreateHistoryComplete, AddressOf ACTApp_HistoryCreated
                        AddHandler MetadataManager.ActFwk.Histories.HistoryDeleted, AddressOf ACTApp_HistoryDeleted

                        AddHandler MetadataManager.ActFwk.Opportunities.AddOpportunity, AddressOf ACTApp_OpportunityCreated
                        AddHandler MetadataManager.ActFwk.Opportunities.OpportunityDeleted, AddressOf ACTApp_OpportunityDeleted

                        AddHandler MetadataManager.ActFwk.Activities.CreateActivityComplete, AddressOf ACTApp_ActivityCreated
                        AddHandler MetadataManager.ActFwk.Activities.ActivityCleared, AddressOf ACTApp_ActivityCleared

                        ' These two events bracket the entity manager dialog. They tear down tabs
                        ' before it opens and rebuild them after it closes.
                        AddHandler Globals.EntityManagerClosed, AddressOf EntityManagerClosed
                        AddHandler Globals.EntityManagerOpening, AddressOf EntityManagerOpening
                    End If

                    ' The logon is forwarded to the script manager only when the Scripting feature
                    ' is present.
                    If MetadataManager.ContainsFeature(Globals.Features.Scripting) Then MetadataManager.ScriptManager.ACTApp_Logon(Nothing, Nothing)

                    Dim HelperUI As New UIHelper(MetadataManager)
                    Log.WriteToLog("Adding menu items", Log.DiagnosticLevel.InfoLog)
                    ' This item is added for every user. mnuSubEntitiesManager checks permissions
                    ' itself and shows a message otherwise.
                    HelperUI.AddMenuItem("Tools/WelvoVia DesignerManager", "WelvoVia Designer - Manager", AddressOf mnuSubEntitiesManager)

                    ' The design tools are offered only on a database that is not remote, and only
                    ' to managers or administrators.
                    If Not MetadataManager.IsRemoteDatabase AndAlso (MetadataManager.IsUserManager OrElse MetadataManager.IsUserAdministrator) Then
                        HelperUI.AddMenuItem("Tools/DefineCustomTables", "Define Custom Tables...", AddressOf mnuDefineCustomTables, "&Define Fields...", (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager))
                        HelperUI.AddMenuItem("Tools/WelvoViaDesignerQuickView", "WelvoVia Designer - QuickView", AddressOf mnuQuickView, "WelvoVia Designer - Manager", MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager)
                        HelperUI.AddMenuItem("Tools/DefineScreens", "Design Custom Table Screens", AddressOf mnuDefineScreens, "Desi&gn Dashboards...", (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager))
                    End If

                    ' Migrate and Import are added for all users, with the role test passed as the
                    ' last argument. Both handlers also require the Importing feature.
                    HelperUI.AddMenuItem("File/DesignerMigrate", "WelvoVia Designer Migrate Data", AddressOf mnuMigrate, "&Export...", (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager))
                    HelperUI.AddMenuItem("File/DesignerImport", "WelvoVia Designer Import", AddressOf mnuImport, "&Export...", (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager))
                    ' A group item with no callback. The Merge, Create Template and Edit Template
                    ' items that follow use paths beneath it.
                    HelperUI.AddMenuItem("Write/WelvoViaDesigner", "Designer", Nothing, -1, True, thumbnailsmall16, False)
                    HelperUI.AddMenuItem("Write/WelvoViaDesigner/MergeToWord", "Merge to Word", AddressOf mnuMergeToWord, -1, True, WordExport, False)
                    ' Merging one document per record in the current lookup is offered only when
                    ' either custom option is set.
                    If MetadataManager.CheckCustomOption("WelvoVia") OrElse MetadataManager.CheckCustomOption("Rider Group") Then
                        HelperUI.AddMenuItem("Write/WelvoViaDesigner/MergeToWordOnLookup", "Merge to Word on Lookup", AddressOf mnuMergeToWordOnLookup, -1, True, WordExport, False)
                    End If
                    HelperUI.AddMenuItem("Write/WelvoViaDesigner/CreateMergeToWordTemplate", "Create Template", AddressOf mnuCreateMergeToWord, -1, True, WordNewSmall, True)
                    HelperUI.AddMenuItem("Write/WelvoViaDesigner/EditMergeToWordTemplate", "Edit Template", AddressOf mnuEditMergeToWord, -1, True, WordOpenSmall, False)

                    ' With this option, four more items are added that work on the "Licenses" and
                    ' "Buyer Opps" custom tables.
                    If MetadataManager.CheckCustomOption("Liquor License") Then
                        HelperUI.AddMenuItem("Write/LLCreateMergeWord", "Create New License Word Template", AddressOf mnuLLCreateMergeWord)
                        HelperUI.AddMenuItem("Write/LLEditMergeWord", "Edit License Word Template", AddressOf mnuLLEditMergeWord)
                        HelperUI.AddMenuItem("Write/LLMergeWord", "Merge License Info To Word", AddressOf mnuLLMergeWord)
                        HelperUI.AddMenuItem("Write/LLEmailMergeWord", "Merge License Info To Email", AddressOf mnuLLEmailMergeWord)
                    End If


                    ' For each custom table, the Lookup item needs ShowInLookupMenu and at least
                    ' one screen, and its caption comes from the first screen. The View item needs
                    ' ShowListView and a screen. The navigation group needs ShowListView and
                    ' ShowNavBarGroups but no screen. For example, a table with ShowListView True
                    ' and no screens gets no View item but still gets a navigation group.
                    For Each CT As CustomTable In MetadataManager.CTM.CustomTables
                        If CT.ShowInLookupMenu Then
                            If CT.Screens IsNot Nothing AndAlso CT.Screens.Count > 0 Then
                                HelperUI.AddMenuItem("Lookup/" & CT.Name, CT.Screens(0).Name, AddressOf HelperUI.mnuCSELookup, "&Other Fields...")
                            End If
                        End If
                        If CT.ShowListView Then
                            If CT.Screens IsNot Nothing AndAlso CT.Screens.Count > 0 Then
                                HelperUI.AddMenuItem("View/" & CT.Name, CT.Screens(0).Name & " List", AddressOf HelperUI.mnuCSEList, "Mini-c&alendar")
                            End If

                            If ShowNavBarGroups Then

                                ' The wrapper and its left panel reference each other before
                                ' Create is called. Clicking the group opens the same list as the
                                ' View menu item.
                                Dim newNav As New NavBarWrapper(MetadataManager)
                                newNav.Text = CT.DisplayName
                                newNav.Image = CT.Image
                                AddHandler newNav.Clicked, AddressOf HelperUI.mnuCSEList

                                Dim leftNav As New LeftNavControl(newNav)
                                newNav.LeftPanel = leftNav

                                newNav.Create()

                            End If

                        End If
                    Next

                    Log.WriteToLog("Creating a reference of Designer in ACT!", Log.DiagnosticLevel.InfoLog)
                    ' This hidden control is named "WelvoViaDesigner" and its Tag holds the
                    ' current MetaDataManager. Code holding only the main window can get the
                    ' manager back through Controls.Find with this name.
                    Dim DesignerReference As New System.Windows.Forms.Control
                    DesignerReference.Name = "WelvoViaDesigner"
                    DesignerReference.Tag = MetadataManager
                    DesignerReference.Visible = False
                    MetadataManager.ActUI.Controls.Add(DesignerReference)

                    ' The welcome window is shown without blocking only when four conditions hold.
                    ' The marker file must be absent from the user's application data folder.
                    ' Globals.ShowWelcomeScreen must be set. The user must be an administrator or
                    ' manager. The database must not be remote.
                    If Not System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\DoNotShowWelcomeScreen.txt") Then
                        If Globals.ShowWelcomeScreen AndAlso (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager) AndAlso MetadataManager.IsRemoteDatabase = False Then
                            Dim NewWelcome As New WelcomeWindow(MetadataManager)
                            NewWelcome.Show(MetadataManager.ActUI)
                        End If
                    End If


                End If
            End If
            ' Runs whether or not the host UI was present. Any exception it throws is caught by
            ' the outer Catch below and logged.
            LoadSolutionPlace()
        Catch ex As Exception
            Log.WriteToLog("There was an unexpected error starting WelvoVia Designer.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try

    End Sub


    ''' <summary>
    ''' Ends a session. It saves personal settings, then closes QuickView, resets the cached
    ''' database id, notifies scripts and unregisters them. It then removes every handler Startup
    ''' added, removes menus, stops the hook and finally clears the manager. Each step reads
    ''' MetadataManager, so clearing it must stay last.
    ''' </summary>
    Public Sub ACTApp_BeforeLogOff(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim HelperUI As New UIHelper(MetadataManager)

        Try
            ' A failure removing the big button is logged so that the rest of logoff still runs.
            HelperUI.RemoveBigButton("Solutions", AddressOf mnuSolutionCenter_Click)
        Catch ex As Exception
            Log.WriteToLog("There was a problem removing the solution Place big button.", Log.DiagnosticLevel.ErrorLog, False)
        End Try

        Log.WriteToLog("SavingPersonalSettingsToFile", Log.DiagnosticLevel.InfoLog)
        ' Settings are saved before PersonalFile is cleared.
        MetadataManager.SavePersonalSettingsToFile()
        PersonalFile = ""

        If Not frmQuickView Is Nothing Then
            frmQuickView.Close()
        End If

        DesignerUserController.ResetCachedDatabaseId()
        ' Scripts receive the logoff event before their global event subscriptions are removed.
        MetadataManager.ScriptManager.ACTApp_BeforeLogOff(sender, e)
        MetadataManager.ScriptManager.UnRegisterGlobalScriptEvents()

        If Not MetadataManager.ActUI Is Nothing Then
            ' RemoveHandler on a delegate that was never added does nothing. This block is
            ' therefore harmless when CreateEventHandlers was False.
            RemoveHandler MetadataManager.ActUI.ViewLoaded, AddressOf Me.ViewLoaded
            RemoveHandler MetadataManager.ActUI.ViewUnloaded, AddressOf Me.ViewUnloaded
            RemoveHandler MetadataManager.ActUI.ApplicationState.LayoutChanged, AddressOf Me.LayoutChanged
            RemoveHandler MetadataManager.ActUI.ApplicationState.LayoutChanging, AddressOf Me.LayoutChanging
            RemoveHandler MetadataManager.ActUI.CurrentContactChanging, AddressOf ACTUI_CurrentContactChanging
            RemoveHandler MetadataManager.ActUI.CurrentContactChanged, AddressOf ACTUI_CurrentContactChanged
            RemoveHandler MetadataManager.ActUI.CurrentCompanyChanging, AddressOf ACTUI_CurrentCompanyChanging
            RemoveHandler MetadataManager.ActUI.CurrentCompanyChanged, AddressOf ACTUI_CurrentCompanyChanged
            RemoveHandler MetadataManager.ActUI.CurrentGroupChanging, AddressOf ACTUI_CurrentGroupChanging
            RemoveHandler MetadataManager.ActUI.CurrentGroupChanged, AddressOf ACTUI_CurrentGroupChanged

            RemoveHandler MetadataManager.ActUI.CurrentOpportunityChanging, AddressOf ACTUI_CurrentOpportunityChanging
            RemoveHandler MetadataManager.ActUI.CurrentOpportunityChanged, AddressOf ACTUI_CurrentOpportunityChanged

            RemoveHandler MetadataManager.ActFwk.Histories.CreateHistoryComplete, AddressOf ACTApp_HistoryCreated
            RemoveHandler MetadataManager.ActFwk.Histories.HistoryDeleted, AddressOf ACTApp_HistoryDeleted

            RemoveHandler MetadataManager.ActFwk.Opportunities.AddOpportunity, AddressOf ACTApp_OpportunityCreated
            RemoveHandler MetadataManager.ActFwk.Opportunities.OpportunityDeleted, AddressOf ACTApp_OpportunityDeleted

            RemoveHandler MetadataManager.ActFwk.Activities.CreateActivityComplete, AddressOf ACTApp_ActivityCreated
            RemoveHandler MetadataManager.ActFwk.Activities.ActivityCleared, AddressOf ACTApp_ActivityCleared

            RemoveHandler Globals.EntityManagerClosed, AddressOf EntityManagerClosed
            RemoveHandler Globals.EntityManagerOpening, AddressOf EntityManagerOpening

            ' Menu items are removed only when the UI exists, which matches where Startup added
            ' them.
            HelperUI.RemoveAllMenuItems()
            ViewMenuLists.Clear()

        End If

        Globals.StopHook()
        _MetadataManager = Nothing
    End Sub


    ''' <summary>
    ''' When a detail view loads, this replays LayoutChanged with that view's current layout. Tabs
    ''' then appear after switching views, even though no layout change event fires. It does nothing
    ''' outside a session.
    ''' </summary>
    Private Sub ViewLoaded(ByVal sender As Object, ByVal e As Act.UI.ViewEventArgs)
        If MetadataManager Is Nothing Then
            Exit Sub
        End If

        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.IContactDetailView" Then
            LayoutChanged(MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Contact))
        End If

        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.ICompanyDetailView" Then
            LayoutChanged(MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Company))
        End If

        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.IGroupDetailView" Then
            LayoutChanged(MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Group))
        End If

        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.IOpportunityDetailView" Then
            LayoutChanged(MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Opportunity))
        End If

    End Sub

    Private Sub ViewUnloaded(ByVal sender As Object, ByVal e As Act.UI.ViewEventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds the tabs for the one detail view that is current. Each branch needs the layout type
    ''' to be that entity or All, and the current view name to match. Because the view name matches
    ''' at most one of the four strings, at most one branch rebuilds. For example, an All layout
    ''' while the company detail view is current skips the contact branch on the view name. The
    ''' company branch then re-fetches the current company layout and rebuilds company tabs if that
    ''' layout reports Company.
    ''' </summary>
    Private Sub LayoutChanged(ByVal layoutInfo As LayoutFileInfo)
        If Not EntityManagerOpened Then

            If (layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Contact OrElse layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.All) AndAlso MetadataManager.ActUI.CurrentViewName = "Act.UI.IContactDetailView" Then
                ' Re-fetching replaces an All layout with the real current contact layout. Tabs
                ' are rebuilt only if that layout is of the Contact type.
                layoutInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Contact)
                If layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Contact Then
                    For Each ContactTab As ACTTabPage In ContactTabs
                        ' Setting the loop variable to Nothing leaves the list unchanged.
                        ' CreateContactTabs clears the list before refilling it.
                        ContactTab.Dispose()
                        ContactTab = Nothing
                    Next
                    CreateContactTabs()
                    For Each ContactTab As ACTTabPage In ContactTabs
                        ' Refreshes the grids of the newly built tabs so they show the current
                        ' record.
                        If Not ContactTab.IsDisposed Then ContactTab.UpdateGrid()
                    Next
                End If
            End If
            If (layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Company OrElse layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.All) AndAlso MetadataManager.ActUI.CurrentViewName = "Act.UI.ICompanyDetailView" Then
                ' Same re-fetch and rebuild as the contact branch, for the company detail view.
                layoutInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Company)
                If layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Company Then
                    For Each CompanyTab As ACTTabPage In CompanyTabs
                        CompanyTab.Dispose()
                        CompanyTab = Nothing
                    Next
                    CreateCompanyTabs()
                    For Each CompanyTab As ACTTabPage In CompanyTabs
                        If Not CompanyTab.IsDisposed Then CompanyTab.UpdateGrid()
                    Next
                End If
            End If
            If (layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Group OrElse layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.All) AndAlso MetadataManager.ActUI.CurrentViewName = "Act.UI.IGroupDetailView" Then
                ' Same re-fetch and rebuild, for the group detail view.
                layoutInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Group)
                If layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Group Then
                    For Each GroupTab As ACTTabPage In GroupTabs
                        GroupTab.Dispose()
                        GroupTab = Nothing
                    Next
                    CreateGroupTabs()
                    For Each GroupTab As ACTTabPage In GroupTabs
                        If Not GroupTab.IsDisposed Then GroupTab.UpdateGrid()
                    Next
                End If
            End If
            If (layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Opportunity OrElse layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.All) AndAlso MetadataManager.ActUI.CurrentViewName = "Act.UI.IOpportunityDetailView" Then
                ' Same re-fetch and rebuild, for the opportunity detail view.
                layoutInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Opportunity)
                If layoutInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Opportunity Then
                    For Each OpportunityTab As ACTTabPage In OpportunityTabs
                        OpportunityTab.Dispose()
                        OpportunityTab = Nothing
                    Next
                    CreateOpportunityTabs()
                    For Each OpportunityTab As ACTTabPage In OpportunityTabs
                        If Not OpportunityTab.IsDisposed Then OpportunityTab.UpdateGrid()
                    Next
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs before a layout switch. It disposes every tab, then detaches Leave handlers from the
    ''' current detail view's pick lists under the "PanelDetail" control. It assumes Find returns at
    ''' least one control, since element 0 is used directly.
    ''' </summary>
    Private Sub LayoutChanging(ByVal layoutInfo As LayoutFileInfo, ByVal cea As System.ComponentModel.CancelEventArgs)
        RemoveAllTabs()
        Dim objControls() As Control = MetadataManager.ActUI.Controls.Find("PanelDetail", True)

        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.IContactDetailView" Then
            SetFieldHandlers(False, objControls(0), GetType(Act.UI.PickList.NuPicklistControl))
        End If
        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.ICompanyDetailView" Then
            SetFieldHandlers(False, objControls(0), GetType(Act.UI.PickList.CompanyPickListControl))
        End If
        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.IGroupDetailView" Then
            SetFieldHandlers(False, objControls(0), GetType(Act.UI.PickList.GroupPickListControl))
        End If
        If MetadataManager.ActUI.CurrentViewName.ToString = "Act.UI.IOpportunityDetailView" Then
            SetFieldHandlers(False, objControls(0), GetType(Act.UI.PickList.OpportunityPickListControl))
        End If
    End Sub

    Private Sub ACTUI_CurrentContactChanging(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Skips the grid refresh when the current contact view reports an ancillary-fields change. The
    ''' flag is read from a non-public field by reflection. If the field is not found, GetField
    ''' returns Nothing and GetValue throws. If the current view is not a ContactBaseView, GetValue
    ''' throws. Either exception is swallowed and the grids are refreshed as usual.
    ''' </summary>
    Private Sub ACTUI_CurrentContactChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Do nothing if this is ancillary changes, causes a flicker
        Try
            Dim GetInAncillaryFieldsChanged As Boolean
            GetInAncillaryFieldsChanged = CBool(GetType(Act.UI.ContactViews.ContactBaseView).GetField("InAncillaryFieldsChanged", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MetadataManager.ActUI.CurrentView))
            If GetInAncillaryFieldsChanged Then
                Exit Sub
            End If
        Catch

        End Try

        ' Each contact tab reloads its grid for the newly current contact.
        For Each ContactTab As ACTTabPage In ContactTabs
            ContactTab.UpdateGrid()
        Next
    End Sub

    Private Sub ACTUI_CurrentCompanyChanging(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Each company tab reloads its grid for the newly current company. There is no
    ''' ancillary-change check here.
    ''' </summary>
    Private Sub ACTUI_CurrentCompanyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        For Each CompanyTab As ACTTabPage In CompanyTabs
            CompanyTab.UpdateGrid()
        Next
    End Sub

    Private Sub ACTUI_CurrentGroupChanging(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ACTUI_CurrentGroupChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each group tab reloads its grid for the newly current group.
        For Each GroupTab As ACTTabPage In GroupTabs
            GroupTab.UpdateGrid()
        Next
    End Sub

    Private Sub ACTUI_CurrentOpportunityChanging(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ACTUI_CurrentOpportunityChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each opportunity tab reloads its grid for the newly current opportunity.
        For Each OpportunityTab As ACTTabPage In OpportunityTabs
            OpportunityTab.UpdateGrid()
        Next
    End Sub

    Private Sub ACTApp_HistoryCreated(ByVal History As Act.Framework.Histories.History)
    End Sub

    Private Sub ACTApp_HistoryDeleted(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ACTApp_OpportunityCreated(ByVal OpportunityName As String, ByVal OpportunityID As System.Guid)
    End Sub

    Private Sub ACTApp_OpportunityDeleted(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ACTApp_ActivityCreated(ByVal Activity As Act.Framework.Activities.IActivity)
    End Sub

    Private Sub ACTApp_ActivityCleared(ByVal Activity As Act.Framework.Activities.IActivity)
    End Sub

    Private Sub EntityManagerClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The flag must be cleared first, because LayoutChanged does nothing while it is set.
        EntityManagerOpened = False
        LayoutChanged(Nothing)
    End Sub

    Private Sub EntityManagerOpening(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tabs are removed before the flag is set. Layout events that fire while the manager is
        ' open then find nothing to rebuild.
        RemoveAllTabs()
        EntityManagerOpened = True
    End Sub

    Private Sub mnuLLCreateMergeWord(ByVal CommandID As String)
        Dim LL As New LLMergeToWord(MetadataManager)
        ' Passing True opens a new license template, using the two custom tables looked up by
        ' fixed name.
        LL.EditTemplate(True, MetadataManager.CTM.CustomTable("Licenses"), MetadataManager.CTM.CustomTable("Buyer Opps"))
    End Sub

    Private Sub mnuLLEditMergeWord(ByVal CommandID As String)
        Dim LL As New LLMergeToWord(MetadataManager)
        ' Passing False edits the existing license template for the same two tables.
        LL.EditTemplate(False, MetadataManager.CTM.CustomTable("Licenses"), MetadataManager.CTM.CustomTable("Buyer Opps"))
    End Sub

    ''' <summary>
    ''' Merges to Word only when a group is current and that group has exactly one row in each
    ''' table. For example, a group with one license row and two buyer opp rows shows the buyer opp
    ''' message and merges nothing. Zero rows also counts as not exactly one.
    ''' </summary>
    Private Sub mnuLLMergeWord(ByVal CommandID As String)
        Dim LicenseTable As CustomTable
        Dim BuyerOppTable As CustomTable
        Dim LicenseRows As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Dim BuyerOppRows As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)

        LicenseTable = MetadataManager.CTM.CustomTable("Licenses")
        BuyerOppTable = MetadataManager.CTM.CustomTable("Buyer Opps")

        'make sure one group is selected.
        Dim Group As Act.Framework.Groups.Group
        Group = MetadataManager.ActUI.ApplicationState.CurrentGroup

        If Not Group Is Nothing Then
            LicenseRows = LicenseTable.GetRows(Group, Nothing)
            BuyerOppRows = BuyerOppTable.GetRows(Group, Nothing)
            If LicenseRows.Count = 1 Then
                If BuyerOppRows.Count = 1 Then
                    'call merge code passing in these two rows and both custom tables.
                    'parms: license and Buyer opp custom entities, license custom table, buyer opp custom table, contact, LLTYpe.both, imagenumber
                    Dim LLMerge As New LLMergeToWord(MetadataManager)
                    ' The contact argument is Nothing, so the merge uses only the two rows and
                    ' their tables.
                    LLMerge.MergeToWord(LicenseRows(0), BuyerOppRows(0), LicenseTable, BuyerOppTable, Nothing, WelvoVia.Designer.LLMergeToWord.MergeTypes.Word)
                Else
                    MsgBox("Cannot merge to Word because there is not exactly one Buyer Opp record associated with this group.", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Else
                MsgBox("Cannot merge to Word because there is not exactly one license record associated with this group.", MsgBoxStyle.Information)
                Exit Sub
            End If
        Else
            MsgBox("You must have a group selected first.", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Same checks and arguments as mnuLLMergeWord, but the merge type is Email.
    ''' </summary>
    Private Sub mnuLLEmailMergeWord(ByVal CommandID As String)
        Dim LicenseTable As CustomTable
        Dim BuyerOppTable As CustomTable
        Dim LicenseRows As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Dim BuyerOppRows As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)

        LicenseTable = MetadataManager.CTM.CustomTable("Licenses")
        BuyerOppTable = MetadataManager.CTM.CustomTable("Buyer Opps")

        'make sure one group is selected.
        Dim Group As Act.Framework.Groups.Group
        Group = MetadataManager.ActUI.ApplicationState.CurrentGroup

        If Not Group Is Nothing Then
            LicenseRows = LicenseTable.GetRows(Group, Nothing)
            BuyerOppRows = BuyerOppTable.GetRows(Group, Nothing)
            If LicenseRows.Count = 1 Then
                If BuyerOppRows.Count = 1 Then
                    'call merge code passing in these two rows and both custom tables.
                    'parms: license and Buyer opp custom entities, license custom table, buyer opp custom table, contact, LLTYpe.both, imagenumber
                    Dim LLMerge As New LLMergeToWord(MetadataManager)
                    LLMerge.MergeToWord(LicenseRows(0), BuyerOppRows(0), LicenseTable, BuyerOppTable, Nothing, WelvoVia.Designer.LLMergeToWord.MergeTypes.Email)
                Else
                    MsgBox("Cannot merge to Word because there is not exactly one Buyer Opp record associated with this group.", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Else
                MsgBox("Cannot merge to Word because there is not exactly one license record associated with this group.", MsgBoxStyle.Information)
                Exit Sub
            End If
        Else
            MsgBox("You must have a group selected first.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens the entity manager modally only when the database is not a subscriber and the user is
    ''' an administrator or manager. Otherwise it explains which condition failed and then shows the
    ''' About box.
    ''' </summary>
    Private Sub mnuSubEntitiesManager(ByVal CommandID As String)
        If MetadataManager.ActFwk.ActDatabase.IsSubscriber = False AndAlso (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager) Then

            Dim newManager As New EntityManager(MetadataManager)
            newManager.ShowDialog(MetadataManager.ActUI)

        Else
            If MetadataManager.ActFwk.ActDatabase.IsSubscriber Then
                MsgBox("You are currently logged into a remote database.  To make changes to this database, you must be logged into the master database.", MsgBoxStyle.Information)
            Else
                MsgBox("You do not have permissions to make modifications to this database.", MsgBoxStyle.Information)
            End If

            Dim AboutDialog As New AboutBox(MetadataManager)
            ' The About box reports on the assembly that defines EntityManager.
            AboutDialog.AppEntryAssembly = [Assembly].GetAssembly(GetType(EntityManager))
            AboutDialog.ShowDialog()

        End If
    End Sub

    ''' <summary>
    ''' Picks the entity from the lowercased view name, testing contact, company, group and
    ''' opportunity in that order. The first match wins. For example, "Act.UI.ICompanyDetailView"
    ''' becomes "act.ui.icompanydetailview", which contains "company", so the current company is
    ''' merged. A view matching none of the four merges nothing.
    ''' </summary>
    Private Sub mnuMergeToWord(ByVal commandID As String)
        Dim mtw As MergeToWord
        mtw = New MergeToWord(MetadataManager)

        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            mtw.PerformMerge(MetadataManager.ActUI.ApplicationState.CurrentContact, MetadataManager.ATM(MetaDataManager.EntityTypes.Contact), Nothing, MergeToWord.MergeTypes.Word)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            mtw.PerformMerge(MetadataManager.ActUI.ApplicationState.CurrentCompany, MetadataManager.ATM(MetaDataManager.EntityTypes.Company), Nothing, MergeToWord.MergeTypes.Word)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            mtw.PerformMerge(MetadataManager.ActUI.ApplicationState.CurrentGroup, MetadataManager.ATM(MetaDataManager.EntityTypes.Group), Nothing, MergeToWord.MergeTypes.Word)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
            mtw.PerformMerge(MetadataManager.ActUI.ApplicationState.CurrentOpportunity, MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity), Nothing, MergeToWord.MergeTypes.Word)
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Builds one merged document per record in the current lookup. The user picks a template, then
    ''' a naming field, then an output folder. Cancelling any of the three dialogs ends the method
    ''' without merging.
    ''' </summary>
    Private Sub mnuMergeToWordOnLookup(ByVal commandID As String)
        Dim mtw As MergeToWord
        mtw = New MergeToWord(MetadataManager)
        Dim dlg As New OpenFileDialog()
        ' Only .adtd templates are listed, starting in the workgroup's Templates folder.
        dlg.Filter = "(*.adtd)|*.adtd"
        dlg.InitialDirectory = MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Templates"
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim fields As List(Of Field) = Nothing
            Dim nameField As Field = Nothing
            Dim ent As ACTEntity = Nothing
            Dim entityList As Act.Framework.MutableEntities.MutableEntityList = Nothing


            'determine which entity we're doing the lookup on
            If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
                ' Field list, entity description and current record list are taken from the same
                ' entity type, chosen by the view name as in mnuMergeToWord.
                fields = MetadataManager.ATM.ACTEntity("contact").FieldDescriptors
                ent = MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
                entityList = MetadataManager.ActUI.ApplicationState.CurrentContactList
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
                fields = MetadataManager.ATM.ACTEntity("company").FieldDescriptors
                ent = MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
                entityList = MetadataManager.ActUI.ApplicationState.CurrentCompanyList
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
                fields = MetadataManager.ATM.ACTEntity("group").FieldDescriptors
                ent = MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
                entityList = MetadataManager.ActUI.ApplicationState.CurrentGroupList
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
                fields = MetadataManager.ATM.ACTEntity("opportunity").FieldDescriptors
                ent = MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity)
                entityList = MetadataManager.ActUI.ApplicationState.CurrentOpportunities
            Else
                Exit Sub
            End If

            'first ask the user which field to use to create unique filenames for the resulting documents. 
            If ent IsNot Nothing AndAlso entityList IsNot Nothing AndAlso fields IsNot Nothing Then
                Dim uf As New SelectField(fields)
                uf.lblDescription.Text = "Select a field that will be used to name your files.  One file will be created for each record in the current lookup.  The filenames will be of the format: [fieldvalue] [date].doc(x)."
                ' On Cancel, nameField stays Nothing and no folder is requested.
                If uf.ShowDialog = Windows.Forms.DialogResult.OK Then
                    nameField = DirectCast(uf.cboFields.SelectedItem, Field)
                End If

                If nameField IsNot Nothing Then
                    'Ask the user which directory to use to place the resulting documents in.
                    Dim fbd As New FolderBrowserDialog()
                    fbd.Description = "Select which folder to place the resulting document files in:"
                    If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        'Loop through all records in the list and merge each.
                        Dim filename As String
                        For Each Item As Act.Framework.MutableEntities.MutableEntity In entityList
                            ' A record whose field value is "Smith" gives "<folder>\Smith
                            ' <short date>". Every character not allowed in a file name is
                            ' turned into "-". Two records with the same value on the same day
                            ' give the same name.
                            filename = nameField.GetValue(Item) & " " & Now.ToShortDateString
                            For Each c As Char In IO.Path.GetInvalidFileNameChars()
                                filename = filename.Replace(c, "-"c)
                            Next
                            filename = fbd.SelectedPath & "\" & filename
                            ' This overload gets the chosen template file and the computed output
                            ' path for each record.
                            mtw.PerformMerge(Item, ent, dlg.FileName, filename, MergeToWord.MergeTypes.Word)
                        Next
                    End If
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Chooses the entity from the view name as in mnuMergeToWord. If no name matches, en stays
    ''' Nothing and is passed on as is. True asks EditTemplate to create a new template.
    ''' </summary>
    Private Sub mnuCreateMergeToWord(ByVal commandID As String)
        Dim en As ACTEntity = Nothing
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity)
        End If
        Dim mtw As New MergeToWord(MetadataManager)
        mtw.EditTemplate(True, en)
    End Sub

    Private Sub mnuEditMergeToWord(ByVal commandID As String)

        Dim en As ACTEntity = Nothing
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
            en = MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity)
        End If
        Dim mtw As New MergeToWord(MetadataManager)
        ' False asks EditTemplate to open an existing template for the entity chosen above.
        mtw.EditTemplate(False, en)
    End Sub


    Private Sub mnuImport(ByVal commandID As String)
        ' The import dialog needs the Importing feature. Without it, Globals.FeatureNotAvailable
        ' is called.
        If MetadataManager.ContainsFeature(Globals.Features.Importing) Then
            Dim Importer As ImportData
            Importer = New ImportData(MetadataManager)
            Importer.ShowDialog(MetadataManager.ActUI)
        Else
            Globals.FeatureNotAvailable()
        End If
    End Sub

    Private Sub mnuMigrate(ByVal CommandID As String)
        ' Migration is gated by the same Importing feature as Import.
        If MetadataManager.ContainsFeature(Globals.Features.Importing) Then
            Dim Migrate As ImportDataFromACT
            Migrate = New ImportDataFromACT(MetadataManager)
            Migrate.ShowDialog(MetadataManager.ActUI)
        Else
            Globals.FeatureNotAvailable()
        End If
    End Sub

    Private Sub mnuDefineCustomTables(ByVal commandID As String)
        ' Opened modally without an owner. Access is limited only by the menu gating in Startup.
        Dim DefineContactsFrm As DefineFields = New DefineFields(MetadataManager)
        DefineContactsFrm.ShowDialog()
    End Sub

    Private Sub mnuDefineScreens(ByVal commandID As String)
        ' Opened modally without an owner, with the same menu gating as DefineFields.
        Dim CustomScreenDesigner As DefineScreens = New DefineScreens(MetadataManager)
        CustomScreenDesigner.ShowDialog()
    End Sub

    ''' <summary>
    ''' A new QuickView is created only when the held one is hidden, so repeated clicks do not stack
    ''' visible windows. If Ctrl is held during the click, the form is docked as a strip on the left
    ''' of its screen's working area. For example, a working area at 0,0 of 1920 by 1040 gives a
    ''' form at 0,0 sized 200 by 1040.
    ''' </summary>
    Private Sub mnuQuickView(ByVal commandID As String)
        If frmQuickView Is Nothing OrElse frmQuickView.Visible = False Then
            frmQuickView = New QuickView(MetadataManager)
            frmQuickView.Show(MetadataManager.ActUI)
            If Control.ModifierKeys = Keys.Control Then
                frmQuickView.StartPosition = FormStartPosition.Manual
                'ADDED to set the size of the form, based on the screen
                Dim r As Rectangle = System.Windows.Forms.Screen.FromControl(frmQuickView).WorkingArea

                frmQuickView.Width = 200
                frmQuickView.Height = r.Height
                frmQuickView.Left = r.Left
                frmQuickView.Top = r.Top

            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the UI assembly and creates a new Main on every click, then passes the current manager
    ''' to LoadAppStore. Nothing here catches a missing file or method.
    ''' </summary>
    Private Sub mnuSolutionCenter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim assem As [Assembly] = [Assembly].LoadFrom(ProgramFilesFolder & "\WelvoVia.SolutionPlace.UI.dll")

        Dim mainType As Type
        mainType = assem.GetType("WelvoVia.SolutionPlace.UI.Main", True)
        Dim loadAppStoreMI As MethodInfo = mainType.GetMethod("LoadAppStore", New Type() {GetType(MetaDataManager)})

        Dim obj As Object = Activator.CreateInstance(mainType)
        loadAppStoreMI.Invoke(obj, New Object() {MetadataManager})

    End Sub

    ''' <summary>
    ''' Disposes every tab in all four lists, resets the loaded flags and empties the lists. Because
    ''' the flags are reset, the next Create*Tabs call attaches field handlers again. It is called
    ''' by LayoutChanging and EntityManagerOpening.
    ''' </summary>
    Public Sub RemoveAllTabs()
        For Each ContactTab As ACTTabPage In ContactTabs
            ContactTab.Dispose()
            ContactTab = Nothing
        Next
        ContactTabsLoaded = False
        ContactTabs.Clear()

        For Each CompanyTab As ACTTabPage In CompanyTabs
            CompanyTab.Dispose()
            CompanyTab = Nothing
        Next
        CompanyTabsLoaded = False
        CompanyTabs.Clear()

        For Each GroupTab As ACTTabPage In GroupTabs
            GroupTab.Dispose()
            GroupTab = Nothing
        Next
        GroupTabsLoaded = False
        GroupTabs.Clear()

        For Each OpportunityTab As ACTTabPage In OpportunityTabs
            OpportunityTab.Dispose()
            OpportunityTab = Nothing
        Next
        OpportunityTabsLoaded = False
        OpportunityTabs.Clear()
    End Sub

    ''' <summary>
    ''' Builds one tab for each enabled child table related to Contact by a relationship that has no
    ''' child field and is marked to show on the layout. A script may adjust each tab before it
    ''' loads. Only tabs whose Load returns True are added to the layout and the list. Field
    ''' handlers are attached after the loop, on the first build only.
    ''' </summary>
    Private Sub CreateContactTabs()
        Dim NewTab As ACTTabPage
        Dim TabScript As Script

        ContactTabs.Clear()

        For Each Relationship As Relationship In MetadataManager.Relationships
            If Relationship.ParentTableName = "Contact" AndAlso Relationship.ChildTableField Is Nothing AndAlso Relationship.ShowLayoutTab Then
                If Not Relationship.ChildTable.IsDisabled Then
                    NewTab = New ACTTabPage(MetadataManager)
                    NewTab.Relationship = Relationship
                    NewTab.ParentEntity = ACTTabPage.EntityTypes.Contact

                    ' The same script, looked up under the name of the ACT event, is fetched for
                    ' every relationship. It runs only when its trigger is not the Screen event.
                    TabScript = MetadataManager.ScriptManager.Script(ScriptManager.Events.ACT.ToString)

                    If Not TabScript Is Nothing AndAlso TabScript.TriggerEvent <> ScriptManager.Events.Screen Then
                        Dim IACTScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(TabScript)
                        If Not IACTScript Is Nothing Then
                            Try
                                ' The script receives the new tab, still unloaded, as the only
                                ' argument. A script error is logged and the tab is still loaded.
                                IACTScript.ACT_OtherEventOccured(IACTScript.EventTypes.TabsLoading, New ScriptRunEventArgs(New Object() {NewTab}))
                            Catch ex As Exception
                                Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If

                    ' A tab whose Load returns False is dropped and never added to the layout.
                    If NewTab.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(NewTab)
                        ContactTabs.Add(NewTab)
                    End If

                End If
            End If
        Next
        ' Handlers are attached only while the flag is False. A second rebuild within the same
        ' layout therefore does not add duplicate Leave handlers. The code assumes
        ' "ContactDetailView" is found somewhere in the main window.
        If ContactTabsLoaded = False Then
            Dim objControls() As Control = MetadataManager.ActUI.Controls.Find("ContactDetailView", True)
            SetFieldHandlers(True, objControls(0), GetType(Act.UI.PickList.NuPicklistControl))
        End If
        ContactTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Same flow as CreateContactTabs, for relationships whose parent table is Company. Handlers
    ''' are attached under "CompanyDetailView" for CompanyPickListControl fields.
    ''' </summary>
    Private Sub CreateCompanyTabs()
        Dim NewTab As ACTTabPage
        Dim TabScript As Script

        CompanyTabs.Clear()

        For Each Relationship As Relationship In MetadataManager.Relationships
            If Relationship.ParentTableName = "Company" AndAlso Relationship.ChildTableField Is Nothing AndAlso Relationship.ShowLayoutTab Then
                If Not Relationship.ChildTable.IsDisabled Then
                    NewTab = New ACTTabPage(MetadataManager)
                    NewTab.Relationship = Relationship
                    NewTab.ParentEntity = ACTTabPage.EntityTypes.Company

                    TabScript = MetadataManager.ScriptManager.Script(ScriptManager.Events.ACT.ToString)

                    If Not TabScript Is Nothing AndAlso TabScript.TriggerEvent <> ScriptManager.Events.Screen Then
                        Dim IACTScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(TabScript)
                        If Not IACTScript Is Nothing Then
                            Try
                                IACTScript.ACT_OtherEventOccured(IACTScript.EventTypes.TabsLoading, New ScriptRunEventArgs(New Object() {NewTab}))
                            Catch ex As Exception
                                Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If

                    ' Only tabs that load are kept.
                    If NewTab.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(NewTab)
                        CompanyTabs.Add(NewTab)
                    End If

                End If
            End If
        Next
        If CompanyTabsLoaded = False Then
            Dim objControls() As Control = MetadataManager.ActUI.Controls.Find("CompanyDetailView", True)
            SetFieldHandlers(True, objControls(0), GetType(Act.UI.PickList.CompanyPickListControl))
        End If
        CompanyTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Same flow as CreateContactTabs, for relationships whose parent table is Group. Handlers are
    ''' attached under "GroupDetailView" for GroupPickListControl fields.
    ''' </summary>
    Private Sub CreateGroupTabs()
        Dim NewTab As ACTTabPage
        Dim TabScript As Script

        GroupTabs.Clear()

        For Each Relationship As Relationship In MetadataManager.Relationships
            If Relationship.ParentTableName = "Group" AndAlso Relationship.ChildTableField Is Nothing AndAlso Relationship.ShowLayoutTab Then
                If Not Relationship.ChildTable.IsDisabled Then
                    NewTab = New ACTTabPage(MetadataManager)
                    NewTab.Relationship = Relationship
                    NewTab.ParentEntity = ACTTabPage.EntityTypes.Group

                    TabScript = MetadataManager.ScriptManager.Script(ScriptManager.Events.ACT.ToString)

                    If Not TabScript Is Nothing AndAlso TabScript.TriggerEvent <> ScriptManager.Events.Screen Then
                        Dim IACTScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(TabScript)
                        If Not IACTScript Is Nothing Then
                            Try
                                IACTScript.ACT_OtherEventOccured(IACTScript.EventTypes.TabsLoading, New ScriptRunEventArgs(New Object() {NewTab}))
                            Catch ex As Exception
                                Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If

                    ' Only tabs that load are kept.
                    If NewTab.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(NewTab)
                        GroupTabs.Add(NewTab)
                    End If

                End If
            End If
        Next
        If GroupTabsLoaded = False Then
            Dim objControls() As Control = MetadataManager.ActUI.Controls.Find("GroupDetailView", True)
            SetFieldHandlers(True, objControls(0), GetType(Act.UI.PickList.GroupPickListControl))
        End If
        GroupTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Same flow as CreateContactTabs, for relationships whose parent table is Opportunity.
    ''' Handlers are attached under "OpportunityDetailView" for OpportunityPickListControl fields.
    ''' </summary>
    Private Sub CreateOpportunityTabs()
        Dim NewTab As ACTTabPage
        Dim TabScript As Script

        OpportunityTabs.Clear()

        For Each Relationship As Relationship In MetadataManager.Relationships
            If Relationship.ParentTableName = "Opportunity" AndAlso Relationship.ChildTableField Is Nothing AndAlso Relationship.ShowLayoutTab Then
                If Not Relationship.ChildTable.IsDisabled Then
                    NewTab = New ACTTabPage(MetadataManager)
                    NewTab.Relationship = Relationship
                    NewTab.ParentEntity = ACTTabPage.EntityTypes.Opportunity

                    TabScript = MetadataManager.ScriptManager.Script(ScriptManager.Events.ACT.ToString)

                    If Not TabScript Is Nothing AndAlso TabScript.TriggerEvent <> ScriptManager.Events.Screen Then
                        Dim IACTScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(TabScript)
                        If Not IACTScript Is Nothing Then
                            Try
                                IACTScript.ACT_OtherEventOccured(IACTScript.EventTypes.TabsLoading, New ScriptRunEventArgs(New Object() {NewTab}))
                            Catch ex As Exception
                                Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If

                    ' Only tabs that load are kept.
                    If NewTab.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(NewTab)
                        OpportunityTabs.Add(NewTab)
                    End If

                End If
            End If
        Next
        If OpportunityTabsLoaded = False Then
            Dim objControls() As Control = MetadataManager.ActUI.Controls.Find("OpportunityDetailView", True)
            SetFieldHandlers(True, objControls(0), GetType(Act.UI.PickList.OpportunityPickListControl))
        End If
        OpportunityTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Walks the control tree under Control, adding or removing ACTUI_ExitField as a Leave handler
    ''' on the inner control of each matching field. A removal finds the same inner control through
    ''' the same search, so it detaches what an earlier add attached. Matched controls are not
    ''' searched further, and every other control is searched recursively.
    ''' </summary>
    Private Sub SetFieldHandlers(ByVal AddEventHandler As Boolean, ByVal Control As System.Windows.Forms.Control, ByVal ControlType As System.Type)
        Dim Lookup As Control
        Dim RootLookup As Control

        For Each Lookup In Control.Controls
            RootLookup = Nothing
            ' IsAssignableFrom is true when ControlType is the control's own type or derives from
            ' it.
            If Lookup.GetType().IsAssignableFrom(ControlType) Then
                Try
                    Dim PickList As Act.UI.PickList.BasePickListControl
                    PickList = CType(Lookup, Act.UI.PickList.BasePickListControl)

                    ' Fields with any of these four field-type values are searched by type name
                    ' for "DatePicker". All others are searched by type for GenericComboBox, as
                    ' are fields with no descriptor.
                    If Not PickList.MutableEntityFieldDescriptor Is Nothing AndAlso _
                        (PickList.MutableEntityFieldDescriptor.ACTFieldType = CType(10, Act.Framework.Database.FieldDataType) OrElse _
                        PickList.MutableEntityFieldDescriptor.ACTFieldType = CType(12, Act.Framework.Database.FieldDataType) OrElse _
                        PickList.MutableEntityFieldDescriptor.ACTFieldType = CType(11, Act.Framework.Database.FieldDataType) OrElse _
                        PickList.MutableEntityFieldDescriptor.ACTFieldType = CType(13, Act.Framework.Database.FieldDataType)) Then

                        RootLookup = GetRootControl(PickList, "DatePicker")
                    Else
                        RootLookup = GetRootControl(PickList, GetType(Act.Shared.Windows.Forms.GenericComboBox))
                    End If
                Catch ex As Exception
                    Log.WriteToLog("There was an error setting a field handler.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            ElseIf Lookup.GetType().IsSubclassOf(GetType(Act.Shared.Windows.Forms.ActCheckBox)) Then
                Try
                    RootLookup = GetRootControl(Lookup, GetType(Act.Shared.Windows.Forms.ActCheckBox))
                Catch ex As Exception
                    Log.WriteToLog("There was an error setting a field handler.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            Else
                ' A control that is neither a pick list nor a check box is searched again for
                ' fields among its children.
                SetFieldHandlers(AddEventHandler, Lookup, ControlType)
            End If

            ' When no inner control was found, or the search threw, nothing is attached or removed
            ' for this field.
            If Not RootLookup Is Nothing Then
                If AddEventHandler Then
                    AddHandler RootLookup.Leave, AddressOf ACTUI_ExitField
                Else
                    RemoveHandler RootLookup.Leave, AddressOf ACTUI_ExitField
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' A depth-first search that returns the first descendant whose type name contains FindName.
    ''' ParentField itself is never tested, and Nothing comes back when nothing matches. For
    ''' example, a pick list holding a panel whose child type name contains "DatePicker" returns
    ''' that child.
    ''' </summary>
    Private Function GetRootControl(ByVal ParentField As Control, ByVal FindName As String) As Control
        Dim SubControl As Control
        Dim Found As Control

        For Each SubControl In ParentField.Controls
            If SubControl.GetType.Name.Contains(FindName) Then
                Return SubControl
            Else
                Found = GetRootControl(SubControl, FindName)
                If Found IsNot Nothing Then Return Found
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns ParentField itself if it matches, otherwise the first match among its children,
    ''' searched depth-first. A control matches when its type is FindType, a base of FindType, or
    ''' derives from FindType.
    ''' </summary>
    Private Function GetRootControl(ByVal ParentField As Control, ByVal FindType As System.Type) As Control
        Dim SubControl As Control
        Dim Found As Control

        If ParentField.GetType.IsAssignableFrom(FindType) OrElse ParentField.GetType.IsSubclassOf(FindType) Then Return ParentField

        For Each SubControl In ParentField.Controls
            If SubControl.GetType.IsAssignableFrom(FindType) OrElse SubControl.GetType.IsSubclassOf(FindType) Then Return SubControl
            Found = GetRootControl(SubControl, FindType)
            If Found IsNot Nothing Then Return Found
        Next

        Return Nothing
    End Function

End Class
