Imports System.IO
Imports WelvoVia

''' <summary>
''' The activation check that the dashboard runs at start, and the edition gate behind it.
''' </summary>
Public Class ActivationTests

    Private Shared ReadOnly RegFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WelvoVia Results", "WelvoVia Dashboard", "TLDReg.dat")

    <Fact>
    Public Sub OnlineActivationShowsTheServiceRefusal()
        ' The listener asks for port 0 so the system picks a free port; it is stopped at once so
        ' the server can bind that port.
        Dim FreePort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        FreePort.Start()
        Dim Port As Integer = CType(FreePort.LocalEndpoint, Net.IPEndPoint).Port
        FreePort.Stop()
        Dim Server As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "LicenceServer.exe") & """ " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            ' ReadLine waits for the server's first line of output before the wizard sends
            ' anything to it.
            Server.StandardOutput.ReadLine()
            ' The program's .config points the service at this machine; the test host's config is
            ' not read for settings, so the test points the setting there itself.
            Dim Settings As Configuration.ApplicationSettingsBase = GetType(Globals).Assembly.GetType("WelvoVia.My.MySettings").GetProperty("Default").GetValue(Nothing)
            Settings("Dashboard_com_dalvivel_dashboard_Activation") = "http://127.0.0.1:" & Port & "/activation/activation.asmx"
            Dim Wizard As New Activate
            Using d As New DialogDriver()
                Wizard.Show()
                CType(Wizard.Controls.Find("TabControl1", True)(0), TabControl).SelectedIndex = 1
                Wizard.Controls.Find("txtSerialNumber", True)(0).Text = "xa1234567"
                CType(Wizard.Controls.Find("btnNext", True)(0), Button).PerformClick()
                ' The refusal message appears only after the service has answered, so the test
                ' waits until the driver has recorded at least one message.
                Assert.True(DialogDriver.WaitFor(Function() d.Messages.Count > 0))
                Assert.StartsWith("Your serial number could not be validated by the activation service.", d.Messages(0))
            End Using
            Assert.False(File.Exists(RegFile))
            Wizard.Close()
        Finally
            ' The server is killed in Finally so that it stops even when an assert above fails.
            Server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ASerialWhoseUnlockCodeDoesNotVerifyGivesNoEdition()
        Directory.CreateDirectory(Path.GetDirectoryName(RegFile))
        ' The file holds a serial and an unlock code joined by an asterisk; the code does not
        ' verify, so the check gives "None".
        File.WriteAllText(RegFile, "xa1234567*123-45")
        Try
            Assert.Equal("None", New Activation().VerifyActivation(False, False))
        Finally
            File.Delete(RegFile)
        End Try
    End Sub

    <Fact>
    Public Sub PanelsDoNotRefreshWithoutAnEdition()
        ' SetEdition is a non-public Shared method, so it is reached by reflection and invoked
        ' with Nothing as the target.
        Dim SetEdition As Reflection.MethodInfo = GetType(Globals).GetMethod("SetEdition", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim Panel As New BlankPanel
        SetEdition.Invoke(Nothing, New Object() {"None"})
        Panel.BeginRefreshData(True)
        ' With the edition "None", BeginRefreshData does not start a refresh, so Refreshing is
        ' already False when it returns.
        Assert.False(Panel.Refreshing)
        ' Behind the check (the test sets the edition itself) the same call starts the refresh.
        SetEdition.Invoke(Nothing, New Object() {"Manager"})
        Try
            Panel.BeginRefreshData(False)
            Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
        Finally
            ' Setting the edition back to Nothing keeps it from leaking into later tests, which
            ' share Globals and run one at a time.
            SetEdition.Invoke(Nothing, New Object() {Nothing})
        End Try
    End Sub

End Class
