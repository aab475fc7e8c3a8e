' Sends application log lines through System.Diagnostics.Trace to Globals.LogFile, and can also
' write entries to the Windows event log. Init must run first: it attaches the one shared file
' listener, and until then WriteToLog reaches only the listeners Trace already has. Every
' WriteToLog overload forwards to the five-parameter version, which writes one line of quoted,
' comma-separated fields. IncreaseLogIndent and DecreaseLogIndent change the indent of all later
' Trace output.
Imports System.Windows.Forms
Imports System.Environment
Imports System.Diagnostics
Imports System.IO


Public Class Log
    Enum DiagnosticLevel
        ErrorLog
        WarningLog
        InfoLog
    End Enum

    ''' <summary>
    ''' The single file listener shared by all calls; it is created in Init.
    ''' </summary>
    Private Shared TextTrace As TextWriterTraceListener

    Public Shared Sub Init()
        If IO.File.Exists(Globals.LogFile) Then
            ' FileLen returns bytes, so a log larger than 4194304 bytes is deleted and the new
            ' listener starts a fresh file.
            If FileLen(Globals.LogFile) > 4194304 Then
                File.Delete(Globals.LogFile)
            End If
        End If
        TextTrace = New TextWriterTraceListener(Globals.LogFile)
        ' Each line is flushed as soon as it is written, so the file is up to date even if the
        ' process ends suddenly.
        Trace.AutoFlush = True
        Trace.IndentSize = 4
        Trace.Listeners.Add(TextTrace)
    End Sub

    Public Shared Sub IncreaseLogIndent()
        Trace.Indent()
    End Sub

    Public Shared Sub DecreaseLogIndent()
        Trace.Unindent()
    End Sub

    ''' <summary>
    ''' Writes under source "APFW" with event ID 999. If that write fails, the message goes to the
    ''' file log at InfoLog level, which shows no dialog.
    ''' </summary>
    Public Shared Sub WriteToEventLog(ByVal Message As String)
        'Handles a scenario where the Windows Event Log is full.
        Try
            EventLog.WriteEntry("APFW", Message, EventLogEntryType.Information, 999)
        Catch Ex As Exception
            Try
                WriteToLog(Message & " - Windows Application Event log FULL.", DiagnosticLevel.InfoLog)
            Catch Ex2 As Exception
                'Can't do a thing, Event log and File Log permissions full.
            End Try
        End Try
    End Sub

    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, ByVal Level As DiagnosticLevel)
        ' Unlike the base method's default, this overload passes True for ShowMsgBox.
        WriteToLog(Message, Nothing, Level, Nothing, True)
    End Sub

    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, ByVal Level As DiagnosticLevel, ByVal ShowMsgBox As Boolean)
        WriteToLog(Message, Nothing, Level, Nothing, ShowMsgBox)
    End Sub

    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, ByVal Err As Exception, ByVal Level As DiagnosticLevel)
        WriteToLog(Message, Err, Level, Nothing, True)
    End Sub

    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, ByVal Err As Exception, Optional ByVal Level As DiagnosticLevel = DiagnosticLevel.ErrorLog, Optional ByVal Severity As Integer = 0, Optional ByVal ShowMsgBox As Boolean = False)
        Dim DisplayMessage As String
        DisplayMessage = Message

        ' The line has the form "timestamp","ErrorLog","text", while DisplayMessage keeps the bare
        ' text for the dialog.
        Message = """" & Now.ToString & """" & "," & """" & Level.ToString & """" & "," & """" & Message & """"
        Select Case Level
            Case DiagnosticLevel.ErrorLog
                ' With an exception, its full text is appended to the line, and an ErrorWindow is
                ' shown when ShowMsgBox is set. Any exception raised by the window is swallowed.
                If Not Err Is Nothing Then
                    Trace.WriteLine(Message & " - " & Err.ToString)
                    If Message <> "" AndAlso ShowMsgBox Then
                        Try
                            Using EW As New ErrorWindow(DisplayMessage, Err.ToString, Err)
                                EW.ShowDialog()
                            End Using
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    Trace.WriteLine(Message)
                    If Message <> "" AndAlso ShowMsgBox Then
                        Try
                        Catch ex As Exception
                        End Try
                    End If
                End If
            ' Warnings and info messages are only traced and never show a dialog.
            Case DiagnosticLevel.WarningLog
                Trace.WriteLine(Message)
            Case DiagnosticLevel.InfoLog
                Trace.WriteLine(Message)
        End Select
    End Sub
End Class
