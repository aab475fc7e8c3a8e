Imports System.IO
Imports System.Reflection

''' <summary>
''' The Designer as the ACT! program starts it, on a fresh copy of the ACT! stand-in's demo
''' database: an ActApplication (the main window's stand-in), the plug-in loaded from the plug-ins
''' folder (the test's own folder, where the build puts WelvoViaDesigner.dll and
''' WelvoVia.Activation.dll) by its IPlugin type, and logons that run the Designer's start-up. At
''' logon the activation dialog shows; a test that goes on behind the check sets the edition by
''' its own call (MetaDataManager's Friend SetEdition) while the dialog is up, then closes it.
''' </summary>
Public Class DesignerSession
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "designer-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Pad As String
    Public ReadOnly App As New Act.UI.ActApplication
    Public ReadOnly Plugin As Act.UI.IPlugin
    Private ReadOnly Files As New ActivationFiles

    ''' <summary>Whether the activation dialog showed at the last logon.</summary>
    Public DialogShown As Boolean
    ''' <summary>The message boxes of the last logon.</summary>
    Public Messages As New List(Of String)
    ''' <summary>The Designer's error windows of the last logon (message and details), closed when shown.</summary>
    Public ReadOnly Errors As New List(Of String)

    Public Sub New()
        Pad = MakeDemo.Build(Folder)
        Dim Plugins As String = AppContext.BaseDirectory
        Dim Designer As Assembly = Assembly.LoadFrom(Path.Combine(Plugins, "WelvoViaDesigner.dll"))
        ' The Designer loads the activation library from its own folder; the test host runs it
        ' from a shadow copy, so the library goes there too, as it lies beside it in the plug-ins folder.
        Dim Beside As String = Path.Combine(Path.GetDirectoryName(Designer.Location), "WelvoVia.Activation.dll")
        If Not File.Exists(Beside) Then File.Copy(Path.Combine(Plugins, "WelvoVia.Activation.dll"), Beside)
        For Each t As Type In Designer.GetExportedTypes
            If GetType(Act.UI.IPlugin).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then Plugin = CType(Activator.CreateInstance(t), Act.UI.IPlugin)
        Next
        Plugin.OnLoad(App)
        DeletePersonalFiles()
        ' The file dialogs open on the desktop, as on a user's machine (Mono's refuses a missing one).
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
    End Sub

    ''' <summary>
    ''' Logs on; while the activation dialog is up, Edition (if given) is set by the test's own
    ''' call and DuringDialog (if given) drives the dialog, which is then closed.
    ''' </summary>
    Public Sub LogOn(ByVal User As String, ByVal Password As String, Optional ByVal Edition As String = Nothing, Optional ByVal DuringDialog As Action(Of Form) = Nothing)
        DialogShown = False
        Dim failure As Exception = Nothing
        Errors.Clear()
        Using d As New DialogDriver(Sub(f)
                                        If CloseError(f) OrElse f.GetType.Name <> "ActivationDialog" Then Return
                                        DialogShown = True
                                        f.BeginInvoke(Sub()
                                                          Try
                                                              If DuringDialog IsNot Nothing Then DuringDialog(f)
                                                              If Edition IsNot Nothing Then SetEdition(Edition)
                                                          Catch ex As Exception
                                                              failure = ex
                                                          Finally
                                                              f.DialogResult = DialogResult.Cancel
                                                          End Try
                                                      End Sub)
                                    End Sub)
            App.LogOn(Pad, User, Password)
            Messages = d.Messages.ToList
        End Using
        If failure IsNot Nothing Then Throw New Exception("Driving the activation dialog failed", failure)
    End Sub

    ''' <summary>
    ''' Runs a step of the Designer's own with its error windows recorded in Errors and closed, its
    ''' message boxes in Messages (closed with Answer) and its other windows handed to OnForm.
    ''' </summary>
    Public Sub Run(ByVal Action As Action, Optional ByVal OnForm As Action(Of Form) = Nothing, Optional ByVal Answer As DialogResult = DialogResult.OK)
        Errors.Clear()
        Using d As New DialogDriver(Sub(f) If Not CloseError(f) AndAlso OnForm IsNot Nothing Then OnForm(f))
            d.Answer = Answer
            Action()
            Messages = d.Messages.ToList
        End Using
    End Sub

    Private Function CloseError(ByVal f As Form) As Boolean
        If f.GetType.Name <> "ErrorWindow" Then Return False
        Errors.Add(f.Controls.Find("lblMessage", True)(0).Text & vbLf & f.Controls.Find("txtDetails", True)(0).Text)
        f.DialogResult = DialogResult.Cancel
        Return True
    End Function

    ''' <summary>Sets the edition by the test's own call (MetaDataManager's Friend SetEdition).</summary>
    Public Sub SetEdition(ByVal Edition As String)
        MetadataManager.GetType.GetMethod("SetEdition", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(MetadataManager, New Object() {Edition})
    End Sub

    Public Sub LogOff()
        App.LogOff()
    End Sub

    ''' <summary>The Designer's metadata manager of the current logon (ACTPlugin's Friend property).</summary>
    Public ReadOnly Property MetadataManager As Object
        Get
            Return Plugin.GetType.GetProperty("MetadataManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Plugin)
        End Get
    End Property

    ''' <summary>The menu item of ACT!'s menu path (such as "Tools/DefineCustomTables"), or Nothing.</summary>
    Public Function MenuItem(ByVal MenuPath As String) As Act.UI.Core.CommandBarControl
        Return App.Explorer.CommandBarCollection("Connected Menus").ControlCollection("act-ui://com.act/application/menu/" & MenuPath)
    End Function

    ''' <summary>The Designer's personal-settings files of the demo database.</summary>
    Public ReadOnly Property PersonalFiles As String()
        Get
            Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WelvoVia Results", "WelvoVia Designer")
            If Not Directory.Exists(dir) Then Return New String() {}
            Return Directory.GetFiles(dir, "Demo*-Personal.xml")
        End Get
    End Property

    Private Sub DeletePersonalFiles()
        For Each f As String In PersonalFiles
            File.Delete(f)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' (The test logs off, which runs the Designer's teardown.)
        If App.ActFramework.IsLoggedOn Then App.LogOff()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f IsNot App Then f.Close()
        Next
        App.Dispose()
        DeletePersonalFiles()
        Files.Dispose()
        Directory.Delete(Folder, True)
    End Sub
End Class
