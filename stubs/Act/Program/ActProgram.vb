' Stand-in for the ACT! program: its main window (Act.UI.ActApplication) with the plug-ins of its
' Plugins folder: each Act.UI.IPlugin class of the folder's assemblies is made and given the window.
' The window logs on when it shows, then shows the contact detail view; it logs off when it closes.
'     mono ActStandIn.exe /f<database .pad> /u<user> /p<password>
Imports System.IO
Imports System.Reflection
Imports Act.UI

Public Module ActProgram

    Public Sub Main(ByVal Args() As String)
        Application.EnableVisualStyles()
        ' An error in an event handler is shown and the program goes on, as Windows Forms does by
        ' default (Mono would end the program); Abort ends it.
        AddHandler Application.ThreadException, Sub(s, e) If New ThreadExceptionDialog(e.Exception).ShowDialog() = DialogResult.Abort Then Application.Exit()
        Application.Run(Start(Args, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plugins")))
    End Sub

    ''' <summary>The main window with the folder's plug-ins loaded; it logs on as Args say when it shows.</summary>
    Public Function Start(ByVal Args() As String, ByVal PluginsFolder As String) As ActApplication
        Dim App As New ActApplication
        For Each Library As String In Directory.GetFiles(PluginsFolder, "*.dll")
            For Each t As Type In Assembly.LoadFrom(Library).GetExportedTypes
                If GetType(IPlugin).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then CType(Activator.CreateInstance(t), IPlugin).OnLoad(App)
            Next
        Next
        AddHandler App.Shown, Sub() LogOn(App, Args)
        AddHandler App.FormClosing, Sub() If App.ActFramework.IsLoggedOn Then App.LogOff()
        Return App
    End Function

    ''' <summary>Logs on with /f /u /p; ACT!'s refusal is shown and the window closes.</summary>
    Private Sub LogOn(ByVal App As ActApplication, ByVal Args() As String)
        Dim Pad As String = "", User As String = "", Password As String = ""
        For Each Arg As String In Args
            If Arg.StartsWith("/f") Then Pad = Arg.Substring(2)
            If Arg.StartsWith("/u") Then User = Arg.Substring(2)
            If Arg.StartsWith("/p") Then Password = Arg.Substring(2)
        Next
        Try
            App.LogOn(Pad, User, Password)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ACT!")
            App.Close()
            Return
        End Try
        App.Text = "ACT! - " & App.ActFramework.CurrentDatabase
        App.UIContactManager.ShowDetailView()
    End Sub

End Module
