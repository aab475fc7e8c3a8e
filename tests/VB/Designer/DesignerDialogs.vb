Imports System.Reflection

''' <summary>
''' Drives the Designer's dialogs the way a user does: each window that opens is handed, once shown,
''' to the step written for its type, which sets its controls and clicks its links and buttons. A
''' failing step closes its window and is thrown again when the run is over.
''' </summary>
Public Class DesignerDialogs
    Private ReadOnly Steps As New Dictionary(Of String, Action(Of Form))
    Private Failure As Exception
    Private Before As New List(Of Form)
    ''' <summary>The type names of the windows shown, in order.</summary>
    Public ReadOnly Shown As New List(Of String)

    Public Sub Add(ByVal FormType As String, ByVal [Step] As Action(Of Form))
        Steps(FormType) = [Step]
    End Sub

    ''' <summary>Runs Action (which opens the first window) in the session, with the steps answering its windows.</summary>
    Public Sub Run(ByVal Session As DesignerSession, ByVal Action As Action, Optional ByVal Answer As DialogResult = DialogResult.OK)
        Failure = Nothing
        Before = Application.OpenForms.Cast(Of Form).ToList()
        Session.Run(Action, AddressOf OnForm, Answer)
        If Failure IsNot Nothing Then Throw New Exception("A dialog step failed", Failure)
    End Sub

    ''' <summary>Opens the menu item of ACT!'s menu path (such as "Tools/DefineCustomTables").</summary>
    Public Sub RunMenu(ByVal Session As DesignerSession, ByVal MenuPath As String, Optional ByVal Answer As DialogResult = DialogResult.OK)
        Run(Session, Sub() Session.App.ExecuteCommand("act-ui://com.act/application/menu/" & MenuPath), Answer)
    End Sub

    Private Sub OnForm(ByVal f As Form)
        If Before.Contains(f) Then Return
        Shown.Add(f.GetType.Name)
        Dim [Step] As Action(Of Form) = Nothing
        If Not Steps.TryGetValue(f.GetType.Name, [Step]) Then Return
        f.BeginInvoke(Sub()
                          Try
                              [Step](f)
                          Catch ex As Exception
                              If Failure Is Nothing Then Failure = ex
                              f.Close()
                          End Try
                      End Sub)
    End Sub

    ''' <summary>The control of this name on the form.</summary>
    Public Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True).Single, T)
    End Function

    ''' <summary>Clicks the link of this name, which must be enabled.</summary>
    Public Shared Sub Click(ByVal f As Control, ByVal Name As String)
        Dim link As LinkLabel = Find(Of LinkLabel)(f, Name)
        Assert.True(link.Enabled, Name & " is disabled")
        Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    ''' <summary>Raises a control's event by its On... method, as a user's click, key or move does.</summary>
    Public Shared Sub Raise(ByVal Control As Control, ByVal Method As String, ByVal e As EventArgs)
        Control.GetType.GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Type() {e.GetType}, Nothing).Invoke(Control, New Object() {e})
    End Sub

    ''' <summary>Clicks the dialog's OK button.</summary>
    Public Shared Sub OK(ByVal f As Form)
        CType(f.AcceptButton, Button).PerformClick()
    End Sub

    ''' <summary>Runs SQL on the session's database the way the query library does (the session's CommandLoader).</summary>
    Public Shared Function Sql(ByVal Session As DesignerSession, ByVal Query As String) As DataTable
        Dim fwk As Act.Framework.ActFramework = Session.App.ActFramework
        Dim loader As Act.Data.CommandLoader = CType(fwk.SessionManager.GetType.GetProperty("CommandLoader", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(fwk.SessionManager), Act.Data.CommandLoader)
        Dim processor As Act.Data.CommandProcessor = CType(Activator.CreateInstance(GetType(Act.Data.CommandProcessor), True), Act.Data.CommandProcessor)
        Dim ds As New DataSet
        processor.Execute(loader.ConnectionString, Query, "Result", ds)
        Return ds.Tables("Result")
    End Function
End Class
