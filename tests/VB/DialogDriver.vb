Imports System.Reflection

''' <summary>
''' Answers the windows a job opens while a test runs it on this thread: each new form is handed
''' to the test's handler, and message boxes are recorded and closed.
''' </summary>
Public Class DialogDriver
    Implements IDisposable

    Private WithEvents Poll As New Timer With {.Interval = 100}
    Private ReadOnly Seen As New HashSet(Of Form)
    Private ReadOnly OnForm As Action(Of Form)

    ''' <summary>The texts of the message boxes shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The button message boxes are closed with (OK, or Yes for a test that confirms).</summary>
    Public Answer As DialogResult = DialogResult.OK

    Public Sub New(Optional ByVal OnForm As Action(Of Form) = Nothing)
        Me.OnForm = OnForm
        Poll.Start()
    End Sub

    Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse Seen.Contains(f) Then Continue For
            Seen.Add(f)
            Dim text As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(f)))
                f.DialogResult = Answer
            ElseIf OnForm IsNot Nothing Then
                OnForm(f)
            End If
        Next
    End Sub

    ''' <summary>Pumps messages until the condition holds or the time runs out.</summary>
    Public Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 30) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Poll.Stop()
        Poll.Dispose()
    End Sub
End Class
