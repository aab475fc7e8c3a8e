Imports System.Reflection

Public Class UIHelper
    Private _MetadataManager As MetaDataManager

    ''' <summary>
    ''' Caches TableList controls keyed by entity name, so repeated View menu clicks reuse one list
    ''' per entity instead of building a new one.
    ''' </summary>
    Private ViewMenuLists As New Hashtable

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager
    End Sub

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    '
    'ImportSchema
    '
    Public Sub ImportSchema()
        ImportSchema("")
    End Sub

    ''' <summary>
    ''' Shows the import form modally, then disposes it; the parameterless overload passes an empty
    ''' path.
    ''' </summary>
    Public Sub ImportSchema(ByVal ImportFile As String)
        Dim f As New ImportSchema(MetadataManager)
        f.ImportFile = ImportFile
        f.ShowDialog()
        f.Dispose()
    End Sub

    '
    'mnuCustomSystemEntitiesLookup
    '
    '
    '   This is the handler for the Lookup when a click event comes from the side menu.
    '
    Public Sub mnuCSELookup(ByVal CommandID As String)
        Dim f As New Lookup(MetadataManager)
        ' The entity name is whatever follows the last '/' in the command ID, e.g.
        ' '.../view/Parts' gives 'Parts'. With no '/', LastIndexOf returns -1 and the whole ID is
        ' used.
        Dim CSEName As String = CommandID.Substring(CommandID.LastIndexOf("/") + 1)
        f.CustomTable = MetadataManager.CTM.CustomTable(CSEName)

        f.ShowDialog(MetadataManager.ActUI)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' First marks the matching navigation bar item as selected. It then builds or reuses a
    ''' TableList, wraps it in the host's internal view objects by reflection, adds it to the view
    ''' manager's table and loads it.
    ''' </summary>
    Public Sub mnuCSEList(ByVal CommandID As String)
        Dim CSEName As String = CommandID.Substring(CommandID.LastIndexOf("/") + 1)

        Try
            ' Controls are found by name; if the bar or the item is missing, indexing the empty
            ' result throws and is only logged. The view is still shown. Selected is set through
            ' reflection on the tag's runtime type.
            Dim ultraExplorerBar1 As Control = MetadataManager.ActUI.Controls.Find("ultraExplorerBar1", True)(0)
            Dim CurrentlySelectedNavBarItem As Control = ultraExplorerBar1.Controls.Find(CSEName, True)(0)
            Dim CSENavBar As Object = CurrentlySelectedNavBarItem.Tag
            CSENavBar.GetType().GetProperty("Selected").SetValue(CSENavBar, True, Nothing)
        Catch Ex As Exception
            Log.WriteToLog("There was a problem selecting the nav bar button when the View menu item was clicked.  " & Ex.ToString(), Log.DiagnosticLevel.ErrorLog)
        End Try

        If ViewMenuLists.ContainsKey(CSEName) Then
            Dim CacheTableList As TableList = CType(ViewMenuLists(CSEName), TableList)
            ' When the entity's filter fields were updated, the cached list gets the table afresh
            ' and the flag is cleared, so the reload happens once per change instead of on every
            ' click.
            If CacheTableList.CustomTable.FilterFieldsUpdated = True Then
                CacheTableList.CustomTable = MetadataManager.CTM.CustomTable(CSEName)
                CacheTableList.CustomTable.FilterFieldsUpdated = False  'Set the bool to false again so we dont reload the filters
                'everytime now
            End If
        Else
            'Add it to the hash table
            Dim NewTableList As New TableList(MetadataManager)
            NewTableList.CustomTable = MetadataManager.CTM.CustomTable(CSEName)
            ViewMenuLists.Add(CSEName, NewTableList)
        End If
        Dim x As TableList = ViewMenuLists(CSEName)
        x.Dock = DockStyle.Fill

        Dim oTableListView As Object = Nothing

        Dim newBinding As BindingFlags
        Dim newInfo As System.Globalization.CultureInfo
        Dim Args() As Object

        ' ViewAgent and ViewPacket are created from the host UI assembly, with constructors
        ' matched through non-public binding against the given argument arrays.
        newBinding = BindingFlags.Instance Or BindingFlags.NonPublic
        newInfo = System.Globalization.CultureInfo.CurrentCulture
        Args = New Object() {MetadataManager.ActUI}
        Dim ViewObject As ACT.UI.ViewAgent = MetadataManager.ActUI.GetType().Assembly.CreateInstance("ACT.UI.ViewAgent", True, newBinding, Nothing, Args, newInfo, Nothing)
        ' If no ViewAgent could be created, the method returns without loading a view.
        If Not ViewObject Is Nothing Then
            Try
                ' The packet receives the list, its display name, the agent, its command bars and
                ' the display name again.
                Args = New Object() {x, x.InterfaceDisplayName, ViewObject, x.GetCommandBarCollection, x.InterfaceDisplayName}
                oTableListView = MetadataManager.ActUI.GetType().Assembly.CreateInstance("ACT.UI.ViewPacket", True, newBinding, Nothing, Args, newInfo, Nothing)
                ' The packet is added to the view manager's private 'views' table under the
                ' display name. Hashtable.Add throws for a key already present, e.g. on a second
                ' click for the same entity. The empty Catch swallows that, and oTableListView
                ' stays set, so the view is still loaded.
                Dim vm As ACT.UI.ViewManager = MetadataManager.ActUI.GetType.GetProperty("ViewManager", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MetadataManager.ActUI, New Object() {})
                Dim viewHash As Hashtable = vm.GetType().GetField("views", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(vm)
                viewHash.Add(x.InterfaceDisplayName, oTableListView)
            Catch ex As Exception
                'Some kind of exception was thrown.
            End Try
        Else
            'Normal ACT! behavior.
            Exit Sub
        End If

        If Not oTableListView Is Nothing Then

            ' The navigation manager's private 'initialized' field is set to False around the
            ' private LoadView call and then back to True.
            Dim UINaviManager As Object = MetadataManager.ActUI.GetType().GetProperty("UINavigationManager", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.GetProperty).GetValue(MetadataManager.ActUI, Nothing)
            Dim bIsInitializing As Reflection.FieldInfo = UINaviManager.GetType.GetField("initialized", BindingFlags.Instance Or BindingFlags.NonPublic)
            bIsInitializing.SetValue(UINaviManager, False)

            Dim mi As MethodInfo = MetadataManager.ActUI.GetType.GetMethod("LoadView", newBinding)
            mi.Invoke(MetadataManager.ActUI, New Object() {oTableListView})
            bIsInitializing.SetValue(UINaviManager, True)
        End If

    End Sub

#Region " Menus "

    ''' <summary>
    ''' Shared by all UIHelper instances; every button added or re-registered is recorded here so
    ''' the remove methods can find it later.
    ''' </summary>
    Private Shared Menus As New ArrayList

    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As Act.UI.CommandHandler)
        ' Appends at the end of the menu, enabled, with no image or separator.
        AddMenuItem(MenuPath, MenuText, Handler, -1, True, Nothing, False)
    End Sub

    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As Act.UI.CommandHandler, ByVal LocateAfter As String)
        AddMenuItem(MenuPath, MenuText, Handler, LocateAfter, True)
    End Sub

    ''' <summary>
    ''' Inserts just after the sibling whose text equals LocateAfter. Example: with siblings 'Open',
    ''' 'Save', 'Close' and LocateAfter 'Save', the index is 2, right before 'Close'. When no text
    ''' matches, or the parent path is not found, the item is appended. The parent path is
    ''' everything before the last '/'.
    ''' </summary>
    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As Act.UI.CommandHandler, ByVal LocateAfter As String, ByVal Enabled As Boolean)
        If Not MetadataManager.ActUI Is Nothing Then
            Dim CompleteCommandMenuPath As String = "act-ui://com.act/application/menu/" & MenuPath
            Dim ParentCommandBarControl As Act.UI.Core.CommandBarControl = MetadataManager.ActUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection(CompleteCommandMenuPath.Substring(0, CompleteCommandMenuPath.LastIndexOf("/")))
            Dim MenuIndex As Integer = 0
            If Not ParentCommandBarControl Is Nothing Then
                Dim WasItemLocated As Boolean = False

                For Each CommandBarControl As Act.UI.Core.CommandBarControl In ParentCommandBarControl.SubItems
                    If CommandBarControl.Text = LocateAfter Then
                        AddMenuItem(MenuPath, MenuText, Handler, MenuIndex + 1, Enabled)
                        WasItemLocated = True
                        Exit For
                    End If
                    MenuIndex += 1
                Next
                If Not WasItemLocated Then AddMenuItem(MenuPath, MenuText, Handler, -1, Enabled) Else Exit Sub
            Else
                AddMenuItem(MenuPath, MenuText, Handler, -1, Enabled)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a text-only button whose command is the full menu URI and registers Handler for it.
    ''' If the parent already holds that command, the existing button is re-registered, enabled or
    ''' disabled and recorded again. A Position that AddSubItem rejects falls back to appending, and
    ''' any exception is logged and swallowed.
    ''' </summary>
    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As Act.UI.CommandHandler, ByVal Position As Integer, ByVal Enabled As Boolean, Optional ByVal Image As Image = Nothing, Optional ByVal HasSeparator As Boolean = False)
        Try
            If Not MetadataManager.ActUI Is Nothing Then
                Dim CompleteCommandMenuPath As String = "act-ui://com.act/application/menu/" & MenuPath
                Dim ParentCommandBarControl As Act.UI.Core.CommandBarControl = MetadataManager.ActUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection(CompleteCommandMenuPath.Substring(0, CompleteCommandMenuPath.LastIndexOf("/")))

                If ParentCommandBarControl IsNot Nothing AndAlso Not ParentCommandBarControl.ContainsSubItem(CompleteCommandMenuPath) Then
                    Dim cbcb As New Act.UI.Core.CommandBarButton(MenuText, MenuText, Nothing, CompleteCommandMenuPath, Nothing, Nothing)
                    cbcb.DisplayStyle = Act.UI.Core.CommandBarControl.ItemDisplayStyle.TextOnly
                    CType(cbcb, Act.UI.Core.CommandBarControl).SmallImage = Image
                    CType(cbcb, Act.UI.Core.CommandBarControl).HasSeparator = HasSeparator
                    MetadataManager.ActUI.RegisterCommand(CompleteCommandMenuPath, Handler, 0)
                    If Not Position = -1 Then
                        Try
                            ParentCommandBarControl.AddSubItem(cbcb, Position)
                        Catch
                            ParentCommandBarControl.AddSubItem(cbcb)
                        End Try
                    Else
                        ParentCommandBarControl.AddSubItem(cbcb)
                    End If
                    CType(cbcb, Act.UI.Core.CommandBarControl).Enabled = Enabled
                    Menus.Add(cbcb)
                Else
                    Dim cbcb As Act.UI.Core.CommandBarButton = Nothing

                    If Not ParentCommandBarControl Is Nothing Then
                        ' If several sub-items share the command, the last one found wins.
                        For Each CommandBarControl As Act.UI.Core.CommandBarControl In ParentCommandBarControl.SubItems
                            If CommandBarControl.Command = CompleteCommandMenuPath Then
                                cbcb = CType(CommandBarControl, Act.UI.Core.CommandBarButton)
                            End If
                        Next
                    End If

                    If Not cbcb Is Nothing Then
                        MetadataManager.ActUI.RegisterCommand(CompleteCommandMenuPath, Handler, 0)
                        CType(cbcb, Act.UI.Core.CommandBarControl).Enabled = Enabled
                        Menus.Add(cbcb)
                    End If
                End If
            End If
        Catch Ex As Exception
            Log.WriteToLog("", Ex, Log.DiagnosticLevel.ErrorLog)
        End Try
    End Sub

    Public Sub RemoveAllMenuItems()
        ' For each recorded button, every top-level menu containing its command loses the first
        ' sub-item with that command. The list is then emptied, including entries whose menus were
        ' not found.
        For Each SystemMenus As Act.UI.Core.CommandBarControl In Menus
            For Each ParentMenuToolStrip As Act.UI.Core.CommandBarControl In MetadataManager.ActUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection
                If ParentMenuToolStrip.ContainsSubItem(SystemMenus.Command) Then
                    For Each subMenu As Act.UI.Core.CommandBarControl In ParentMenuToolStrip.SubItems
                        If subMenu.Command = SystemMenus.Command Then
                            ParentMenuToolStrip.RemoveSubItem(subMenu)
                            Exit For
                        End If
                    Next
                End If
            Next
        Next
        Menus.Clear()
    End Sub

    ''' <summary>
    ''' Matches recorded buttons only, by the same URI prefix AddMenuItem uses; an unknown path does
    ''' nothing.
    ''' </summary>
    Public Sub RemoveMenuItem(ByVal Menu As String)
        For Each Item As Act.UI.Core.CommandBarControl In Menus
            If Item.Command = "act-ui://com.act/application/menu/" & Menu Then
                RemoveMenuItem(CType(Item, Act.UI.Core.CommandBarButton))
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the button from each menu holding its command, and drops it from Menus whenever a
    ''' sub-item is removed.
    ''' </summary>
    Public Sub RemoveMenuItem(ByVal Menu As Act.UI.Core.CommandBarButton)
        For Each ParentMenuToolStrip As Act.UI.Core.CommandBarControl In MetadataManager.ActUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection
            If ParentMenuToolStrip.ContainsSubItem(Menu.Command) Then
                For Each subMenu As Act.UI.Core.CommandBarControl In ParentMenuToolStrip.SubItems
                    If subMenu.Command = Menu.Command Then
                        ParentMenuToolStrip.RemoveSubItem(subMenu)
                        Menus.Remove(Menu)
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

#End Region

    Public Sub CreateBigButton(ByVal Text As String, ByVal Image As Image, ByVal handler As EventHandler)
        Dim bt As New DevComponents.DotNetBar.ButtonItem
        bt.Text = Text
        bt.Image = Image
        bt.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        ' Spaces become underscores; RemoveBigButton derives the same name from Text, so both
        ' calls must use the same text.
        bt.Name = Text.Replace(" ", "_")
        bt.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText

        Dim toolbar As Control() = MetadataManager.ActUI.Controls.Find("ACT! Toolbar", True)
        If toolbar.Length > 0 Then
            AddHandler bt.Click, handler
            ' Inserted two places before the end of the toolbar's items. If no control named 'ACT!
            ' Toolbar' exists, nothing is added and the handler is not attached.
            CType(toolbar(0), DevComponents.DotNetBar.Bar).Items.Add(bt, CType(toolbar(0), DevComponents.DotNetBar.Bar).Items.Count - 2)
        End If
    End Sub

    Public Sub RemoveBigButton(ByVal Text As String, ByVal handler As EventHandler)
        Dim toolbars As Control() = MetadataManager.ActUI.Controls.Find("ACT! Toolbar", True)
        If toolbars.Length = 0 Then Exit Sub
        Dim toolbar As DevComponents.DotNetBar.Bar = CType(toolbars(0), DevComponents.DotNetBar.Bar)

        ' Found by the underscored name; RemoveHandler only detaches the handler if it is the same
        ' delegate passed to CreateBigButton.
        Dim item As DevComponents.DotNetBar.BaseItem = toolbar.Items(Text.Replace(" ", "_"))
        RemoveHandler item.Click, handler

        toolbar.Items.Remove(item)
    End Sub

End Class
