' Runs as an ACT! plugin that adds a WelvoVia dashboard view to the ACT! window. Init takes the
' framework and UI objects from Globals.Args, or logs on itself when only a database path was
' given, and hooks the logon and logoff events. After each logon, a timer keeps trying to put a
' dashboard button on the navigation side bar, and a View menu item and toolbar button are added.
' Each of these opens the dashboard through MenuButton_Click, which builds ACT!'s internal view
' objects by reflection and loads them. Logoff removes these entries and saves the dashboard only
' if it was shown, which the IsFirstRun flag records.
Imports System
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Windows.Forms
Imports Act.Framework
Imports Act.Framework.Extensibility
Imports Act.UI
Imports Act.UI.Core
Imports DevComponents.DotNetBar
Imports WelvoVia
Imports Infragistics.Win.UltraWinGrid
Imports System.Drawing
Imports System.ComponentModel


Public Class ACTDriver : Implements IPluginDriver

  ''' <summary>
  ''' Drives AddNavBarItem. Each logon sets the interval to 1000 ms; once the button is present,
  ''' every tick adds 500 ms, so after 18 ticks it reaches 10000 and the next tick stops the timer.
  ''' </summary>
  Dim tmrNavBarButton As New Timer
  Private LeftPanel As LeftNavControl

  Private ReadOnly Property DashForm() As DashboardForm
    Get
      Return Globals.DashboardForm
    End Get
  End Property

  ''' <summary>
  ''' True until the dashboard view has been loaded in this session; ACTApp_BeforeLogoff saves only
  ''' when it is False.
  ''' </summary>
  Private _IsFirstRun As Boolean = True
  Private Property IsFirstRun() As Boolean
    Get
      Return _IsFirstRun
    End Get
    Set(ByVal value As Boolean)
      _IsFirstRun = value
    End Set
  End Property

  ''' <summary>
  ''' Set only by Init; ACTApp_AfterLogon does nothing while it is False.
  ''' </summary>
  Private LoadPlugin As Boolean = False

  Public Function Init() As Boolean Implements IPluginDriver.Init
    If Globals.IsVersionAllowed Then LoadPlugin = True

    If LoadPlugin = False Then
      Return False
    End If

    ' Matches the exact runtime type, so a subclass of either type is ignored; a later value of
    ' the same type replaces an earlier one.
    For Each Arg In Globals.Args.Values
      If Arg.GetType() Is GetType(ActFramework) Then
        Globals.SetACTApp(CType(Arg, ActFramework))
      ElseIf Arg.GetType() Is GetType(ActApplication) Then
        Globals.SetACTUI(CType(Arg, ActApplication))
      End If
    Next

    ' Started alone with a database named on the command line (/f /u /p): log on to ACT! here.
    If Globals.ACTApp Is Nothing AndAlso Globals.Args.ContainsKey("DatabasePath") Then LogOnToACT()

    ' Without a UI object, as in a run that logs on through LogOnToACT, no logon or logoff
    ' handlers are attached.
    If Globals.ACTUI IsNot Nothing Then
      AddHandler Globals.ACTUI.AfterLogon, AddressOf ACTApp_AfterLogon
      AddHandler Globals.ACTUI.BeforeLogoff, AddressOf ACTApp_BeforeLogoff
    End If
    Return True
  End Function

  ''' <summary>
  ''' Logs on to the database with the user and password of the command line, showing the progress
  ''' window; ACT!'s refusal is shown to the user. A run with no window only logs it.
  ''' </summary>
  Private Sub LogOnToACT()
    ' An output file argument or the SYSTEM account means nobody is watching, so the progress
    ' window and the message box are both skipped.
    Dim Unattended As Boolean = Globals.Args.ContainsKey("OutputFile") OrElse Environment.UserName = "SYSTEM"
    Dim Progress As New LogIntoACTProgress
    If Not Unattended Then
      Progress.Show()
      Application.DoEvents()
    End If
    Try
      Dim ACTApp As New ActFramework
      ACTApp.LogOn(Globals.Args("DatabasePath"), Globals.Args("Username"), Globals.Args("Password"))
      ' Stored only after LogOn returns, so a failed logon leaves Globals.ACTApp as Nothing.
      Globals.SetACTApp(ACTApp)
      ' The Designer's custom tables, which the Custom Sub Entity panel reads, started as a caller without an ACT! window starts them.
      Dim DesignerMetaData As New DRARAVAN.MetaDataManager(ACTApp, Nothing)
      DRARAVAN.Globals.Initialize(Nothing, DesignerMetaData)
      DesignerMetaData.Activate()
    Catch ex As Exception
      Logging.WriteToLog("Could not log on to ACT!: " & ex.ToString, Logging.DiagnosticLevel.Error)
      Progress.Close()
      If Not Unattended Then MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ACT!")
    Finally
      Progress.Close()
    End Try
  End Sub

  Private Sub ACTApp_AfterLogon(ByVal sender As Object, ByVal e As System.EventArgs)
    If LoadPlugin = False Then
      Exit Sub
    End If

    ' Reset on every logon, so a session that never opens the dashboard does not save it at
    ' logoff.
    IsFirstRun = True
    If Globals.ACTUI IsNot Nothing Then
      tmrNavBarButton.Interval = 1000
      ' Removing before adding keeps repeated logons from attaching AddNavBarItem to the shared
      ' timer more than once.
      RemoveHandler tmrNavBarButton.Tick, AddressOf AddNavBarItem
      AddHandler tmrNavBarButton.Tick, AddressOf AddNavBarItem
      tmrNavBarButton.Enabled = True
    End If
    AddMenuItem("View/TLRDashboard", "WelvoVia Dash", AddressOf MenuButton_Click)
    AddHandler Globals.ACTUI.CurrentViewChanged, AddressOf OnViewChanged
    Globals.PopulateUsers()

  End Sub

  ''' <summary>
  ''' Stops the timer and unhooks the view handler before removing the menu and toolbar entries. A
  ''' failed save is ignored so that logoff can go on.
  ''' </summary>
  Private Sub ACTApp_BeforeLogoff(ByVal sender As Object, ByVal e As System.EventArgs)
    tmrNavBarButton.Enabled = False
    RemoveHandler Globals.ACTUI.CurrentViewChanged, AddressOf OnViewChanged
    Globals.DisposeQueryEngine()
    RemoveMenuItem("View/TLRDashboard")
    RemoveToolbarItem("View/TLRDashboard")
    If Not IsFirstRun Then
      Try
        Me.DashForm.Dashboard1.SaveDashboard()
      Catch
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Runs on every view change; AddToolBarItem skips command bars that already hold the command, so
  ''' the button is not doubled.
  ''' </summary>
  Private Sub OnViewChanged(ByVal ViewNames As Object, ByVal e As EventArgs)
    AddToolBarItem("View/TLRDashboard", "Dash")
  End Sub

  ''' <summary>
  ''' The side-bar button takes the same path as the menu item, with an empty command ID.
  ''' </summary>
  Private Sub btnDashboard_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    MenuButton_Click("")
  End Sub

  Private Sub MenuButton_Click(ByVal CommandID As String)
    Try
      DashForm.Dashboard1.Dock = DockStyle.Fill
      ' The side panel (tips, trial days) stands beside the dashboard in its view.
      If LeftPanel Is Nothing OrElse LeftPanel.IsDisposed Then
        LeftPanel = New LeftNavControl With {.Dock = DockStyle.Left}
        DashForm.Controls.Add(LeftPanel)
      End If
      Dim ViewPacket As Object = Nothing
      Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
      Dim culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
      Dim args As Object() = {Globals.ACTUI}
      ' The ViewAgent is built through a non-public instance constructor that takes the ACT! UI
      ' object. If it cannot be created, the method exits before anything is loaded.
      Dim viewAgent As ACT.UI.ViewAgent = CType(Globals.ACTUI.GetType().Assembly.CreateInstance("ACT.UI.ViewAgent", True, flags, Nothing, args, culture, Nothing), ACT.UI.ViewAgent)

      If viewAgent IsNot Nothing Then
        Try
          ' The packet's constructor gets the form, its display name, the agent, the form's
          ' command bars and the display name again.
          ViewPacket = Globals.ACTUI.GetType().Assembly.CreateInstance("ACT.UI.ViewPacket", True, flags, Nothing, New Object() {DashForm, DashForm.InterfaceDisplayName(), viewAgent, DashForm.GetCommandBarCollection(), DashForm.InterfaceDisplayName()}, culture, Nothing)

          'Get the Views Hashtable using Reflection.
          Dim _viewManager As ViewManager = CType(Globals.ACTUI.GetType().GetProperty("ViewManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Globals.ACTUI, New Object() {}), ViewManager)
          ' The key "WelvoVia Dash" is already present after the first open, so Add throws.
          ' ViewPacket is already set by then, so LoadView still runs with the new packet.
          Dim _views As Hashtable = CType(_viewManager.GetType().GetField("views", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(_viewManager), Hashtable)
          'Add this to our Views Hashtable.
          _views.Add("WelvoVia Dash", ViewPacket)
        Catch ex As Exception
        End Try
      Else
        Exit Sub
      End If

      ' LoadView is a non-public method, so it is invoked by reflection. If the packet could not
      ' be built, the view is not loaded but the grid is still made visible.
      If ViewPacket IsNot Nothing Then
        Dim nmi As MethodInfo = Globals.ACTUI.GetType().GetMethod("LoadView", flags)
        nmi.Invoke(Globals.ACTUI, New Object() {ViewPacket})
        ' Once the dashboard has been shown, logoff saves it.
        IsFirstRun = False
      End If
      DashForm.Dashboard1.MakeDashboardGridVisible()

      ' The wizard is modal and is shown only on the initial startup when its flag is set; it is
      ' disposed once it closes.
      If DashForm.Dashboard1.IsInitialStartup AndAlso DashForm.Dashboard1.ShowGettingStartedWizard Then
        Dim gsWizard As New GettingStartedWizard(DashForm.Dashboard1)
        gsWizard.ShowDialog()
        gsWizard.Dispose()
      End If

    Catch ex As Exception
      ' Errors go to ErrorController; if that call throws as well, the error is dropped.
      Try
        ErrorController.HandleError(ex)
      Catch ex2 As Exception

      End Try

    End Try
  End Sub
  Private Sub lnkAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim dlg As New AboutBox()
    ' The About box is given the assembly that defines Dashboard.
    dlg.AppEntryAssembly = [Assembly].GetAssembly(GetType(Dashboard))
    dlg.ShowDialog()
  End Sub
#Region "Framework Menu Stuff"
  ''' <summary>
  ''' Builds the command ID from the fixed prefix and the path, and takes the parent ID as
  ''' everything before the last slash. For example, "View/TLRDashboard" gives a parent of
  ''' ".../application/menu/View". An existing item is removed first, then the handler is registered
  ''' and the button is added. Any failure, such as a missing parent, is silently ignored.
  ''' </summary>
  Public Sub AddMenuItem(ByVal MenuPath As String, ByVal MenuText As String, ByVal Handler As CommandHandler)
    Try
      Dim commandID As String = "act-ui://com.act/application/menu/" + MenuPath
      'Code below right here is to solve the duplicate bug
      If Globals.ACTUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection(commandID) IsNot Nothing Then
        RemoveMenuItem(MenuPath)
      End If
      Dim parentID As String = commandID.Substring(0, commandID.LastIndexOf("/"))

      Dim parent As CommandBarControl = Globals.ACTUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection(parentID)
      Dim cb As CommandBarButton = New CommandBarButton(MenuText, MenuText, Nothing, commandID, Nothing, Nothing)
      cb.DisplayStyle = CommandBarControl.ItemDisplayStyle.Text
      Globals.ACTUI.RegisterCommand(commandID, Handler, RegisterType.Handler)
      parent.AddSubItem(cb)

    Catch nre As NullReferenceException
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Adds the button to each command bar whose name matches the first command bar of the current
  ''' view. The Contains check stops duplicates.
  ''' </summary>
  Public Sub AddToolBarItem(ByVal ToolbarPath As String, ByVal MenuText As String)
    Try
      Dim commandID As String = "act-ui://com.act/application/menu/" + ToolbarPath

      Dim bm As Bitmap = My.Resources.Resources.TLD_Icon32
      Dim bm16 As Bitmap = My.Resources.Resources.TLD_Icon16

      Dim cb As CommandBarButton = New CommandBarButton(MenuText, MenuText, Nothing, commandID, bm, bm16)
      cb.DisplayStyle = CommandBarControl.ItemDisplayStyle.TextAndIcon
      cb.LargeImage = bm

      For Each cmd As CommandBar In Globals.ACTUI.Explorer.CommandBarCollection
        Try
          If cmd.Name = Globals.ACTUI.CurrentView.GetCommandBarCollection()(0).Name Then
            If Not cmd.ControlCollection.Contains(commandID) Then
              cmd.ControlCollection.Add(CType(cb, CommandBarControl))
            End If
          End If
        Catch ex As Exception
        End Try
      Next

      ' Redraws the controls two levels under the window control at index 7.
      For Each Ctrl As Control In Globals.ACTUI.Controls(7).Controls
        For Each c2 As Control In Ctrl.Controls
          c2.Refresh()
        Next
      Next
    Catch nre As NullReferenceException
    Catch ex As Exception
      ErrorController.HandleError(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Revokes the command before taking the button off its parent menu. A missing item raises an
  ''' exception that is caught and ignored.
  ''' </summary>
  Private Sub RemoveMenuItem(ByVal MenuPath As String)
    Dim commandID As String = "act-ui://com.act/application/menu/" + MenuPath
    Try
      Globals.ACTUI.RevokeCommand(commandID)
      Dim child As CommandBarControl = Globals.ACTUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection(commandID)
      Dim parentId As String = commandID.Substring(0, commandID.LastIndexOf("/"))
      Globals.ACTUI.Explorer.CommandBarCollection("Connected Menus").ControlCollection(parentId).RemoveSubItem(child)
    Catch nre As NullReferenceException
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Within each command bar, the last control carrying the command is removed, and this happens
  ''' only after enumeration ends. Errors in one bar do not stop the others.
  ''' </summary>
  Private Sub RemoveToolbarItem(ByVal ToolbarPath As String)
    Try
      Dim commandID As String = "act-ui://com.act/application/menu/" + ToolbarPath

      For Each commandBar As CommandBar In Globals.ACTUI.Explorer.CommandBarCollection
        Try
          Dim ButtonMatch As CommandBarControl = Nothing
          For Each m As CommandBarControl In commandBar.ControlCollection
            If m.Command = commandID Then
              ButtonMatch = m
            End If
          Next

          If Not ButtonMatch Is Nothing Then
            commandBar.ControlCollection.Remove(ButtonMatch)
          End If
        Catch ex As Exception
        End Try
      Next
    Catch nre As NullReferenceException
    Catch ex As Exception

    End Try
  End Sub


#End Region '"Framework Menu Stuff"

#Region "Nav Bar"
  Private Sub AddNavBarItem(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      If Globals.ACTUI Is Nothing Then
        Exit Sub
      End If

      ' Searches all nested controls for "NavBar". If none exists yet, indexing the empty result
      ' throws, the exception is caught, and the next timer tick retries.
      Dim mSideBar As DevComponents.DotNetBar.SideBar = CType(Globals.ACTUI.Controls.Find("NavBar", True)(0), DevComponents.DotNetBar.SideBar)

      ' A button that has disappeared is added again on a later tick, as long as the timer has not
      ' yet stopped.
      If Not mSideBar.ExpandedPanel.SubItems.Contains("btnDashboard") Then
        Dim btnWarehouseReceiving As New DevComponents.DotNetBar.ButtonItem
        btnWarehouseReceiving.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        btnWarehouseReceiving.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        btnWarehouseReceiving.Name = "btnDashboard"
        btnWarehouseReceiving.Text = "WelvoVia" + vbCrLf + "Dashboard"
        btnWarehouseReceiving.Displayed = True
        btnWarehouseReceiving.Visible = True
        btnWarehouseReceiving.Image = My.Resources.Resources.TLD_Icon32
        btnWarehouseReceiving.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        btnWarehouseReceiving.ImageFixedSize = New Size(32, 32)
        mSideBar.ExpandedPanel.SubItems.Add(btnWarehouseReceiving)
        AddHandler btnWarehouseReceiving.Click, AddressOf btnDashboard_Click
        mSideBar.Invalidate()
      ElseIf tmrNavBarButton.Interval < 10000 Then
        tmrNavBarButton.Interval += 500
      Else
        tmrNavBarButton.Enabled = False
      End If
    Catch ex As Exception

    End Try
  End Sub
#End Region


End Class
