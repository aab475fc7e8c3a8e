''' <summary>
''' A popup form that moves itself back inside its screen's working area, fades in, and closes when
''' message 513 reaches a control other than itself. On load it registers itself as an
''' application-wide message filter and starts a timer whose ticks raise its opacity. The filter
''' checks each message the application dispatches and closes the form only if AllowClose is set,
''' the target control is known, is neither a CalendarPopup nor a MonthCalendar, and is neither this
''' form nor any of its nested controls. The filter is removed on both FormClosing and FormClosed.
''' </summary>
Public Class PopupForm
    Inherits Form
    Implements System.Windows.Forms.IMessageFilter
    Private tmrTransparency As New Windows.Forms.Timer
    Private _AllowClose As Boolean = True

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Property AllowClose() As Boolean
        Get
            Return _AllowClose
        End Get
        Set(ByVal Value As Boolean)
            _AllowClose = Value
        End Set
    End Property

    Private Sub PopupForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Application.RemoveMessageFilter(Me)
    End Sub

    <DebuggerStepThrough()> _
    Private Sub QuickDate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The working area comes from the screen holding the form's top-left corner, and only
            ' overflow past its right and bottom edges is pulled back.
            If Me.Right > Screen.GetWorkingArea(Me.Location).Right Then
                Me.Left = Screen.GetWorkingArea(Me.Location).Right - Me.Width
            End If
            If Me.Bottom > Screen.GetWorkingArea(Me.Location).Bottom Then
                Me.Top = Screen.GetWorkingArea(Me.Location).Bottom - Me.Height
            End If

            Application.AddMessageFilter(Me)

            AddHandler tmrTransparency.Tick, AddressOf tmrTransparency_Tick
            tmrTransparency.Interval = 5
            tmrTransparency.Start()
        Catch ex As Exception
            Me.Opacity = 1 'In case of error, show the form opaque
        End Try
    End Sub
    <DebuggerStepThrough()> _
    Private Sub QuickDate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Application.RemoveMessageFilter(Me)
        RemoveHandler tmrTransparency.Tick, AddressOf tmrTransparency_Tick
    End Sub
    <DebuggerStepThrough()> _
    Private Sub tmrTransparency_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Each 5 ms tick adds 0.1, so from 0 the form needs about ten ticks to reach full
            ' opacity; the next tick finds it above 0.96 and stops the timer.
            If Me.Opacity <= 0.96 Then
                Me.Opacity = Me.Opacity + 0.1
            Else
                tmrTransparency.Stop()
            End If

        Catch ex As Exception
            Me.Opacity = 1 'In case of error, show the form opaque
        End Try
    End Sub

    ''' <summary>
    ''' No path assigns the result, so it stays False and every message is still dispatched
    ''' normally.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Debug.WriteLine(m.ToString)
        Select Case m.Msg
            Case 513
                Dim ctrlClickedControl As System.Windows.Forms.Control = System.Windows.Forms.Control.FromHandle(m.HWnd)
                If ctrlClickedControl IsNot Nothing AndAlso AllowClose AndAlso ctrlClickedControl.GetType IsNot GetType(CalendarPopup) AndAlso ctrlClickedControl.GetType IsNot GetType(MonthCalendar) Then  'Verify the clicked control was found since we are only interested in clicks within our application, not other applications
                    If Not IsHandleEqual(m.HWnd, Me) = True Then
                        Me.Close()
                    End If
                End If
            Case 512
            Case 514
            Case 256
            Case 257
        End Select
    End Function

    <DebuggerStepThrough()> _
    Private Function IsHandleEqual(ByVal Handle As IntPtr, ByVal C As System.Windows.Forms.Control) As Boolean
        Dim AControl As Control
        ' Walks the control tree depth first, so a match on any nested child counts as this form.
        If C.Handle = Handle Then Return True
        For Each AControl In C.Controls
            If IsHandleEqual(Handle, AControl) Then Return True
        Next
        Return False
    End Function
End Class
