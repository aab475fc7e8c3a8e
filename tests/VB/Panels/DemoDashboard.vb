Imports System.IO
Imports System.Reflection
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' The dashboard program's globals started as Driver.Main starts them with /f /u /p, on a fresh copy
''' of the ACT! stand-in's demo database: the install names the test's folder, whose Plugins folder
''' holds the ACT! panels as the build puts them beside the program; PluginController loads them
''' there (Assembly.LoadFrom; Mono hands back the copy this test assembly already references, so
''' both see one set of types) and the driver logs on. The edition is set by the test's own call.
''' </summary>
Public Class DemoDashboard
    Implements IDisposable

    Private Shared ReadOnly InstallFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WelvoVia Results", "WelvoVia Dashboard", "InstallPath.dat")
    Private ReadOnly OldInstall As String
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "actpanels-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Pad As String

    Public Sub New()
        Pad = MakeDemo.Build(Folder)
        Dim Plugins As String = Path.Combine(AppContext.BaseDirectory, "Plugins")
        Directory.CreateDirectory(Plugins)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "WelvoViaACTPanels.dll"), Path.Combine(Plugins, "WelvoViaACTPanels.dll"), True)
        If File.Exists(InstallFile) Then OldInstall = File.ReadAllText(InstallFile)
        Directory.CreateDirectory(Path.GetDirectoryName(InstallFile))
        File.WriteAllText(InstallFile, AppContext.BaseDirectory.TrimEnd("/"c))
        Start("Admin", "admin")
        SetEdition("Manager")
    End Sub

    ''' <summary>Loads the plug-ins anew with the database, user and password of the command line.</summary>
    Public Sub Start(ByVal User As String, ByVal Password As String)
        GetType(WelvoVia.Globals).GetField("_PluginController", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        ACTGlobals.SetACTApp(Nothing)
        WelvoVia.Globals.Init(New Hashtable From {{"DatabasePath", Pad}, {"Username", User}, {"Password", Password}})
    End Sub

    Public Shared Sub SetEdition(ByVal Edition As String)
        GetType(WelvoVia.Globals).GetMethod("SetEdition", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, New Object() {Edition})
    End Sub

    ''' <summary>An ACT Panel of the component in the style, shown on a form and refreshed as the dashboard refreshes it.</summary>
    Public Shared Function Show(ByVal Component As IDataComponent, ByVal Style As BaseDisplayStyle) As BasePanel
        Dim Panel As BasePanel = PanelFactory.CreateNewPanel(WelvoVia.Globals.PluginController.GetPanelType(Component.PanelType))
        Dim Host As New Form With {.Width = 900, .Height = 500}
        Panel.Dock = DockStyle.Fill
        Host.Controls.Add(Panel)
        Host.Show()
        Panel.Component = Component
        Panel.DisplayStyle = Style
        Panel.BeginRefreshData(True)
        Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
        Return Panel
    End Function

    ''' <summary>The text of one column of a list style's rows, in the rows' order.</summary>
    Public Shared Function Column(ByVal Style As UltraList, ByVal Caption As String) As String()
        Dim Grid As Infragistics.Win.UltraWinGrid.UltraGrid = Style.Controls.OfType(Of Infragistics.Win.UltraWinGrid.UltraGrid).Single
        Dim Col As Infragistics.Win.UltraWinGrid.UltraGridColumn = Grid.DisplayLayout.Bands(0).Columns.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridColumn).First(Function(c) c.Header.Caption = Caption)
        Return Grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Select(Function(r) r.Cells(Col).Text).ToArray
    End Function

    ''' <summary>A KPI style's table as "row value value...", one entry a row, sorted, joined by "; ".</summary>
    Public Shared Function KPITable(ByVal Style As ACTUltraKPI) As String
        Dim Grid As Infragistics.Win.UltraWinGrid.UltraGrid = Style.Controls.OfType(Of Infragistics.Win.UltraWinGrid.UltraGrid).Single
        Return String.Join("; ", Grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Select(Function(r) String.Join(" ", r.Band.Columns.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridColumn).Select(Function(c) r.Cells(c).Text))).OrderBy(Function(s) s))
    End Function

    ''' <summary>A graph's series as "name=sum of values", sorted, joined by "|".</summary>
    Public Shared Function Series(ByVal Style As ACTGraphControl) As String
        Dim Chart As dotnetCHARTING.WinForms.Chart = Style.Controls.OfType(Of dotnetCHARTING.WinForms.Chart).Single
        Return String.Join("|", Chart.SeriesCollection.Cast(Of dotnetCHARTING.WinForms.Series).Select(Function(s) s.Name & "=" & s.Elements.Cast(Of dotnetCHARTING.WinForms.Element).Sum(Function(e) e.YValue)).OrderBy(Function(e) e))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        SetEdition(Nothing)
        If ACTGlobals.ACTApp IsNot Nothing Then ACTGlobals.ACTApp.LogOff()
        ACTGlobals.SetACTApp(Nothing)
        If OldInstall Is Nothing Then File.Delete(InstallFile) Else File.WriteAllText(InstallFile, OldInstall)
    End Sub
End Class
