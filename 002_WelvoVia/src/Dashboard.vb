Imports System.IO
Imports System.Xml

''' <summary>
''' The dashboard: a toolbar over the DashboardGrid (its direct child) and a status line. It
''' checks the activation, keeps the preferences in GlobalSettingsPath, opens and saves
''' dashboards as XML in the saves folder, and writes the /print, /excel and /o output.
''' </summary>
Public Class Dashboard

    ''' <summary>
    ''' Made in the constructor with this dashboard as its owner and never replaced, so callers can
    ''' hold on to it.
    ''' </summary>
    Private _ErrorController As ErrorController
    Private _StatusTag As Object
    Private _PrintOptions As New PrintOptions
    Private _PrintProvider As PrintProvider
    Private _Title As String = "New Dashboard"
    Private _StartupDash As String = "Last"
    Private _LastOpenedDash As String = ""
    ''' <summary>
    ''' Minutes, not milliseconds; set only through RefreshInterval so the timer follows it.
    ''' </summary>
    Private _RefreshInterval As Integer
    Private _ShowPanelWizardWelcome As Boolean = True
    Private _ShowGettingStartedWizard As Boolean = True
    ''' <summary>
    ''' Set by LoadGlobalSettings from whether the settings file existed; it never changes after
    ''' that.
    ''' </summary>
    Private _IsInitialStartup As Boolean
    ''' <summary>
    ''' OpenDashboard turns this off around its own grid reset so the PreDashboardReset handler does
    ''' not ask to save the dashboard being replaced.
    ''' </summary>
    Private _AskToSave As Boolean = True
    ''' <summary>
    ''' Set in Start when /o or print-at-startup was given, and cleared at the top of WriteOutput,
    ''' so the output is written once per run.
    ''' </summary>
    Private _WriteOutputWhenRefreshed As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _ErrorController = New ErrorController(Me)
        ' Scheduled runs and /o have no window, so their work starts with the message loop.
        If IsUnattended() Then AddHandler Application.Idle, AddressOf StartUnattended
    End Sub

