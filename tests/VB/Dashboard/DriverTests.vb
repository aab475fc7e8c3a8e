Imports System.IO
Imports WelvoVia

''' <summary>
''' The dashboard program's start through Driver.Main, as a user or a schedule runs it.
''' </summary>
Public Class DriverTests
    Implements IDisposable

    ''' <summary>Later tests' dashboards must not take these switches for an unattended run.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Globals.Args.Clear()
    End Sub

    <Fact>
    Public Sub StartShowsTheActivationWizardThenTheDashboardWindow()
        Dim Shown As New List(Of Form)
        Using d As New DialogDriver(Sub(f)
                                        Shown.Add(f)
                                        ' Cancelling the wizard leaves the program locked; then the window opens.
                                        If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel Else f.Close()
                                    End Sub)
            Driver.Main(New String() {})
        End Using

        Assert.IsType(Of Activate)(Shown(0))
        Dim Window As Form = Shown(1)
        Assert.Equal("WelvoVia Dash", Window.Text)
        Dim Dash As Dashboard = Window.Controls.OfType(Of Dashboard).Single()
        Assert.Single(Dash.Controls.OfType(Of DashboardGrid))
        Assert.Single(Dash.Controls.OfType(Of ToolStrip).Where(Function(t) Not TypeOf t Is StatusStrip))
        Assert.Equal("None", Globals.Edition)
    End Sub

    <Fact>
    Public Sub UnattendedRunParsesTheSwitchesWritesTheWorkbookAndExits()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        Dim Workbook As String = Path.Combine(Folder, "out.xls")

        Using d As New DialogDriver()
            Driver.Main(New String() {"/print", "/excel", "/o" & Workbook, "/dNoSuchDash.xml", "/fDemo.pad", "/uChris", "/psecret"})
            ' No window and no message: the missing startup dashboard is only logged.
            Assert.Empty(d.Messages)
        End Using

        Assert.Equal(True, Globals.Args("PrintAtStartup"))
        Assert.Equal(True, Globals.Args("OutputToExcel"))
        Assert.Equal(Workbook, Globals.Args("OutputFile"))
        Assert.Equal("NoSuchDash.xml", Globals.Args("StartupDash"))
        Assert.Equal("Demo.pad", Globals.Args("DatabasePath"))
        Assert.Equal("Chris", Globals.Args("Username"))
        Assert.Equal("secret", Globals.Args("Password"))
        Assert.True(File.Exists(Workbook))
    End Sub

End Class
