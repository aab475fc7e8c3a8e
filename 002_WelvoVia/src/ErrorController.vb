Imports System.Threading

''' <summary>
''' Manages errors for the application
''' </summary>
''' <remarks></remarks>
Public Class ErrorController

    ''' <summary>
    ''' Shared, so every HandleError call uses whichever dashboard was set last, by the constructor
    ''' or by the Dashboard property. When it is Nothing, the status update and countdown are
    ''' skipped, but the error is still logged.
    ''' </summary>
    Private Shared _Dashboard As WelvoVia.Dashboard
    Public Sub New(ByVal Dashboard As WelvoVia.Dashboard)
        _Dashboard = Dashboard

    End Sub
    ''' <summary>
    ''' Represents a reference to the dashboard object
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property Dashboard() As WelvoVia.Dashboard
        Get
            Return _Dashboard
        End Get
        Set(ByVal value As WelvoVia.Dashboard)
            _Dashboard = value
        End Set
    End Property

    ''' <summary>
    ''' Each shorter overload fills in a default and forwards: first an empty message, then True for
    ''' showing the exception text, then True for AskToSend.
    ''' </summary>
    Public Shared Sub HandleError(ByVal e As Exception)
        HandleError(e, "")
    End Sub

    Public Shared Sub HandleError(ByVal e As Exception, ByVal Message As String)
        HandleError(e, Message, True)
    End Sub
    Public Shared Sub HandleError(ByVal e As Exception, ByVal Message As String, ByVal DisplayErrorInMessage As Boolean)

        HandleError(e, Message, DisplayErrorInMessage, True)

    End Sub
    Public Shared Sub HandleError(ByVal e As Exception, ByVal Message As String, ByVal DisplayErrorInMessage As Boolean, ByVal AskToSend As Boolean)
        Try
            If Dashboard IsNot Nothing Then
                ' With DisplayErrorInMessage, the status reads the full exception text, then " -
                ' ", then the message; otherwise it shows the message alone. The exception object
                ' itself goes into StatusTag.
                If DisplayErrorInMessage Then
                    Dashboard.StatusText = e.ToString() + " - " + Message
                Else
                    Dashboard.StatusText = Message
                End If
                Dashboard.StatusTag = e

                Try
                    ' A background thread clears the status text after 20 seconds. If it fails to
                    ' start, that is ignored and the error is still shown and logged.
                    Dim oCountdown As New System.Threading.Thread(AddressOf CountDownToClose)
                    oCountdown.Start()
                Catch

                End Try
            End If
            ' A message box appears only when a debugger is attached, so normal runs show only the
            ' status text.
            If Diagnostics.Debugger.IsAttached Then
                MsgBox("Error: " + Message + vbNewLine & IIf(DisplayErrorInMessage, e.ToString, ""))
            End If

            WriteToLog(Message + ": " + e.ToString, EventLogEntryType.Error)
        Catch oE As Exception
            WriteToLog(Message + ": " + e.ToString, EventLogEntryType.Error)
        End Try
    End Sub

    Private Shared Sub CountDownToClose()
        Try
            ' Any exception here, including one from a Nothing Dashboard, is swallowed so the
            ' thread ends quietly.
            Thread.Sleep(20000)
            Dashboard.StatusText = ""
        Catch
        End Try
    End Sub

    Public Shared Sub WriteToLog(ByVal Message As String, ByVal type As EventLogEntryType)
        Try
            ' The event source, with a log of the same name, is created on first use. Any failure
            ' here or in writing makes the method return without logging.
            If Not EventLog.SourceExists("WelvoVia Dash") Then
                EventLog.CreateEventSource("WelvoVia Dash", "WelvoVia Dash")
            End If

            Dim EventLogger As New Diagnostics.EventLog
            EventLogger.Source = "WelvoVia Dash"
            EventLogger.ModifyOverflowPolicy(Diagnostics.OverflowAction.OverwriteAsNeeded, 1)

            Diagnostics.EventLog.WriteEntry("WelvoVia Dash", Message, type)

        Catch
            Exit Sub

        End Try
    End Sub


End Class