#Region " Properties "

    Public ReadOnly Property ErrorController() As ErrorController
        Get
            Return _ErrorController
        End Get
    End Property

    Public Property StatusText() As String
        Get
            Return lblStatus.Text
        End Get
        Set(ByVal Value As String)
            ' Panels report status from their refresh thread; BeginInvoke queues the change on the
            ' UI thread without waiting for it.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetStatusText(AddressOf mSetStatusText), Value)
            Else
                mSetStatusText(Value)
            End If
        End Set
    End Property
    Private Delegate Sub dSetStatusText(ByVal Text As String)
    Private Sub mSetStatusText(ByVal Text As String)
        lblStatus.Text = Text
    End Sub

    Public Property StatusTag() As Object
        Get
            Return _StatusTag
        End Get
        Set(ByVal Value As Object)
            _StatusTag = Value
        End Set
    End Property

    Public ReadOnly Property PrintOptions() As PrintOptions
        Get
            Return _PrintOptions
        End Get
    End Property

    Public Property PrintProvider() As PrintProvider
        Get
            Return _PrintProvider
        End Get
        Set(ByVal Value As PrintProvider)
            _PrintProvider = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property

    ''' <summary>
    ''' "Last" reopens LastOpenedDash; any other value names a dashboard file.
    ''' </summary>
    Public Property StartupDash() As String
        Get
            Return _StartupDash
        End Get
        Set(ByVal Value As String)
            _StartupDash = Value
        End Set
    End Property

    Public Property LastOpenedDash() As String
        Get
            Return _LastOpenedDash
        End Get
        Set(ByVal Value As String)
            _LastOpenedDash = Value
        End Set
    End Property

    ''' <summary>
    ''' Minutes between automatic refreshes; 0 turns the timer off.
    ''' </summary>
    Public Property RefreshInterval() As Integer
        Get
            Return _RefreshInterval
        End Get
        Set(ByVal Value As Integer)
            _RefreshInterval = Value
            ' The timer is always stopped first, so a new interval restarts the countdown, and 0
            ' or a negative value leaves it off. For example, 15 gives 15 * 60000 = 900000 ms.
            tmrRefresh.Enabled = False
            If Value > 0 Then
                tmrRefresh.Interval = Value * 60000
                tmrRefresh.Enabled = True
            End If
        End Set
    End Property

    Public Property ShowPanelWizardWelcome() As Boolean
        Get
            Return _ShowPanelWizardWelcome
        End Get
        Set(ByVal Value As Boolean)
            _ShowPanelWizardWelcome = Value
        End Set
    End Property

    Public Property ShowGettingStartedWizard() As Boolean
        Get
            Return _ShowGettingStartedWizard
        End Get
        Set(ByVal Value As Boolean)
            _ShowGettingStartedWizard = Value
        End Set
    End Property

    ''' <summary>
    ''' True when no global settings file existed, so this is the first start for this user.
    ''' </summary>
    Public ReadOnly Property IsInitialStartup() As Boolean
        Get
            Return _IsInitialStartup
        End Get
    End Property

#End Region

#Region " Start "

    Private Shared Function IsUnattended() As Boolean
        ' A run under the SYSTEM account is taken as a scheduled run even without an output file.
        Return Globals.Args.ContainsKey("OutputFile") OrElse Environment.UserName = "SYSTEM"
    End Function

    Private Sub Dashboard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The designer must not run the activation check, and unattended runs start from
        ' Application.Idle instead of Load.
        If Me.DesignMode OrElse IsUnattended() Then Exit Sub
        Start(True)
    End Sub

    Private Sub StartUnattended(ByVal sender As Object, ByVal e As EventArgs)
        ' Idle fires again and again, so the handler removes itself first to start only once.
        RemoveHandler Application.Idle, AddressOf StartUnattended
        ' No window is shown, so the handles the refresh needs are made here.
        Me.CreateControl()
        Start(False)
    End Sub

    ''' <summary>
    ''' Checks the activation, reads the preferences and opens the startup dashboard.
    ''' </summary>
    Private Sub Start(ByVal ShowActivationScreen As Boolean)
        Dim Activation As New Activation
        ' Both flags follow ShowActivationScreen, so an unattended run never shows the activation
        ' screen.
        Globals.SetEdition(Activation.VerifyActivation(ShowActivationScreen, ShowActivationScreen))
        Globals.SetSerialNumber(Activation.GetSerialNumber(""))
        LoadGlobalSettings()

        _WriteOutputWhenRefreshed = Globals.Args.ContainsKey("OutputFile") OrElse Globals.Args.ContainsKey("PrintAtStartup")
        ' A StartupDash argument overrides the saved preference for this run only; it is not
        ' written back unless settings are saved later.
        If Globals.Args.ContainsKey("StartupDash") Then StartupDash = Globals.Args("StartupDash")
        ' "Last" or an empty value falls back to LastOpenedDash; for example, StartupDash "Last"
        ' with LastOpenedDash "Sales.xml" opens Sales.xml.
        Dim StartupFile As String = IIf(StartupDash = "Last" OrElse StartupDash = "", LastOpenedDash, StartupDash)
        If StartupFile <> "" Then
            If File.Exists(StartupFile) Then
                OpenDashboard(StartupFile)
            ElseIf Not (StartupDash = "Last" AndAlso ShowActivationScreen) Then
                ShowMessage("The startup dashboard " & StartupFile & " could not be found.")
            End If
        End If

        ' An edition of "None" means the activation check gave no edition.
        If Globals.Edition = "None" Then
            ' Panels refuse to refresh without an edition, so the output is written as it is.
            If _WriteOutputWhenRefreshed Then WriteOutput()
        Else
            grdDashboard.RefreshAllPanels()
        End If
    End Sub

    Private Sub ShowMessage(ByVal Message As String)
        Logging.WriteToLog(Message, Logging.DiagnosticLevel.WarningLog)
        If Not IsUnattended() Then MsgBox(Message, MsgBoxStyle.Information)
    End Sub

#End Region

