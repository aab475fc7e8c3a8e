''' <summary>
''' Hooks a custom-table designer into the Act host application. A shared instance created with the
''' type receives OnLoadPlugin's call and waits for logon. At logon it builds a metadata manager,
''' loads metadata and scripts, subscribes to host UI and data events, adds menu items and injects
''' custom tab pages into the contact, company and group detail layouts. Host events go to handlers
''' that rebuild tabs, refresh their grids and forward the event to the compiled global script when
''' one exists and is not screen-triggered. Menu handlers open designer forms or run document merges
''' against the current view's record or lookup. Logoff reverses the logon steps and drops the
''' manager, so the manager, handlers, menus and tabs are rebuilt for each session.
''' </summary>
Public Class ACTPlugin
    Implements Act.UI.IPlugin



#Region "Plug-in initialization"

    ''' <summary>
    ''' Backing field for MetadataManager. It is set at each logon and set to Nothing at logoff, so
    ''' any member that reads the property before the first logon or after logoff gets Nothing.
    ''' </summary>
    Dim _MetadataManager As MetaDataManager

    Friend ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    ''' <summary>
    ''' Shared instance created when the class is first used. OnLoadPlugin routes the host's load
    ''' call to it, so the logon and logoff subscriptions made in OnLoad belong to this one object.
    ''' </summary>
    Private Shared App As New ACTPlugin
    Public Shared Sub OnLoadPlugin(ByVal actApp As Act.UI.ActApplication)
        App.OnLoad(actApp)
    End Sub

    ''' <summary>
    ''' Each flag records whether the Validating handlers for that detail view's field controls are
    ''' already attached. RemoveAllTabs clears them, so the next call of the matching tab-building
    ''' method attaches the handlers once rather than stacking a duplicate subscription on every
    ''' layout rebuild.
    ''' </summary>
    Private ContactTabsLoaded As Boolean
    Private CompanyTabsLoaded As Boolean
    Private GroupTabsLoaded As Boolean
    Private OpportunityTabsLoaded As Boolean

    ''' <summary>
    ''' Tab pages currently added to each detail layout. Each tab-building method clears its own
    ''' list before refilling it, and RemoveAllTabs disposes and clears all four.
    ''' </summary>
    Private ContactTabs As New List(Of ACTTabPage)
    Private CompanyTabs As New List(Of ACTTabPage)
    Private GroupTabs As New List(Of ACTTabPage)
    Private OpportunityTabs As New List(Of ACTTabPage)

    Private Menus As New ArrayList
    ''' <summary>
    ''' Cleared at logoff together with the menu items.
    ''' </summary>
    Private ViewMenuLists As New Hashtable
    ''' <summary>
    ''' The single QuickView form. mnuQuickView replaces it when it is missing or hidden, and logoff
    ''' closes it.
    ''' </summary>
    Private frmQuickView As New QuickView(MetadataManager)

    ''' <summary>
    ''' When False, logon still loads metadata, scripts and menus but subscribes to none of the
    ''' view, record, history, opportunity, activity or entity-manager events. Logoff removes them
    ''' regardless, which VB permits for handlers that were never added.
    ''' </summary>
    Public CreateEventHandlers As Boolean = True

    Public ActApp As Act.UI.ActApplication
    Public ActFwk As Act.Framework.ActFramework

    ''' <summary>
    ''' Only stores the host application and subscribes to logon and logoff. All real setup waits
    ''' for AfterLogon, because the framework and UI objects it needs belong to a logged-on session.
    ''' A failure here is shown in a message box instead of propagating to the host.
    ''' </summary>
    Public Sub OnLoad(ByVal actApplication As Act.UI.ActApplication) Implements Act.UI.IPlugin.OnLoad
        Try
            ActApp = actApplication
            AddHandler actApplication.AfterLogon, AddressOf ACTApp_Logon
            AddHandler actApplication.BeforeLogoff, AddressOf ACTApp_BeforeLogOff


        Catch generalEx As Exception
            MsgBox("There was an error starting WelvoVia Designer: " & generalEx.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes OnLoad. It names the same method targets as the AddHandler calls so that the
    ''' delegates match and are actually removed.
    ''' </summary>
    Public Sub OnUnLoad() Implements Act.UI.IPlugin.OnUnLoad
        RemoveHandler ActApp.AfterLogon, AddressOf ACTApp_Logon
        RemoveHandler ActApp.BeforeLogoff, AddressOf ACTApp_BeforeLogOff
    End Sub


    ''' <summary>
    ''' Builds the session in this order: manager, globals, activation check, and then, only for a
    ''' licensed edition, scripts, metadata, personal settings, permissions, event hooks, the global
    ''' logon script, menus, the hidden reference control and the welcome window. The order matters:
    ''' Globals.Initialize needs the manager, scripts must exist before they are compiled, and
    ''' metadata must be loaded before relationships, tables and menus can be read.
    ''' </summary>
    Public Sub ACTApp_Logon(ByVal sender As Object, ByVal e As EventArgs)
        ' does all the sport to push the new view, once logon has occured
        '

        _MetadataManager = New MetaDataManager(ActApp.ActFramework, ActApp)

        Globals.Initialize(Me, MetadataManager)


        Log.WriteToEventLog("Starting WelvoVia Designer DLL")

        Log.WriteToEventLog("Checking Designer Activation")

        ' Activate must run before Edition is read. An empty edition or "None" skips all remaining
        ' setup, so no scripts, hooks, menus or tabs appear for that session.
        MetadataManager.Activate()

        If MetadataManager.Edition = "" OrElse MetadataManager.Edition = "None" Then
            'explicitly do nothing
        Else

            Log.WriteToEventLog("Activation Verified: " & MetadataManager.Edition)
            If Not MetadataManager.ContainsFeature(Globals.Features.MoreThanOneTable) Then
                ' Without the multi-table feature, templates are taken from a "Single Table"
                ' subfolder of the configured template folder.
                Globals.TemplateFolder &= "\Single Table"
            End If

            Try


                If Not ActApp Is Nothing Then


                    Try
                        Log.WriteToLog("Creating Script Manager", Log.DiagnosticLevel.InfoLog)
                        ' Any script manager left over from an earlier session has its scripts
                        ' cleared before a new one replaces it. A failure at this point is logged
                        ' and logon continues.
                        If Not MetadataManager.ScriptManager Is Nothing Then
                            MetadataManager.ScriptManager.ClearScripts()
                        End If
                        MetadataManager.ScriptManager = New WelvoVia.Designer.Scripting.ScriptManager(ActApp.ActFramework, ActApp, MetadataManager)

                    Catch err As Exception
                        Log.WriteToLog("There was a problem starting the WelvoVia Designer Scripting Engine.", Log.DiagnosticLevel.ErrorLog, False)
                    End Try

                    ' Resetting these flags makes the first tab build of the session attach the
                    ' field handlers.
                    ContactTabsLoaded = False
                    CompanyTabsLoaded = False
                    GroupTabsLoaded = False
                    '-------------------------------
                    ' Load XML data
                    Log.WriteToLog("Loading metadata file", Log.DiagnosticLevel.WarningLog)
                    ' Returning here skips the event hooks, the menus and the hidden control,
                    ' which leaves the plugin inert for the session. Logoff still runs its
                    ' removals.
                    If Not MetadataManager.LoadMetaData Then Exit Sub

                    Log.WriteToLog("Loading personal settings", Log.DiagnosticLevel.InfoLog)
                    MetadataManager.LoadPersonalSettingsFromFile()

                    'set boolean variables so we don't have to check group membership every 2 seconds.
                    Log.WriteToLog("Setting user permissions", Log.DiagnosticLevel.InfoLog)
                    Globals.SetPermissionsFlags()

                    'compile the scripts
                    Log.WriteToLog("Compiling Scripts", Log.DiagnosticLevel.InfoLog)

                    ' Compile errors are only logged and logon continues, so menus and tabs still
                    ' appear even when scripts cannot run.
                    Try
                        MetadataManager.ScriptManager.CompileScripts()
                    Catch err As Exception
                        Log.WriteToLog("Error compiling scripts.  ", err, Log.DiagnosticLevel.ErrorLog)
                    End Try
                    If Not MetadataManager.ActUI Is Nothing Then

                        ' Each subscription here has a matching RemoveHandler in
                        ' ACTApp_BeforeLogOff. A hook added here but not removed there would keep
                        ' firing after logoff, when MetadataManager returns Nothing.
                        If CreateEventHandlers Then
                            ' Create hooks to ACT!
                            AddHandler MetadataManager.ActUI.ViewLoaded, AddressOf ViewLoaded
                            AddHandler MetadataManager.ActUI.ViewUnloaded, AddressOf ViewUnloaded
                            AddHandler MetadataManager.ActUI.ApplicationState.LayoutChanged, AddressOf LayoutChanged
                            AddHandler MetadataManager.ActUI.ApplicationState.LayoutChanging, AddressOf LayoutChanging


                            AddHandler MetadataManager.ActUI.CurrentContactChanging, AddressOf ACTUI_CurrentContactChanging
                            AddHandler MetadataManager.ActUI.CurrentContactChanged, AddressOf ACTUI_CurrentContactChanged

                            AddHandler MetadataManager.ActUI.CurrentCompanyChanging, AddressOf ACTUI_CurrentCompanyChanging
                            AddHandler MetadataManager.ActUI.CurrentCompanyChanged, AddressOf ACTUI_CurrentCompanyChanged

                            AddHandler MetadataManager.ActUI.CurrentGroupChanging, AddressOf ACTUI_CurrentGroupChanging
                            AddHandler MetadataManager.ActUI.CurrentGroupChanged, AddressOf ACTUI_CurrentGroupChanged


                            ' These framework data events pass created or deleted histories,
                            ' opportunities and activities to the global script. They fire
                            ' regardless of which view is shown.
                            AddHandler MetadataManager.ActFwk.Histories.CreateHistoryComplete, AddressOf ACTApp_HistoryCreated
                            AddHandler MetadataManager.ActFwk.Histories.HistoryDeleted, AddressOf ACTApp_HistoryDeleted

                            AddHandler MetadataManager.ActFwk.Opportunities.AddOpportunity, AddressOf ACTApp_OpportunityCreated
                            AddHandler MetadataManager.ActFwk.Opportunities.OpportunityDeleted, AddressOf ACTApp_OpportunityDeleted


                            AddHandler MetadataManager.ActFwk.Activities.CreateActivityComplete, AddressOf ACTApp_ActivityCreated
                            AddHandler MetadataManager.ActFwk.Activities.ActivityCleared, AddressOf ACTApp_ActivityCleared


                            ' Opening the entity manager tears the tabs down and closing it
                            ' rebuilds them; see EntityManagerOpening and EntityManagerClosed.
                            AddHandler Globals.EntityManagerClosed, AddressOf EntityManagerClosed
                            AddHandler Globals.EntityManagerOpening, AddressOf EntityManagerOpening

                        End If

                        ' The logon script runs only when the scripting feature is present. Unlike
                        ' the other places that call the global script, this one does not check
                        ' the script's trigger event.
                        If MetadataManager.ContainsFeature(Globals.Features.Scripting) Then
                            Try

                                Log.WriteToLog("Running the ACT! logon script.", Log.DiagnosticLevel.InfoLog)

                                Dim ACTScript As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT)
                                If Not ACTScript Is Nothing Then
                                    Dim ACTScriptClass As IACTScript = MetadataManager.ScriptManager.GetIACTScript(ACTScript)
                                    If Not ACTScriptClass Is Nothing Then
                                        ACTScriptClass.ACT_AfterLogon(New ScriptRunEventArgs)

                                    End If
                                End If

                            Catch err As Exception
                                Log.WriteToLog("There was an error running a global script.", err, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If

                        ' Menu paths are slash-separated. ACTApp_BeforeLogOff removes every added
                        ' item through UIHelper.RemoveAllMenuItems.
                        Dim menuHelper As UIHelper = New UIHelper(MetadataManager)
                        Log.WriteToLog("Adding menu items", Log.DiagnosticLevel.InfoLog)

                        '***Main Menu***

                        menuHelper.AddMenuItem("Tools/WelvoVia DesignerManager", _
                            "WelvoVia Designer - Manager", _
                            New Act.UI.CommandHandler(AddressOf mnuSubEntitiesManager))


                        ' The design-time items appear only on a non-remote database and only for
                        ' an administrator or manager. As a result, the last argument of each call
                        ' inside this block is True whenever the block runs.
                        If MetadataManager.IsRemoteDatabase = False AndAlso (MetadataManager.IsUserManager OrElse MetadataManager.IsUserAdministrator) Then

                            menuHelper.AddMenuItem("Tools/DefineCustomTables", _
                                              "Define Custom Tables...", _
                                              New Act.UI.CommandHandler(AddressOf mnuDefineCustomTables), _
                                              "&Define Fields...", _
                                              MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager)

                            menuHelper.AddMenuItem("Tools/TaldaTroQuickView", _
                                                "WelvoVia Designer - QuickView", _
                                                New Act.UI.CommandHandler(AddressOf mnuQuickView), _
                                                "WelvoVia Designer - Manager", _
                                                MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager)

                            menuHelper.AddMenuItem("Tools/DefineScreens", _
                                              "Design Custom Table Screens", _
                                              New Act.UI.CommandHandler(AddressOf mnuDefineScreens), _
                                              "Desi&gn Dashboards...", _
                                              MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager)


                        End If

                        ' The migrate and import items are added for every user. Their last
                        ' argument carries the administrator-or-manager test, and both handlers
                        ' also require the importing feature.
                        menuHelper.AddMenuItem("File/DesignerMigrate", _
                                             "WelvoVia Designer Migrate Data", _
                                             New Act.UI.CommandHandler(AddressOf mnuMigrate), _
                                             "&Export...", _
                                             MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager)

                        menuHelper.AddMenuItem("File/DesignerImport", _
                                             "WelvoVia Designer Import", _
                                             New Act.UI.CommandHandler(AddressOf mnuImport), _
                                             "&Export...", _
                                             MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager)

                        ' Parent entry with no handler. The merge items below are placed beneath
                        ' it by extending its path.
                        menuHelper.AddMenuItem("Write/TaldaTro", "Designer", Nothing, , , My.Resources.thumbnailsmall16)
                        menuHelper.AddMenuItem("Write/TaldaTro/MergeToWord", "Merge to Word", New Act.UI.CommandHandler(AddressOf mnuMergeToWord), , , My.Resources.WordExport)

                        ' The merge over the whole lookup is offered only when either of these two
                        ' custom options is set.
                        If Globals.CheckCustomOption("WelvoVia") OrElse Globals.CheckCustomOption("Rider Group") Then
                            menuHelper.AddMenuItem("Write/TaldaTro/MergeToWordOnLookup", "Merge to Word on Lookup", New Act.UI.CommandHandler(AddressOf mnuMergeToWordOnLookup), , , My.Resources.WordExport)
                        End If

                        menuHelper.AddMenuItem("Write/TaldaTro/CreateMergeToWordTemplate", "Create Template", New Act.UI.CommandHandler(AddressOf mnuCreateMergeToWord), , , My.Resources.WordNewSmall, True)
                        menuHelper.AddMenuItem("Write/TaldaTro/EditMergeToWordTemplate", "Edit Template", New Act.UI.CommandHandler(AddressOf mnuEditMergeToWord), , , My.Resources.WordOpenSmall)

                        ' The four LL items appear only when this custom option is set. Their
                        ' handlers look up two custom tables by fixed names.
                        If Globals.CheckCustomOption("Liquor License") Then
                            menuHelper.AddMenuItem("Write/LLCreateMergeWord", "Create New License Word Template", New Act.UI.CommandHandler(AddressOf mnuLLCreateMergeWord))
                            menuHelper.AddMenuItem("Write/LLEditMergeWord", "Edit License Word Template", New Act.UI.CommandHandler(AddressOf mnuLLEditMergeWord))
                            menuHelper.AddMenuItem("Write/LLMergeWord", "Merge License Info To Word", New Act.UI.CommandHandler(AddressOf mnuLLMergeWord))
                            menuHelper.AddMenuItem("Write/LLEmailMergeWord", "Merge License Info To Email", New Act.UI.CommandHandler(AddressOf mnuLLEmailMergeWord))
                        End If

                        ' Adds one lookup item and one list item per custom table, each controlled
                        ' by that table's own flag. The table name forms the menu path, the
                        ' display name forms the caption, and all of these items share UIHelper's
                        ' handlers.
                        For Each table As CustomTable In MetadataManager.CTM.CustomTables

                            If table.ShowInLookupMenu Then
                                menuHelper.AddMenuItem("Lookup/" & table.Name, _
                                                     table.DisplayName, _
                                                     AddressOf menuHelper.mnuCSELookup, _
                                                     "&Other Fields...")

                            End If

                            If table.ShowListView Then
                                menuHelper.AddMenuItem("View/" & table.Name, _
                                                     table.DisplayName & " List", _
                                                     AddressOf menuHelper.mnuCSEList, _
                                                     "Mini-c&alendar")
                            End If
                        Next

                        ' Create reference to Designer from ACT!
                        Log.WriteToLog("Creating a reference of Designer in ACT!", Log.DiagnosticLevel.InfoLog)

                        ' This hidden control is named "TaldaTro" and carries the manager in its
                        ' Tag. Anything holding the ACT window can reach the manager through a
                        ' control search by that name.
                        Dim ptrDesigner As Control
                        ptrDesigner = New Control
                        ptrDesigner.Name = "TaldaTro"
                        ptrDesigner.Tag = MetadataManager
                        ptrDesigner.Visible = False

                        ' Added to the host window's control collection, so logoff can remove it
                        ' by its Name through RemoveByKey.
                        MetadataManager.ActUI.Controls.Add(ptrDesigner)

                        ' The welcome window is shown only when it is enabled, the user is an
                        ' administrator or manager, and the database is not remote. The host
                        ' window owns it.
                        If Globals.ShowWelcomeScreen AndAlso (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager) AndAlso Not MetadataManager.IsRemoteDatabase Then

                            Dim welcome As New WelcomeWindow(MetadataManager)
                            welcome.Show(MetadataManager.ActUI)
                        End If

                    End If
                End If
            Catch ex As Exception
                Log.WriteToLog("There was an unexpected error starting WelvoVia Designer.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reverses ACTApp_Logon. It saves and clears personal settings, closes QuickView, runs the
    ''' global logoff script, removes every event subscription, menu item and the hidden control,
    ''' stops the keyboard hook, and finally drops the manager. The manager is released last because
    ''' every earlier step reads it.
    ''' </summary>
    Public Sub ACTApp_BeforeLogOff(ByVal sender As Object, ByVal e As EventArgs)
        ' removes all the hooks into ACT when logging off
        MetadataManager.SavePersonalSettingsToFile()
        Globals.PersonalFile = ""

        If Not frmQuickView Is Nothing Then
            frmQuickView.Close()
        End If

        ' The global script is looked up by the ACT event key. A script whose trigger event is
        ' Screen belongs to a screen and is skipped, and GetIACTScript can return Nothing, which
        ' is skipped as well. The event handlers below follow the same pattern.
        Dim logoffScript As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not logoffScript Is Nothing AndAlso logoffScript.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim logoffScriptClass As IACTScript = MetadataManager.ScriptManager.GetIACTScript(logoffScript)
            If Not logoffScriptClass Is Nothing Then
                logoffScriptClass.ACT_BeforeLogOff(New ScriptRunEventArgs)
            End If
        End If
        ' These removals mirror the AddHandler calls in ACTApp_Logon one for one, followed by the
        ' menu and hidden-control cleanup. The whole block is skipped when the manager has no host
        ' UI.
        If Not MetadataManager.ActUI Is Nothing Then
            RemoveHandler MetadataManager.ActUI.ViewLoaded, AddressOf ViewLoaded
            RemoveHandler MetadataManager.ActUI.ViewUnloaded, AddressOf ViewUnloaded
            RemoveHandler MetadataManager.ActUI.ApplicationState.LayoutChanged, AddressOf LayoutChanged
            RemoveHandler MetadataManager.ActUI.ApplicationState.LayoutChanging, AddressOf LayoutChanging

            RemoveHandler MetadataManager.ActUI.CurrentContactChanging, AddressOf ACTUI_CurrentContactChanging
            RemoveHandler MetadataManager.ActUI.CurrentContactChanged, AddressOf ACTUI_CurrentContactChanged
            RemoveHandler MetadataManager.ActUI.CurrentCompanyChanging, AddressOf ACTUI_CurrentCompanyChanging
            RemoveHandler MetadataManager.ActUI.CurrentCompanyChanged, AddressOf ACTUI_CurrentCompanyChanged
            RemoveHandler MetadataManager.ActUI.CurrentGroupChanging, AddressOf ACTUI_CurrentGroupChanging
            RemoveHandler MetadataManager.ActUI.CurrentGroupChanged, AddressOf ACTUI_CurrentGroupChanged

            RemoveHandler MetadataManager.ActFwk.Histories.CreateHistoryComplete, AddressOf ACTApp_HistoryCreated
            RemoveHandler MetadataManager.ActFwk.Histories.HistoryDeleted, AddressOf ACTApp_HistoryDeleted

            RemoveHandler MetadataManager.ActFwk.Opportunities.AddOpportunity, AddressOf ACTApp_OpportunityCreated
            RemoveHandler MetadataManager.ActFwk.Opportunities.OpportunityDeleted, AddressOf ACTApp_OpportunityDeleted

            RemoveHandler MetadataManager.ActFwk.Activities.CreateActivityComplete, AddressOf ACTApp_ActivityCreated
            RemoveHandler MetadataManager.ActFwk.Activities.ActivityCleared, AddressOf ACTApp_ActivityCleared

            RemoveHandler Globals.EntityManagerClosed, AddressOf EntityManagerClosed
            RemoveHandler Globals.EntityManagerOpening, AddressOf EntityManagerOpening


            Dim ui As UIHelper = New UIHelper(MetadataManager)
            ui.RemoveAllMenuItems()
            ViewMenuLists.Clear()
            ' RemoveByKey matches the Name assigned at logon, so the two strings must stay
            ' identical.
            MetadataManager.ActUI.Controls.RemoveByKey("TaldaTro")

        End If
        'uninstall keyboard hook.
        Globals.StopHook()

        ' From here until the next logon builds a new manager, MetadataManager returns Nothing.
        _MetadataManager = Nothing
    End Sub

#End Region

#Region "Event Handlers"


    ''' <summary>
    ''' Maps the current view name to a layout type and reuses LayoutChanged with the layout
    ''' currently assigned to that type, so a freshly shown detail view gets its custom tabs.
    ''' Afterwards the global script receives a ViewLoaded event.
    ''' </summary>
    Private Sub ViewLoaded(ByVal sender As System.Object, ByVal e As Act.UI.ViewEventArgs)
        ' New view is push to ACT!

        ' ascertain which view is current (Company, Contact. Opportunity etc) and then change
        ' the menu title to the correct one


        If MetadataManager.ActUI.CurrentViewName.ToString() = "Act.UI.IContactDetailView" Then
            ' For example, when the view name is "Act.UI.IContactDetailView", only this call runs
            ' and LayoutChanged rebuilds the contact tabs. The name tests exclude each other, so
            ' at most one rebuild happens per view load.
            LayoutChanged(MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Contact))
        End If
        If MetadataManager.ActUI.CurrentViewName.ToString() = "Act.UI.ICompanyDetailView" Then
            LayoutChanged(MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Company))
        End If
        If MetadataManager.ActUI.CurrentViewName.ToString() = "Act.UI.IGroupDetailView" Then
            LayoutChanged(MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Group))
        End If
        If MetadataManager.ActUI.CurrentViewName.ToString() = "Act.UI.IOpportunityDetailView" Then
        End If


        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim scriptClass As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)

            If Not scriptClass Is Nothing AndAlso Not script Is Nothing Then
                Try
                    scriptClass.ACT_OtherEventOccured(IACTScript.EventTypes.ViewLoaded, New ScriptRunEventArgs)
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub

    Private Sub ViewUnloaded(ByVal sender As System.Object, ByVal e As Act.UI.ViewEventArgs)
        ' called each time a view is unloaded
    End Sub

    ''' <summary>
    ''' Rebuilds the custom tabs for whichever detail view is current, but only when the incoming
    ''' layout type is that view's type or All. The current layout is fetched again and its type
    ''' rechecked before the old pages are disposed and new ones built. While the entity manager is
    ''' open the method does nothing, and EntityManagerClosed calls it again afterwards.
    ''' </summary>
    Private Sub LayoutChanged(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo)
        ' A new layout is being used within Act.  The list of custom tables needs to be reloaded

        If EntityManagerOpened Then Exit Sub


        ' Example: a company layout change while the contact view is shown fails the view-name
        ' test both here and in the company block, so no tabs are rebuilt.
        If (layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Contact OrElse layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.All) AndAlso MetadataManager.ActUI.CurrentViewName = "Act.UI.IContactDetailView" Then
            layoutFileInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Contact)
            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Contact Then
                Dim ctb As ACTTabPage
                ' The old pages are disposed here. CreateContactTabs then clears the list, so the
                ' disposed pages are dropped before the new ones are added.
                For Each ctb In ContactTabs
                    ctb.Dispose()
                    ctb = Nothing
                Next
                Me.CreateContactTabs()


                ' Grids are filled after creation so the new tabs show rows for the current
                ' record. Disposed pages are skipped.
                For Each tbp As ACTTabPage In ContactTabs
                    If Not tbp.IsDisposed Then
                        tbp.UpdateGrid()
                    End If
                Next

            End If
        End If
        ' Same steps as the contact block, applied to the company view and its tab list.
        If (layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Company OrElse layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.All) AndAlso MetadataManager.ActUI.CurrentViewName = "Act.UI.ICompanyDetailView" Then
            layoutFileInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Company)
            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Company Then
                Dim ctb As ACTTabPage
                For Each ctb In CompanyTabs
                    ctb.Dispose()
                    ctb = Nothing
                Next
                Me.CreateCompanyTabs()
                For Each tbp As ACTTabPage In CompanyTabs
                    If Not tbp.IsDisposed Then
                        tbp.UpdateGrid()
                    End If
                Next
            End If
        End If
        ' Same steps again, applied to the group view and its tab list.
        If (layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Group OrElse layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.All) AndAlso MetadataManager.ActUI.CurrentViewName = "Act.UI.IGroupDetailView" Then
            layoutFileInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(Act.UI.LayoutDesigner.LayoutType.Group)
            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Group Then
                Dim ctb As ACTTabPage
                For Each ctb In GroupTabs
                    ctb.Dispose()
                    ctb = Nothing
                Next

                Me.CreateGroupTabs()
                For Each tbp As ACTTabPage In GroupTabs
                    If Not tbp.IsDisposed Then
                        tbp.UpdateGrid()
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before the host switches layout. All custom tabs are disposed first. Then the
    ''' Validating handlers are detached from the field controls of the current detail view, found
    ''' under the control named "PanelDetail" and using the pick-list type that view uses.
    ''' </summary>
    Private Sub LayoutChanging(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo, ByVal cea As System.ComponentModel.CancelEventArgs)
        RemoveAllTabs()

        ' Find searches all descendants, and only the first match is used below.
        Dim PanelDetail() As Control = MetadataManager.ActUI.Controls.Find("PanelDetail", True)
        If MetadataManager.ActUI.CurrentViewName.ToString() = "Act.UI.IContactDetailView" Then
            SetFieldHandlers(False, PanelDetail(0), GetType(Act.UI.PickList.NuPicklistControl))

        End If
        If MetadataManager.ActUI.CurrentViewName.ToString() = "Act.UI.ICompanyDetailView" Then
            SetFieldHandlers(False, PanelDetail(0), GetType(Act.UI.PickList.CompanyPickListControl))

        End If
        If MetadataManager.ActUI.CurrentViewName.ToString() = "Act.UI.IGroupDetailView" Then
            SetFieldHandlers(False, PanelDetail(0), GetType(Act.UI.PickList.GroupPickListControl))

        End If
    End Sub


    Private Sub ACTUI_CurrentContactChanging(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Before refreshing, it reads a non-public field of the current contact view by reflection,
    ''' and when that flag is True the refresh and the script call are skipped. Any failure while
    ''' reading it, such as a view of another type or a missing field, is swallowed and the refresh
    ''' goes ahead.
    ''' </summary>
    Private Sub ACTUI_CurrentContactChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Contact record changed.  Perform the last validation and pass through

        Try
            Dim inAncillaryFieldsChanged As Boolean = CBool(GetType(Act.UI.ContactViews.ContactBaseView).GetField("InAncillaryFieldsChanged", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(MetadataManager.ActUI.CurrentView))
            If inAncillaryFieldsChanged Then Exit Sub
        Catch
        End Try

        ' Each contact tab refreshes its grid for the new current contact, and then the global
        ' script is told about the change.
        For Each tbp As ACTTabPage In ContactTabs
            tbp.UpdateGrid()
        Next

        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim contactScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not contactScript Is Nothing Then
                Try
                    contactScript.ACT_CurrentContactChanged(New ScriptRunEventArgs)
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub

    Private Sub ACTUI_CurrentCompanyChanging(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Company counterpart of the contact handler, without the reflection check.
    ''' </summary>
    Private Sub ACTUI_CurrentCompanyChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Each tbp As ACTTabPage In CompanyTabs
            tbp.UpdateGrid()
        Next

        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim companyScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not companyScript Is Nothing Then
                Try
                    companyScript.ACT_CurrentCompanyChanged(New ScriptRunEventArgs)
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub

    Private Sub ACTUI_CurrentGroupChanging(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Group counterpart: it refreshes the group tab grids and then notifies the script.
    ''' </summary>
    Private Sub ACTUI_CurrentGroupChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Each tbp As ACTTabPage In GroupTabs
            tbp.UpdateGrid()
        Next
        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim groupScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not groupScript Is Nothing Then
                Try
                    groupScript.ACT_CurrentGroupChanged(New ScriptRunEventArgs)
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub

    Private Sub ACTUI_CurrentOpportunityChanging(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Refreshes the opportunity tab grids and then notifies the script of the new current
    ''' opportunity.
    ''' </summary>
    Private Sub ACTUI_CurrentOpportunityChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        For Each tbp As ACTTabPage In OpportunityTabs
            tbp.UpdateGrid()
        Next
        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim opportunityScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not opportunityScript Is Nothing Then
                Try
                    opportunityScript.ACT_CurrentOpportunityChanged(New ScriptRunEventArgs)
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Passes the created history to the script inside ScriptRunEventArgs. The deletion handler
    ''' below passes no object.
    ''' </summary>
    Private Sub ACTApp_HistoryCreated(ByVal History As Act.Framework.Histories.History)
        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim historyScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not historyScript Is Nothing Then
                Try
                    historyScript.ACT_OtherEventOccured(IACTScript.EventTypes.HistoryCreated, New ScriptRunEventArgs(History))
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub

    Private Sub ACTApp_HistoryDeleted(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim historyScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not historyScript Is Nothing Then
                Try
                    historyScript.ACT_OtherEventOccured(IACTScript.EventTypes.HistoryDeleted, New ScriptRunEventArgs)
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The add event supplies only a name and an ID, so the opportunity is fetched by its ID to
    ''' give the script the full object. The lookup happens only after a script has been found.
    ''' </summary>
    Private Sub ACTApp_OpportunityCreated(ByVal OpportunityName As String, ByVal OpportunityID As Guid)
        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim opportunityScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not opportunityScript Is Nothing Then
                Dim opp As Act.Framework.Opportunities.Opportunity = _
                MetadataManager.ActFwk.Opportunities.GetOpportunities(New Guid() {OpportunityID}, Nothing)(0)
                Try
                    opportunityScript.ACT_OtherEventOccured(IACTScript.EventTypes.OpportunityCreated, New ScriptRunEventArgs(opp))
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub

    Private Sub ACTApp_OpportunityDeleted(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim opportunityScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not opportunityScript Is Nothing Then
                Try
                    opportunityScript.ACT_OtherEventOccured(IACTScript.EventTypes.OpportunityDeleted, New ScriptRunEventArgs)
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Activity creation here and activity clearing below both pass the activity object to the
    ''' script, each with its own event type.
    ''' </summary>
    Private Sub ACTApp_ActivityCreated(ByVal Activity As Act.Framework.Activities.IActivity)
        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim activityScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not activityScript Is Nothing Then
                Try
                    activityScript.ACT_OtherEventOccured(IACTScript.EventTypes.ActivityCreated, New ScriptRunEventArgs(Activity))
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub


    Private Sub ACTApp_ActivityCleared(ByVal Activity As Act.Framework.Activities.IActivity)
        Dim script As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
        If Not script Is Nothing AndAlso script.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
            Dim activityScript As IACTScript = MetadataManager.ScriptManager.GetIACTScript(script)
            If Not activityScript Is Nothing Then
                Try
                    activityScript.ACT_OtherEventOccured(IACTScript.EventTypes.ActivityCleared, New ScriptRunEventArgs(Activity))
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If
    End Sub




    ''' <summary>
    ''' True between EntityManagerOpening and EntityManagerClosed. LayoutChanged exits while it is
    ''' set, so tabs are not rebuilt while the entity manager is open.
    ''' </summary>
    Private EntityManagerOpened As Boolean = False

    ''' <summary>
    ''' Clears the flag first, because LayoutChanged would otherwise return at once. It then
    ''' requests a rebuild with a new LayoutFileInfo; which blocks run depends on that object's
    ''' default layout type and on the current view.
    ''' </summary>
    Private Sub EntityManagerClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        EntityManagerOpened = False
        Dim layoutFileInfo As New Act.UI.LayoutDesigner.LayoutFileInfo
        LayoutChanged(layoutFileInfo)
    End Sub

    ''' <summary>
    ''' Tabs are removed before the flag is set, so no custom tabs remain on screen while the entity
    ''' manager is open.
    ''' </summary>
    Private Sub EntityManagerOpening(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveAllTabs()
        EntityManagerOpened = True
    End Sub

#End Region


#Region "Menu handlers"

    ''' <summary>
    ''' Both LL template commands build an LLMergeToWord and pass the tables named "Licenses" and
    ''' "Buyer Opps". The first argument is True for the create command and False for the edit
    ''' command.
    ''' </summary>
    Private Sub mnuLLCreateMergeWord(ByVal CommandID As String)
        Dim merge As New LLMergeToWord(MetadataManager)
        merge.EditTemplate(True, MetadataManager.CTM.CustomTable("Licenses"), MetadataManager.CTM.CustomTable("Buyer Opps"))

    End Sub

    Private Sub mnuLLEditMergeWord(ByVal CommandID As String)
        Dim merge As New LLMergeToWord(MetadataManager)
        merge.EditTemplate(False, MetadataManager.CTM.CustomTable("Licenses"), MetadataManager.CTM.CustomTable("Buyer Opps"))

    End Sub

    ''' <summary>
    ''' Merges the current group's single license row with its single buyer-opp row. Each table's
    ''' rows for the group are fetched, and the merge runs only when both counts are exactly one.
    ''' Zero or several rows in either table stops with a message naming that table, and licenses
    ''' are checked first. Example: one license row and two buyer-opp rows produce the buyer-opp
    ''' message.
    ''' </summary>
    Private Sub mnuLLMergeWord(ByVal CommandID As String)
        Dim LicenseTable As CustomTable = MetadataManager.CTM.CustomTable("Licenses")
        Dim BuyerOppTable As CustomTable = MetadataManager.CTM.CustomTable("Buyer Opps")
        Dim CurrentGroup As Act.Framework.Groups.Group = MetadataManager.ActUI.ApplicationState.CurrentGroup

        If Not CurrentGroup Is Nothing Then
            Dim LicenseData As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity) = LicenseTable.GetRows(CurrentGroup, Nothing)
            Dim BuyerOppData As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity) = BuyerOppTable.GetRows(CurrentGroup, Nothing)

            If LicenseData.Count = 1 Then
                If BuyerOppData.Count = 1 Then
                    Dim merge As New LLMergeToWord(MetadataManager)

                    merge.MergeToWord(LicenseData.Item(0), BuyerOppData.Item(0), LicenseTable, BuyerOppTable, Nothing, LLMergeToWord.MergeTypes.Word)
                Else
                    MsgBox("Cannot merge to Word because there is not exactly one Buyer Opp record associated with this group.", MsgBoxStyle.Information)
                End If
            Else
                MsgBox("Cannot merge to Word because there is not exactly one license record associated with this group.", MsgBoxStyle.Information)
            End If
        Else
            MsgBox("You must have a group selected first.", MsgBoxStyle.Information)

        End If

    End Sub

    ''' <summary>
    ''' Same checks as mnuLLMergeWord, but with the Email merge type. The messages are identical
    ''' word for word.
    ''' </summary>
    Private Sub mnuLLEmailMergeWord(ByVal CommandID As String)
        Dim LicenseTable As CustomTable = MetadataManager.CTM.CustomTable("Licenses")
        Dim BuyerOppTable As CustomTable = MetadataManager.CTM.CustomTable("Buyer Opps")
        Dim CurrentGroup As Act.Framework.Groups.Group = MetadataManager.ActUI.ApplicationState.CurrentGroup

        If Not CurrentGroup Is Nothing Then
            Dim LicenseData As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity) = LicenseTable.GetRows(CurrentGroup, Nothing)
            Dim BuyerOppData As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity) = BuyerOppTable.GetRows(CurrentGroup, Nothing)

            If LicenseData.Count = 1 Then
                If BuyerOppData.Count = 1 Then
                    Dim merge As New LLMergeToWord(MetadataManager)

                    merge.MergeToWord(LicenseData.Item(0), BuyerOppData.Item(0), LicenseTable, BuyerOppTable, Nothing, LLMergeToWord.MergeTypes.Email)
                Else
                    MsgBox("Cannot merge to Word because there is not exactly one Buyer Opp record associated with this group.", MsgBoxStyle.Information)
                End If
            Else
                MsgBox("Cannot merge to Word because there is not exactly one license record associated with this group.", MsgBoxStyle.Information)
            End If
        Else
            MsgBox("You must have a group selected first.", MsgBoxStyle.Information)

        End If

    End Sub


    ''' <summary>
    ''' Opens the EntityManager dialog only on a non-subscriber database and only for an
    ''' administrator or manager. Otherwise one message explains why, with the subscriber case
    ''' taking precedence over permissions, and an AboutBox is then shown for the assembly that
    ''' contains EntityManager.
    ''' </summary>
    Private Sub mnuSubEntitiesManager(ByVal CommandID As String)
        If MetadataManager.ActFwk.ActDatabase.IsSubscriber = False AndAlso (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager) Then
            Dim em As New EntityManager(MetadataManager)
            em.ShowDialog(MetadataManager.ActUI)
        Else

            If MetadataManager.ActFwk.ActDatabase.IsSubscriber Then
                MsgBox("You are currently logged into a remote database.  To make changes to this database, you must be logged into the master database.", MsgBoxStyle.Information)
            Else
                MsgBox("You do not have permissions to make modifications to this database.", MsgBoxStyle.Information)
            End If
            Dim ab As New AboutBox(MetadataManager)
            ab.AppEntryAssembly = Reflection.Assembly.GetAssembly(GetType(EntityManager))
            ab.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Chooses the record and the entity by testing the lowercased view name for "contact", then
    ''' "company", then "group", and the first match wins. Example: "Act.UI.IContactDetailView"
    ''' lowercases to a string containing "contact", so the current contact is merged.
    ''' </summary>
    Private Sub mnuMergeToWord(ByVal commandID As String)
        ' Create new document using current template as prefix
        Dim merge As New MergeToWord(MetadataManager)

        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            merge.MergeToWord(MetadataManager.ActUI.ApplicationState.CurrentContact, MetadataManager.ATM(MetaDataManager.EntityTypes.Contact), Nothing, MergeToWord.MergeTypes.Word)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            merge.MergeToWord(MetadataManager.ActUI.ApplicationState.CurrentCompany, MetadataManager.ATM(MetaDataManager.EntityTypes.Company), Nothing, MergeToWord.MergeTypes.Word)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            merge.MergeToWord(MetadataManager.ActUI.ApplicationState.CurrentGroup, MetadataManager.ATM(MetaDataManager.EntityTypes.Group), Nothing, MergeToWord.MergeTypes.Word)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
        End If
    End Sub

    ''' <summary>
    ''' Merges one document per record in the current lookup. The user picks a template file, then a
    ''' naming field, then a folder. Cancelling any of these dialogs, or running the command in a
    ''' view other than contact, company or group, ends it without merging, because the fields,
    ''' table and list then stay Nothing.
    ''' </summary>
    Private Sub mnuMergeToWordOnLookup(ByVal commandID As String)
        Dim merge As New MergeToWord(MetadataManager)
        Dim ofdTemplate As New OpenFileDialog

        ofdTemplate.Filter = "(*.adtd)|*.adtd"
        ' The template dialog starts in the Templates folder under the workgroup's supplemental
        ' file path.
        ofdTemplate.InitialDirectory = MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Templates"

        If ofdTemplate.ShowDialog() = DialogResult.OK Then

            Dim fields As List(Of Field) = Nothing
            Dim selectedField As Field = Nothing
            Dim currentTable As ACTEntity = Nothing
            Dim currentEntityList As Act.Framework.MutableEntities.MutableEntityList = Nothing

            If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
                ' The field list, the entity description and the current lookup list all come from
                ' the same entity kind, so the chosen field can read a value from each listed
                ' record.
                fields = MetadataManager.ATM.ACTEntity("contact").FieldDescriptors
                currentTable = MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
                currentEntityList = MetadataManager.ActUI.ApplicationState.CurrentContactList
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
                fields = MetadataManager.ATM.ACTEntity("company").FieldDescriptors
                currentTable = MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
                currentEntityList = MetadataManager.ActUI.ApplicationState.CurrentCompanyList
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
                fields = MetadataManager.ATM.ACTEntity("group").FieldDescriptors
                currentTable = MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
                currentEntityList = MetadataManager.ActUI.ApplicationState.CurrentGroupList
            ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
            End If

            If Not currentTable Is Nothing AndAlso Not currentEntityList Is Nothing AndAlso Not fields Is Nothing Then

                Dim selectFieldForm As New SelectField(fields)

                selectFieldForm.lblDescription.Text = "Select a field that will be used to name your files.  One file will be created for each record in the current lookup.  The filenames will be of the format: [fieldvalue] [date].doc(x)."
                ' Only OK sets selectedField. Cancelling leaves it Nothing and skips the folder
                ' dialog.
                If selectFieldForm.ShowDialog() = DialogResult.OK Then
                    selectedField = CType(selectFieldForm.cboFields.SelectedItem, Field)
                End If


                If Not selectedField Is Nothing Then

                    Dim folderDialog As New FolderBrowserDialog

                    folderDialog.Description = "Select which folder to place the resulting document files in:"

                    ' Create new document using current template as prefix
                    If folderDialog.ShowDialog() = DialogResult.OK Then

                        For Each entity As Act.Framework.MutableEntities.MutableEntity In currentEntityList
                            ' The file name is "[folder]\[field value] [short date]". Every
                            ' character not allowed in a file name becomes "-" in the field value
                            ' and date. Records that share a field value get the same name on the
                            ' same day.
                            Dim filename As String = selectedField.GetValue(entity) & " " & Now.ToShortDateString()

                            ' Example: a field value "A/B" becomes "A-B" ahead of the date, and
                            ' any separators inside the date are replaced the same way.
                            For Each c As Char In IO.Path.GetInvalidFileNameChars()
                                filename = filename.Replace(c, "-"c)
                            Next
                            ' The folder is prefixed after the replacement so that its own
                            ' backslashes survive. Prefixing first would turn them into dashes.
                            filename = folderDialog.SelectedPath & "\" & filename


                            ' Each record is merged with the chosen template into its computed
                            ' path.
                            merge.MergeToWord(entity, currentTable, ofdTemplate.FileName, filename, MergeToWord.MergeTypes.Word)
                        Next

                    End If

                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Chooses the entity description from the view name the same way the merge menus do, but this
    ''' one also maps the opportunity view. Any other view passes Nothing to EditTemplate.
    ''' </summary>
    Private Sub mnuCreateMergeToWord(ByVal commandID As String)
        ' Create a new template given the current name format
        Dim entity As ACTEntity = Nothing

        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity)
        End If

        Dim merge As New MergeToWord(MetadataManager)
        merge.EditTemplate(True, entity)
    End Sub

    ''' <summary>
    ''' Uses the same view mapping as mnuCreateMergeToWord. Passing False makes EditTemplate edit
    ''' rather than create.
    ''' </summary>
    Private Sub mnuEditMergeToWord(ByVal commandID As String)
        ' Edit an existing template.  The item will be selected and passed into the
        ' application.

        Dim entity As ACTEntity = Nothing

        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
            entity = MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity)
        End If

        Dim merge As New MergeToWord(MetadataManager)
        merge.EditTemplate(False, entity)

    End Sub

    ''' <summary>
    ''' Both import commands require the importing feature. Without it, Globals.FeatureNotAvailable
    ''' reports that instead of a form opening.
    ''' </summary>
    Private Sub mnuImport(ByVal commandID As String)
        If MetadataManager.ContainsFeature(Globals.Features.Importing) Then
            Dim formworker As New ImportData(MetadataManager)
            formworker.ShowDialog(MetadataManager.ActUI)
        Else
            Globals.FeatureNotAvailable()
        End If
    End Sub


    ''' <summary>
    ''' Migration form, gated on the same importing feature as mnuImport.
    ''' </summary>
    Private Sub mnuMigrate(ByVal commandID As String)
        If MetadataManager.ContainsFeature(Globals.Features.Importing) Then
            Dim formworker As New ImportDataFromACT(MetadataManager)
            formworker.ShowDialog(MetadataManager.ActUI)
        Else
            Globals.FeatureNotAvailable()
        End If
    End Sub

    ''' <summary>
    ''' Opened without an owner window, unlike the import dialogs, which the host window owns.
    ''' </summary>
    Private Sub mnuDefineCustomTables(ByVal commandID As String)
        Dim formworker As New DefineFields(MetadataManager)
        formworker.ShowDialog()
    End Sub

    Private Sub mnuDefineScreens(ByVal commandID As String)
        Dim formworker As New DefineScreens(MetadataManager)
        formworker.ShowDialog()

    End Sub

    Dim LastExitedField As String = ""

    ''' <summary>
    ''' Creates and shows a new QuickView only when none exists or the current one is hidden, so a
    ''' visible QuickView is never duplicated. Holding Ctrl while choosing the command docks the new
    ''' form to the left edge of its screen. For a working area that starts at the top-left corner
    ''' with a height of 1000, the form becomes 200 wide and 1000 tall at that corner.
    ''' </summary>
    Private Sub mnuQuickView(ByVal commandID As String)
        'launch the quick view dialog
        If frmQuickView Is Nothing OrElse Not frmQuickView.Visible Then
            frmQuickView = New QuickView(MetadataManager)
            frmQuickView.Show(MetadataManager.ActUI)

            If Control.ModifierKeys = Keys.Control Then
                frmQuickView.StartPosition = FormStartPosition.Manual
                ' The working area excludes the taskbar. The screen used is the one showing the
                ' form after Show.
                Dim rect As Rectangle = Screen.FromControl(frmQuickView).WorkingArea
                frmQuickView.Width = 200
                frmQuickView.Height = rect.Height
                frmQuickView.Left = rect.Left
                frmQuickView.Top = rect.Top

            End If
        End If

    End Sub


#End Region


#Region "Dynamic Action Handlers"


    ''' <summary>
    ''' Disposes every tab page in all four lists, empties the lists and resets the loaded flags, so
    ''' the next tab build reattaches the field handlers. LayoutChanging and EntityManagerOpening
    ''' call it.
    ''' </summary>
    Public Sub RemoveAllTabs()
        ' Remove all dynamic created tab pages in each of the associated screens.


        ' CONTACT TABS

        For Each ctp As ACTTabPage In ContactTabs
            ctp.Dispose()
            ctp = Nothing
        Next

        ContactTabsLoaded = False
        ContactTabs.Clear()

        ' COMPANY TABS

        For Each ctp As ACTTabPage In CompanyTabs
            ctp.Dispose()
            ctp = Nothing
        Next

        CompanyTabsLoaded = False

        CompanyTabs.Clear()

        For Each ctp As ACTTabPage In GroupTabs
            ctp.Dispose()
            ctp = Nothing
        Next

        GroupTabsLoaded = False

        GroupTabs.Clear()

        For Each ctp As ACTTabPage In OpportunityTabs
            ctp.Dispose()
            ctp = Nothing
        Next

        OpportunityTabsLoaded = False

        OpportunityTabs.Clear()
    End Sub

    ''' <summary>
    ''' Builds one tab for each relationship whose parent table is "Contact", that has no child
    ''' table field, and that is marked for a layout tab. The global script receives each page
    ''' before Load is called. Only pages whose Load returns True are added to the current layout
    ''' and to ContactTabs.
    ''' </summary>
    Private Sub CreateContactTabs()
        ' Create tab pages for contact screen
        ContactTabs.Clear()

        For Each rel As Relationship In MetadataManager.Relationships

            ' Skip if parent table name is not contact
            If rel.ParentTableName = "Contact" Then

                If rel.ChildTableField Is Nothing AndAlso rel.ShowLayoutTab Then
                    Dim tabPage As New ACTTabPage(MetadataManager)
                    tabPage.Relationship = rel
                    tabPage.ParentEntity = ACTTabPage.EntityTypes.Contact

                    Dim ACScript As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
                    If Not ACScript Is Nothing AndAlso ACScript.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
                        Dim ACScriptClass As IACTScript = MetadataManager.ScriptManager.GetIACTScript(ACScript)
                        If Not ACScriptClass Is Nothing Then
                            Try
                                ACScriptClass.ACT_OtherEventOccured(IACTScript.EventTypes.TabPageCreated, New ScriptRunEventArgs(tabPage))
                            Catch err As Exception
                                Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If
                    If tabPage.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(tabPage)
                        ContactTabs.Add(tabPage)
                    End If

                End If
            End If
        Next
        ' Attaching only while the flag is False prevents a second Validating subscription on
        ' every rebuild. The field controls are searched under the control named
        ' "ContactDetailView".
        If Not ContactTabsLoaded Then
            Dim PanelDetail() As Control = MetadataManager.ActUI.Controls.Find("ContactDetailView", True)
            SetFieldHandlers(True, PanelDetail(0), GetType(Act.UI.PickList.NuPicklistControl))
        End If
        ContactTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Company version of CreateContactTabs: the same relationship filter with parent "Company",
    ''' the same script and Load steps, and handlers attached under "CompanyDetailView" using the
    ''' company pick-list type.
    ''' </summary>
    Private Sub CreateCompanyTabs()
        ' Create tab pages for company screen
        CompanyTabs.Clear()

        For Each rel As Relationship In MetadataManager.Relationships

            If rel.ParentTableName = "Company" Then

                If rel.ChildTableField Is Nothing AndAlso rel.ShowLayoutTab Then
                    Dim tabPage As New ACTTabPage(MetadataManager)
                    tabPage.Relationship = rel
                    tabPage.ParentEntity = ACTTabPage.EntityTypes.Company

                    Dim ACScript As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
                    If Not ACScript Is Nothing AndAlso ACScript.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
                        Dim ACScriptClass As IACTScript = MetadataManager.ScriptManager.GetIACTScript(ACScript)
                        If Not ACScriptClass Is Nothing Then
                            Try
                                ACScriptClass.ACT_OtherEventOccured(IACTScript.EventTypes.TabPageCreated, New ScriptRunEventArgs(tabPage))
                            Catch err As Exception
                                Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If
                    If tabPage.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(tabPage)
                        CompanyTabs.Add(tabPage)
                    End If

                End If
            End If
        Next
        If Not CompanyTabsLoaded Then
            Dim PanelDetail() As Control = MetadataManager.ActUI.Controls.Find("CompanyDetailView", True)
            SetFieldHandlers(True, PanelDetail(0), GetType(Act.UI.PickList.CompanyPickListControl))
        End If
        CompanyTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Group version of CreateContactTabs: the relationship filter uses parent "Group", and
    ''' handlers are attached under "GroupDetailView" using the group pick-list type.
    ''' </summary>
    Private Sub CreateGroupTabs()
        ' Create tab pages for group screen
        GroupTabs.Clear()

        For Each rel As Relationship In MetadataManager.Relationships

            If rel.ParentTableName = "Group" Then

                If rel.ChildTableField Is Nothing AndAlso rel.ShowLayoutTab Then
                    Dim tabPage As New ACTTabPage(MetadataManager)
                    tabPage.Relationship = rel
                    tabPage.ParentEntity = ACTTabPage.EntityTypes.Group


                    Dim ACScript As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
                    If Not ACScript Is Nothing AndAlso ACScript.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
                        Dim ACScriptClass As IACTScript = MetadataManager.ScriptManager.GetIACTScript(ACScript)
                        If Not ACScriptClass Is Nothing Then
                            Try
                                ACScriptClass.ACT_OtherEventOccured(IACTScript.EventTypes.TabPageCreated, New ScriptRunEventArgs(tabPage))
                            Catch err As Exception
                                Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If
                    If tabPage.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(tabPage)
                        GroupTabs.Add(tabPage)
                    End If

                End If
            End If
        Next
        If Not GroupTabsLoaded Then
            Dim PanelDetail() As Control = MetadataManager.ActUI.Controls.Find("GroupDetailView", True)
            SetFieldHandlers(True, PanelDetail(0), GetType(Act.UI.PickList.GroupPickListControl))
        End If
        GroupTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Opportunity version: it builds and registers tabs in the same way as the other three,
    ''' filtering on parent "Opportunity".
    ''' </summary>
    Private Sub CreateOpportunityTabs()
        ' Create tab pages for opportunity screen
        OpportunityTabs.Clear()

        For Each rel As Relationship In MetadataManager.Relationships

            If rel.ParentTableName = "Opportunity" Then

                If rel.ChildTableField Is Nothing AndAlso rel.ShowLayoutTab Then
                    Dim tabPage As New ACTTabPage(MetadataManager)
                    tabPage.Relationship = rel
                    tabPage.ParentEntity = ACTTabPage.EntityTypes.Opportunity

                    Dim ACScript As Scripting.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT.ToString)
                    If Not ACScript Is Nothing AndAlso ACScript.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then
                        Dim ACScriptClass As IACTScript = MetadataManager.ScriptManager.GetIACTScript(ACScript)
                        If Not ACScriptClass Is Nothing Then
                            Try
                                ACScriptClass.ACT_OtherEventOccured(IACTScript.EventTypes.TabPageCreated, New ScriptRunEventArgs(tabPage))
                            Catch err As Exception
                                Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If
                    If tabPage.Load Then
                        MetadataManager.ActUI.UILayoutDesignerManager.AddTabToCurrentLayout(tabPage)
                        OpportunityTabs.Add(tabPage)
                    End If

                End If
            End If
        Next
        If Not OpportunityTabsLoaded Then
            Dim PanelDetail() As Control = MetadataManager.ActUI.Controls.Find("OpportunityDetailView", True)
        End If
        OpportunityTabsLoaded = True
    End Sub

    ''' <summary>
    ''' Walks the control tree under parentControl and attaches or detaches ACTUI_ExitField on each
    ''' field editor's Validating event. A child takes the pick-list branch when its own type is
    ''' ControlType or a base of it. Date, date-time, time and OLE binary fields then hook the
    ''' nested calendar combo, while other fields hook the nested generic combo box. Check boxes
    ''' hook themselves. Matched controls are not searched further, and every other child is
    ''' recursed into.
    ''' </summary>
    Private Sub SetFieldHandlers(ByVal AddEventHandler As Boolean, ByVal parentControl As Control, ByVal ControlType As Type)
        ' Loop through all child controls capturing the ExitField delegate.

        For Each childfield As Control In parentControl.Controls
            Dim ControlToHookInto As Control = Nothing

            ' Check whether the child field is a pick list type
            If childfield.GetType().IsAssignableFrom(ControlType) Then
                ' A failed cast or lookup is logged and only that child is skipped; the loop
                ' carries on with the rest.
                Try
                    ' Check whether the field is a date time
                    ' or picklist
                    Dim PickListControl As Act.UI.PickList.BasePickListControl = CType(childfield, Act.UI.PickList.BasePickListControl)


                    If Not PickListControl.MutableEntityFieldDescriptor Is Nothing AndAlso _
                        (PickListControl.MutableEntityFieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.Date OrElse _
                         PickListControl.MutableEntityFieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.DateTime OrElse _
                         PickListControl.MutableEntityFieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.Time OrElse _
                         PickListControl.MutableEntityFieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.OLEBinary) Then

                        ControlToHookInto = GetRootControl(PickListControl, "ActUIUltraCalendarCombo")
                    Else
                        ControlToHookInto = GetRootControl(PickListControl, GetType(Act.Shared.Windows.Forms.GenericComboBox))
                    End If

                Catch generalEx As Exception
                    Log.WriteToLog("There was an error setting a field handler.", generalEx, Log.DiagnosticLevel.ErrorLog)
                End Try
            ElseIf childfield.GetType().IsSubclassOf(GetType(Act.Shared.Windows.Forms.ActCheckBox)) Then
                Try
                    ControlToHookInto = GetRootControl(childfield, GetType(Act.Shared.Windows.Forms.ActCheckBox))
                Catch generalEx As Exception
                    Log.WriteToLog("There was an error setting a field handler.", generalEx, Log.DiagnosticLevel.ErrorLog)
                End Try
            Else
                SetFieldHandlers(AddEventHandler, childfield, ControlType)
            End If



            ' When no nested editor was found, nothing is hooked for that child.
            If Not ControlToHookInto Is Nothing Then
                ' Detaching must name the same ACTUI_ExitField target so that it matches the
                ' delegate added earlier.
                If AddEventHandler Then
                    AddHandler ControlToHookInto.Validating, AddressOf ACTUI_ExitField
                Else
                    RemoveHandler ControlToHookInto.Validating, AddressOf ACTUI_ExitField
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Depth-first search for the first descendant whose type name contains FindName; the parent
    ''' itself is not tested. Children are visited in collection order, and each child's whole
    ''' subtree is searched before its next sibling. Returns Nothing when the tree has no match.
    ''' </summary>
    Private Function GetRootControl(ByVal ParentField As Control, ByVal FindName As String) As Control
        ' Find sub control that resides within the parent control. Recurse until we exhaust the control
        ' tree.
        For Each child As Control In ParentField.Controls
            ' Find the control that is of the same type
            If child.GetType.Name.Contains(FindName) Then
                Return child
            Else
                Dim returnValue As Object = GetRootControl(child, FindName)
                If Not returnValue Is Nothing Then
                    Return CType(returnValue, Control)
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Type-based version of the search: the parent itself is tested first, then the children
    ''' depth-first. Because IsAssignableFrom is called on the control's type, a control matches
    ''' when its runtime type is FindType, derives from FindType, or is one of FindType's base
    ''' types. Returns Nothing when nothing matches.
    ''' </summary>
    Private Function GetRootControl(ByVal ParentField As Control, ByVal FindType As Type) As Control
        ' Find sub control that resides within the parent control. Recurse until we exhaust the control
        ' tree.
        If ParentField.GetType.IsAssignableFrom(FindType) OrElse _
            ParentField.GetType.IsSubclassOf(FindType) Then
            Return ParentField
        Else
            For Each child As Control In ParentField.Controls
                ' Find the control that is of the same type
                If child.GetType.IsAssignableFrom(FindType) OrElse _
                    child.GetType.IsSubclassOf(FindType) Then
                    Return child
                Else
                    Dim returnValue As Control = GetRootControl(child, FindType)
                    If Not returnValue Is Nothing Then
                        Return returnValue
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function

#End Region


End Class
