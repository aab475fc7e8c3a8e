Imports System.IO
Imports System.Reflection
Imports WelvoVia
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' The stand-in ACT! program started as its Main starts it, with the dashboard's ACT! plug-in in its
''' plug-ins folder, on a fresh copy of the demo database. The dashboard is installed in the test's
''' folder (InstallPath.dat names it; its Plugins folder holds the ACT! panels and the tips, as the
''' build puts them beside the dashboard program), has no settings yet (its first start) and saves
''' into a folder of the run. What the run changes is put back at the end.
''' </summary>
Public Class ActProgramRun
    Implements IDisposable

    Public Const DashCommand As String = "act-ui://com.act/application/menu/View/TLRDashboard"
    Private Shared ReadOnly InstallFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WelvoVia Results", "WelvoVia Dashboard", "InstallPath.dat")
    Private ReadOnly OldInstall, OldSettings As String
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "actprogram-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Pad, Saves, ActPlugins As String
    Public App As Act.UI.ActApplication
    ''' <summary>Whether the Getting Started wizard showed when the dashboard last opened.</summary>
    Public WizardShown As Boolean

    Public Sub New()
        Pad = MakeDemo.Build(Folder)
        Saves = Path.Combine(Folder, "Saves")
        ActPlugins = Path.Combine(Folder, "ACT Plugins")
        Directory.CreateDirectory(ActPlugins)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "WelvoViaACTPanels.dll"), Path.Combine(ActPlugins, "WelvoViaACTPanels.dll"))
        Directory.CreateDirectory(Path.Combine(AppContext.BaseDirectory, "Plugins"))
        For Each f As String In {"WelvoViaACTPanels.dll", "TipsTricks.xml"}
            File.Copy(Path.Combine(AppContext.BaseDirectory, f), Path.Combine(AppContext.BaseDirectory, "Plugins", f), True)
        Next
        If File.Exists(InstallFile) Then OldInstall = File.ReadAllText(InstallFile)
        Directory.CreateDirectory(Path.GetDirectoryName(InstallFile))
        File.WriteAllText(InstallFile, AppContext.BaseDirectory.TrimEnd("/"c))
        If File.Exists(Globals.GlobalSettingsPath) Then
            OldSettings = File.ReadAllText(Globals.GlobalSettingsPath)
            File.Delete(Globals.GlobalSettingsPath)
        End If
        Globals.SavesFolder = Saves
    End Sub

    ''' <summary>Starts the program anew (a new process would have no plug-ins loaded yet) and waits for its logon.</summary>
    Public Sub Start(ByVal User As String, ByVal Password As String)
        EndPlugins()
        ACTGlobals.SetACTApp(Nothing)
        ACTGlobals.SetACTUI(Nothing)
        App = ActProgram.Start({"/f" & Pad, "/u" & User, "/p" & Password}, ActPlugins)
        App.Show()
        Assert.True(DialogDriver.WaitFor(Function() App.CurrentView IsNot Nothing))
    End Sub

    ''' <summary>
    ''' Opens the dashboard (by the menu unless Open says how) with its activation check cancelled
    ''' and the Getting Started wizard confirmed; behind the check the edition is set by this call.
    ''' </summary>
    Public Function OpenDashboard(Optional ByVal Open As Action = Nothing) As Dashboard
        WizardShown = False
        Using d As New DialogDriver(Sub(f)
                                        If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel
                                        If TypeOf f Is GettingStartedWizard Then
                                            WizardShown = True
                                            CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                        End If
                                    End Sub)
            If Open Is Nothing Then App.ExecuteCommand(DashCommand) Else Open()
        End Using
        DemoDashboard.SetEdition("Manager")
        Assert.Same(ACTGlobals.DashboardForm, App.CurrentView)
        Return ACTGlobals.DashboardForm.Controls.OfType(Of Dashboard).Single
    End Function

    ''' <summary>
    ''' Ends the dashboard's plug-ins loaded so far as the end of their process would: their drivers'
    ''' nav-bar timers stop (else they add the nav-bar button of the old driver to the next window).
    ''' </summary>
    Private Shared Sub EndPlugins()
        Dim Field As FieldInfo = GetType(Globals).GetField("_PluginController", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim Controller As Object = Field.GetValue(Nothing)
        If Controller IsNot Nothing Then
            For Each Driver As Object In CType(Controller.GetType.GetField("Drivers", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Controller), ArrayList)
                Dim NavBarTimer As Timer = TryCast(Driver.GetType.GetField("tmrNavBarButton", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(Driver), Timer)
                If NavBarTimer IsNot Nothing Then NavBarTimer.Enabled = False
            Next
        End If
        Field.SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>The text of a field (its column, TABLE.COLUMN) in the detail view ACT! shows.</summary>
    Public Function Field(ByVal Column As String) As String
        Dim Shown As Control = CType(App.CurrentView, Control).Controls.Find(Column, True).Single
        Return If(TypeOf Shown Is Act.UI.PickList.NuPicklistControl, CType(Shown, Act.UI.PickList.NuPicklistControl).TextBox.Text, Shown.Text)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If App IsNot Nothing AndAlso Not App.IsDisposed Then App.Close()
        DemoDashboard.SetEdition(Nothing)
        ACTGlobals.SetACTApp(Nothing)
        ACTGlobals.SetACTUI(Nothing)
        EndPlugins()
        Globals.SavesFolder = Nothing
        If OldSettings Is Nothing Then File.Delete(Globals.GlobalSettingsPath) Else File.WriteAllText(Globals.GlobalSettingsPath, OldSettings)
        If OldInstall Is Nothing Then File.Delete(InstallFile) Else File.WriteAllText(InstallFile, OldInstall)
        Directory.Delete(Folder, True)
    End Sub
End Class