#Region " Settings and files "

    Private Sub LoadGlobalSettings()
        ' On first start nothing is read and the field defaults stay in place.
        _IsInitialStartup = Not File.Exists(Globals.GlobalSettingsPath)
        If _IsInitialStartup Then Exit Sub
        Try
            Dim doc As New XmlDocument
            doc.Load(Globals.GlobalSettingsPath)
            Dim s As XmlElement = doc.DocumentElement
            StartupDash = s.GetAttribute("StartupDash")
            LastOpenedDash = s.GetAttribute("LastOpenedDash")
            ' The "0" prefix turns a missing attribute into 0 and leaves a number unchanged: "15"
            ' becomes "015", which is 15.
            RefreshInterval = CInt("0" & s.GetAttribute("RefreshInterval"))
            Globals.SavesFolder = s.GetAttribute("DashSavesPath")
            ' Any value other than "False", including a missing attribute, means True, so older
            ' settings files keep the wizards on.
            ShowGettingStartedWizard = s.GetAttribute("ShowGettingStartedWizard") <> "False"
            ShowPanelWizardWelcome = s.GetAttribute("ShowPanelWizardWelcome") <> "False"
        Catch ex As Exception
            Logging.WriteToLog("Could not read the settings: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
        End Try
    End Sub

    Public Sub SaveGlobalSettings()
        ' The Integer and Boolean values below are converted to text when written, giving "True"
        ' or "False", which is what LoadGlobalSettings compares against.
        Dim xw As XmlWriter = XmlWriter.Create(Globals.GlobalSettingsPath)
        xw.WriteStartElement("Settings")
        xw.WriteAttributeString("StartupDash", StartupDash)
        xw.WriteAttributeString("LastOpenedDash", LastOpenedDash)
        xw.WriteAttributeString("RefreshInterval", RefreshInterval)
        xw.WriteAttributeString("DashSavesPath", Globals.SavesFolder)
        xw.WriteAttributeString("ShowGettingStartedWizard", ShowGettingStartedWizard)
        xw.WriteAttributeString("ShowPanelWizardWelcome", ShowPanelWizardWelcome)
        xw.WriteEndElement()
        xw.Close()
    End Sub

    ''' <summary>
    ''' Saves to the file last opened or saved, or to the saves folder under the title.
    ''' </summary>
    Public Sub SaveDashboard()
        ' Nothing has been opened or saved yet, so the file name comes from the title; the folder
        ' is created on demand.
        If LastOpenedDash = "" Then
            If Not Directory.Exists(Globals.SavesFolder) Then Directory.CreateDirectory(Globals.SavesFolder)
            SaveDashboard(Globals.SavesFolder & "\" & Title & ".xml")
        Else
            SaveDashboard(LastOpenedDash)
        End If
    End Sub

    Public Sub SaveDashboard(ByVal FileName As String)
        Dim s As New XmlWriterSettings
        s.Indent = True
        Dim xw As XmlWriter = XmlWriter.Create(FileName, s)
        xw.WriteStartElement("Dashboard")
        xw.WriteAttributeString("Title", Title)
        xw.WriteAttributeString("RefreshInterval", RefreshInterval)
        ' Colors are stored as signed ARGB integers, which OpenDashboard turns back with
        ' Color.FromArgb.
        xw.WriteAttributeString("Color1", grdDashboard.Color1.ToArgb)
        xw.WriteAttributeString("Color2", grdDashboard.Color2.ToArgb)
        xw.WriteAttributeString("Color3", grdDashboard.Color3.ToArgb)
        xw.WriteAttributeString("TextColor", grdDashboard.TextColor.ToArgb)
        grdDashboard.Serialize(xw)
        PrintOptions.Serialize(xw)
        xw.WriteEndElement()
        xw.Close()
        ' The file just written becomes the one SaveDashboard() reuses and the one a "Last"
        ' startup reopens, so the settings are saved at once.
        LastOpenedDash = FileName
        SaveGlobalSettings()
    End Sub

    Public Sub OpenDashboard(ByVal FileName As String)
        ' The reset below clears the current dashboard; with _AskToSave off the user is not asked,
        ' and it is turned back on straight after so later resets ask again.
        _AskToSave = False
        grdDashboard.Reset(False)
        _AskToSave = True
        Dim reader As XmlReader = XmlReader.Create(FileName)
        Try
            ' Each element is picked by name, so the order of Dashboard, Structure and
            ' PrintSettings in the file does not matter; the grid and print options read their own
            ' parts from the reader.
            Do While reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.LocalName
                        Case "Dashboard"
                            Title = reader.GetAttribute("Title")
                            ' Same "0" prefix as the global settings, so a file without
                            ' RefreshInterval turns the timer off.
                            RefreshInterval = CInt("0" & reader.GetAttribute("RefreshInterval"))
                            grdDashboard.Color1 = Color.FromArgb(CInt(reader.GetAttribute("Color1")))
                            grdDashboard.Color2 = Color.FromArgb(CInt(reader.GetAttribute("Color2")))
                            grdDashboard.Color3 = Color.FromArgb(CInt(reader.GetAttribute("Color3")))
                            grdDashboard.TextColor = Color.FromArgb(CInt(reader.GetAttribute("TextColor")))
                        Case "Structure"
                            grdDashboard.Deserialize(reader)
                        Case "PrintSettings"
                            PrintOptions.Deserialize(reader)
                    End Select
                End If
            Loop
        Finally
            reader.Close()
        End Try
        ' Opening a file makes it the save target and the "Last" startup dashboard, just as saving
        ' does.
        LastOpenedDash = FileName
        SaveGlobalSettings()
    End Sub

    Public Sub MakeDashboardGridVisible()
        grdDashboard.Visible = True
    End Sub

    ''' <summary>
    ''' The grid hides itself while it resizes and then restores what Visible said before, which
    ''' is False while the window is not shown yet; so it is shown again with the dashboard.
    ''' </summary>
    Private Sub Dashboard_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Runs when the dashboard is shown, which brings back the grid that stayed hidden before
        ' the window existed.
        If Me.Visible Then MakeDashboardGridVisible()
    End Sub

#End Region

#Region " Output "

    Private Sub grdDashboard_PanelsRefreshComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDashboard.PanelsRefreshComplete
        ' The event may come from the refresh thread; BeginInvoke moves WriteOutput onto the UI
        ' thread that owns the grid.
        If _WriteOutputWhenRefreshed Then
            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(AddressOf WriteOutput))
            Else
                WriteOutput()
            End If
        End If
    End Sub

    ''' <summary>
    ''' /excel writes a workbook, /o alone a PDF, /print alone goes to the printer; a run with
    ''' no window then ends.
    ''' </summary>
    Private Sub WriteOutput()
        ' Cleared first so that a timer refresh after the output does not write it again.
        _WriteOutputWhenRefreshed = False
        Dim OutputFile As String = Globals.Args("OutputFile")
        Try
            ' Excel wins over PDF when both are asked for; without an output file the Excel
            ' provider keeps its own file name.
            If Globals.Args.ContainsKey("OutputToExcel") Then
                Dim ExcelProvider As New ExcelPrintProvider(grdDashboard)
                If OutputFile <> "" Then ExcelProvider.Filename = OutputFile
                PrintProvider = ExcelProvider
            ElseIf OutputFile <> "" Then
                Dim PDF As New InfragisticsPDFPrintProvider(grdDashboard)
                PDF.PDFFilename = OutputFile
                PrintProvider = PDF
            Else
                PrintProvider = New InfragisticsPrintProvider(grdDashboard)
            End If
            PrintProvider.Print()
        Catch ex As Exception
            Logging.WriteToLog("Could not write the output: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
        End Try
        ' A run with a window stays open after printing; only unattended runs end here, even when
        ' the output failed and was only logged.
        If IsUnattended() Then Application.Exit()
    End Sub

#End Region

#Region " Toolbar "

    Private Sub grdDashboard_PreDashboardReset(ByVal sender As Object, ByRef e As System.ComponentModel.CancelEventArgs) Handles grdDashboard.PreDashboardReset
        ' Off only while OpenDashboard resets the grid; every other reset asks, and Cancel stops
        ' the reset.
        If Not _AskToSave Then Exit Sub
        Select Case MsgBox("Do you want to save the current dashboard first?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            Case MsgBoxResult.Yes
                SaveDashboard()
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub

    Private Sub grdDashboard_PostDashboardReset(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDashboard.PostDashboardReset
        ' After a reset the dashboard has no file, so the next SaveDashboard() writes to the saves
        ' folder under "New Dashboard".
        Title = "New Dashboard"
        LastOpenedDash = ""
        PrintProvider = Nothing
        _PrintOptions = New PrintOptions
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        grdDashboard.Reset(True)
    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim dlg As New OpenFileDialog
        dlg.InitialDirectory = Globals.SavesFolder
        dlg.Filter = "Dashboards (*.xml)|*.xml"
        If dlg.ShowDialog() = DialogResult.OK Then
            OpenDashboard(dlg.FileName)
            ' OpenDashboard only loads the layout; panels fetch their data here, just as Start
            ' refreshes after its own open.
            grdDashboard.RefreshAllPanels()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The folder is made before the dialog so InitialDirectory points at a folder that exists.
        If Not Directory.Exists(Globals.SavesFolder) Then Directory.CreateDirectory(Globals.SavesFolder)
        Dim dlg As New SaveFileDialog
        dlg.InitialDirectory = Globals.SavesFolder
        dlg.Filter = "Dashboards (*.xml)|*.xml"
        dlg.FileName = Title
        If dlg.ShowDialog() = DialogResult.OK Then
            ' The title follows the chosen file name, so a later SaveDashboard() without a name
            ' would build the same path.
            Title = Path.GetFileNameWithoutExtension(dlg.FileName)
            SaveDashboard(dlg.FileName)
        End If
    End Sub

    ''' <summary>
    ''' The refresh timer shares this handler, so timed and manual refreshes behave the same.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click, tmrRefresh.Tick
        grdDashboard.RefreshAllPanels()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim dlg As New PrintSetup(grdDashboard)
        dlg.ShowDialog(Me.ParentForm)
    End Sub

    Private Sub btnPreferences_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreferences.Click
        Dim dlg As New Preferences
        dlg.ShowGettingStartedWizard = ShowGettingStartedWizard
        dlg.DashSavesPath = Globals.SavesFolder
        dlg.RefreshInterval = RefreshInterval
        dlg.StartupDash = StartupDash
        If dlg.ShowDialog(Me.ParentForm) = DialogResult.OK Then
            ShowGettingStartedWizard = dlg.ShowGettingStartedWizard
            Globals.SavesFolder = dlg.DashSavesPath
            RefreshInterval = dlg.RefreshInterval
            StartupDash = dlg.StartupDash
            ' Preferences are written at once instead of waiting for the next dashboard save.
            SaveGlobalSettings()
        End If
    End Sub

    Private Sub btnColors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColors.Click
        Dim dlg As New SelectDashColors
        dlg.Color1 = grdDashboard.Color1
        dlg.Color2 = grdDashboard.Color2
        dlg.Color3 = grdDashboard.Color3
        dlg.TextColor = grdDashboard.TextColor
        If dlg.ShowDialog(Me.ParentForm) = DialogResult.OK Then
            grdDashboard.Color1 = dlg.Color1
            grdDashboard.Color2 = dlg.Color2
            grdDashboard.Color3 = dlg.Color3
            grdDashboard.TextColor = dlg.TextColor
            ' The colors belong to the dashboard file, not the global settings, so they are kept
            ' only when the dashboard is saved.
            grdDashboard.Refresh()
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Dim dlg As New GettingStartedWizard(Me)
        dlg.ShowDialog(Me.ParentForm)
    End Sub

    Private Sub btnAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        Dim dlg As New AboutBox
        dlg.AppEntryAssembly = GetType(Dashboard).Assembly
        dlg.ShowDialog(Me.ParentForm)
    End Sub

#End Region

End Class
