Imports Act.UI
Imports Act.UI.Core
Imports Act.Framework
Imports Act.Framework.Groups
Imports Act.Framework.CustomFolders
Imports Act.Framework.CustomFields
Imports Act.Framework.CustomTables
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.Framework.CustomLists

Public Class UIHelper
    Private _MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As WelvoVia.Designer.MetaDataManager)
        _MetadataManager = MetadataManager
    End Sub

    Private ReadOnly Property MetadataManager() As WelvoVia.Designer.MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Public Sub ImportSchema()
        ' An empty string opens the dialog with no preset file.
        ImportSchema("")
    End Sub
    Public Sub ImportSchema(ByVal ImportFile As String)
        Dim Dialog As New ImportSchema(MetadataManager)
        Dialog.ImportFile = ImportFile
        ' The dialog is modal and is disposed as soon as it closes.
        Dialog.ShowDialog()
        Dialog.Dispose()
    End Sub

    Public Sub mnuCSELookup(ByVal CommandID As String)
        Dim Dialog As New Lookup(MetadataManager)
        ' The table name is the text after the last "/", so ".../Orders" gives "Orders". A command
        ' id with no slash gives LastIndexOf -1, and the whole string is used.
        Dim Table As String = CommandID.Substring(CommandID.LastIndexOf("/") + 1)
        Dialog.CustomTable = MetadataManager.CTM.CustomTable(Table)
        Dialog.ShowDialog(MetadataManager.ActUI)
        Dialog.Dispose()
    End Sub

    ''' <summary>
    ''' Caches one TableList per table name for this UIHelper instance, reusing it on later calls.
    ''' </summary>
    Private ViewMenuLists As Hashtable = New Hashtable
    Public Sub mnuCSEList(ByVal CommandID As String)
        Dim Table As String = CommandID.Substring(CommandID.LastIndexOf("/") + 1)
        Dim TableList As TableList
        If ViewMenuLists.ContainsKey(Table) Then
            'refresh the list because the table could have filter fields added or removed since it was opened
            TableList = CType(ViewMenuLists(Table), TableList)
            ' Swaps in a fresh CustomTable only when the cached one is flagged, then clears the
            ' flag.
            If TableList.CustomTable.FilterFieldsUpdated Then
                TableList.CustomTable = MetadataManager.CTM.CustomTable(Table)
                TableList.CustomTable.FilterFieldsUpdated = False
            End If
        Else
            TableList = New TableList(MetadataManager)
            TableList.CustomTable = MetadataManager.CTM.CustomTable(Table)
            ViewMenuLists.Add(Table, TableList)
        End If

        TableList.Dock = DockStyle.Fill

        Dim vp As Object = Nothing
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim args As Object() = New Object() {MetadataManager.ActUI}
        ' ViewAgent is built through a non-public constructor that takes the ACT application.
        Dim va As ViewAgent = CType(MetadataManager.ActUI.GetType.Assembly.CreateInstance("ACT.UI.ViewAgent", True, flags, Nothing, args, culture, Nothing), _
Act.UI.ViewAgent)
        If Not va Is Nothing Then
            Try
                ' ViewPacket arguments, in order: the list control, its display name, the agent,
                ' its command bars, and the display name again.
                args = New Object() {TableList, TableList.InterfaceDisplayName, va, TableList.GetCommandBarCollection, TableList.InterfaceDisplayName}
                vp = MetadataManager.ActUI.GetType.Assembly.CreateInstance("ACT.UI.ViewPacket", True, flags, Nothing, args, culture, Nothing)

                Dim vm As ViewManager = CType(MetadataManager.ActUI.GetType.GetProperty("ViewManager", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(MetadataManager.ActUI, New Object() {}), ViewManager)
                ' Registers the packet in ViewManager's private "views" table. Hashtable.Add
                ' throws on a repeated display name, which is swallowed here, but vp is already
                ' set, so the view still loads.
                Dim hash As Hashtable = CType(vm.GetType.GetField("views", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(vm), Hashtable)
                hash.Add(TableList.InterfaceDisplayName, vp)
            Catch ex As Exception
            End Try
        Else
            'Cannot view list with out view agent
            Return
        End If

        If Not vp Is Nothing Then
            ' LoadView is a non-public ACT method invoked with the packet.
            Dim load As Reflection.MethodInfo = MetadataManager.ActUI.GetType.GetMethod("LoadView", flags)
            load.Invoke(MetadataManager.ActUI, New Object() {vp})
        End If
    End Sub

    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As CommandHandler)
        ' Appends at the end (-1) with the item enabled.
        AddMenuItem(MenuPath, MenuText, Handler, -1, True)
    End Sub

    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As CommandHandler, ByVal LocateAfter As String)
        AddMenuItem(MenuPath, MenuText, Handler, LocateAfter, True)
    End Sub

    ''' <summary>
    ''' Finds the sibling whose text equals LocateAfter and inserts just after it. With siblings
    ''' "A", "B", "C" and LocateAfter "B", Index is 1, so the position is 2. If no sibling matches
    ''' or the parent is missing, the item is appended. If ActUI is Nothing, nothing happens.
    ''' </summary>
    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As CommandHandler, ByVal LocateAfter As String, ByVal Enabled As Boolean)
        If MetadataManager.ActUI Is Nothing = False Then
            'Locate the menu
            Dim mnu As String = "act-ui://com.act/application/menu/" & MenuPath
            Dim Base As CommandBarControl = MetadataManager.ActUI.Explorer.CommandBarCollection.Item("Connected Menus").ControlCollection.Item(mnu.Substring(0, mnu.LastIndexOf("/")))
            Dim Index As Integer = 0
            If Not Base Is Nothing Then
                Dim done As Boolean = False
                For Each item As CommandBarControl In Base.SubItems
                    If item.Text = LocateAfter Then
                        AddMenuItem(MenuPath, MenuText, Handler, Index + 1, Enabled)
                        done = True
                        Exit For
                    End If
                    Index += 1
                Next
                If done = False Then
                    AddMenuItem(MenuPath, MenuText, Handler, -1, Enabled)
                End If
            Else
                AddMenuItem(MenuPath, MenuText, Handler, -1, Enabled)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared, so items added through any UIHelper instance are tracked and removed together.
    ''' </summary>
    Private Shared Menus As ArrayList = New ArrayList
    Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As CommandHandler, ByVal Position As Integer, ByVal Enabled As Boolean, Optional ByVal Image As System.Drawing.Image = Nothing, Optional ByVal HasSeparator As Boolean = False)
        Try
            If MetadataManager.ActUI Is Nothing = False Then
                Dim mnu As String = "act-ui://com.act/application/menu/" & MenuPath
                Dim Base As CommandBarControl = MetadataManager.ActUI.Explorer.CommandBarCollection.Item("Connected Menus").ControlCollection.Item(mnu.Substring(0, mnu.LastIndexOf("/")))
                ' A new button is created only when the parent exists and does not already hold
                ' this command.
                If Not Base Is Nothing AndAlso Not Base.ContainsSubItem(mnu) Then
                    Dim mnuItem As New Act.UI.Core.CommandBarButton(MenuText, MenuText, Nothing, mnu, Nothing, Nothing)
                    mnuItem.DisplayStyle = Act.UI.Core.CommandBarControl.ItemDisplayStyle.ImageAndText
                    mnuItem.SmallImage = Image
                    mnuItem.HasSeparator = HasSeparator
                    ' Binds the handler to the command URI the button carries.
                    MetadataManager.ActUI.RegisterCommand(mnu, Handler)
                    If Not Position = -1 Then
                        'try inserting
                        Try
                            ' If inserting at Position throws, for example because the index is
                            ' out of range, the item is appended instead.
                            Base.AddSubItem(mnuItem, Position)
                        Catch
                            'if inserting didnt work try adding
                            Base.AddSubItem(mnuItem)
                        End Try
                    Else
                        Base.AddSubItem(mnuItem)
                    End If
                    mnuItem.Enabled = Enabled
                    Menus.Add(mnuItem)
                Else
                    'the menu may have already been added
                    Dim mnuItem As CommandBarButton = Nothing
                    ' For an item already present, the handler is registered again, Enabled is
                    ' updated, and the item is added to Menus again. If the parent is missing,
                    ' nothing is done.
                    If Not Base Is Nothing Then
                        For Each item As CommandBarControl In Base.SubItems
                            If item.Command = mnu Then
                                mnuItem = CType(item, CommandBarButton)
                            End If
                        Next
                    End If
                    If Not mnuItem Is Nothing Then
                        MetadataManager.ActUI.RegisterCommand(mnu, Handler)
                        mnuItem.Enabled = Enabled
                        Menus.Add(mnuItem)
                    End If
                End If
            End If
        Catch ex As Exception
            'The message or UI may no longer be valid
            Log.WriteToLog("", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
    End Sub

    ''' <summary>
    ''' For each tracked item, every Connected Menus control is scanned and the first sub item with
    ''' the same command is removed from each. The tracking list is then cleared.
    ''' </summary>
    Public Sub RemoveAllMenuItems()
        'Remove all menu items
        For Each mi As CommandBarControl In Menus
            For Each bp As CommandBarControl In MetadataManager.ActUI.Explorer.CommandBarCollection.Item("Connected Menus").ControlCollection
                If bp.ContainsSubItem(mi.Command) Then
                    For Each sbp As CommandBarControl In bp.SubItems
                        If sbp.Command = mi.Command Then
                            bp.RemoveSubItem(sbp)
                            Exit For
                        End If
                    Next
                End If
            Next
        Next
        Menus.Clear()
    End Sub

    Public Sub RemoveMenuItem(ByVal Menu As String)
        For Each mi As CommandBarControl In Menus
            ' Matches on the full command URI, so Menu is the path without the prefix. Only the
            ' first tracked match is removed.
            If mi.Command = "act-ui://com.act/application/menu/" & Menu Then
                RemoveMenuItem(CType(mi, CommandBarButton))
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the item from every parent that contains its command. Menus.Remove has no effect
    ''' after the first removal.
    ''' </summary>
    Public Sub RemoveMenuItem(ByVal Menu As CommandBarButton)
        For Each bp As CommandBarControl In MetadataManager.ActUI.Explorer.CommandBarCollection.Item("Connected Menus").ControlCollection
            If bp.ContainsSubItem(Menu.Command) Then
                For Each sbp As CommandBarControl In bp.SubItems
                    If sbp.Command = Menu.Command Then
                        bp.RemoveSubItem(sbp)
                        Menus.Remove(Menu)
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

End Class
