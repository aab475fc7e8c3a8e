Imports System.IO

''' <summary>
''' The licence server stand-in run on a free port for one test, with the activation library's
''' service setting pointed at it (the test host's .config is not read for a library's settings,
''' so the test sets it itself, as the ACT! program's .config does).
''' </summary>
Public Class LicenceServerRun
    Implements IDisposable

    Private ReadOnly Server As Process
    Public ReadOnly Url As String

    Public Sub New()
        Dim FreePort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        FreePort.Start()
        Dim Port As Integer = CType(FreePort.LocalEndpoint, Net.IPEndPoint).Port
        FreePort.Stop()
        Server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "LicenceServer.exe") & """ " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine()
        Url = "http://127.0.0.1:" & Port & "/activation/activation.asmx"
        Dim Settings As Configuration.ApplicationSettingsBase = Reflection.Assembly.LoadFrom(Path.Combine(AppContext.BaseDirectory, "WelvoVia.Activation.dll")).GetType("WelvoVia.Activation.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Settings("WelvoVia_Activation_wsActivation_Activation") = Url
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.WaitForExit()
    End Sub
End Class
