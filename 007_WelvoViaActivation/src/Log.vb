''' <summary>
''' Routes diagnostic messages through the shared System.Diagnostics Trace system to a text log
''' file, with a side path to the Windows Application event log. Init has to run first: it removes
''' an oversized log file and registers the file listener. Every WriteToLog overload then passes its
''' arguments to the five-argument version, which formats a quoted line and writes it through Trace.
''' The indent helpers change Trace's global indent, so they affect all later lines from any caller.
''' </summary>
Public Class Log

    ''' <summary>
    ''' File listener created by Init; each call to Init replaces this reference and adds one more
    ''' listener to Trace.Listeners, so every line is then written once per listener.
    ''' </summary>
    Private Shared TextTrace As Diagnostics.TextWriterTraceListener

    ''' <summary>
    ''' The level name is written verbatim into each log line, e.g. "ErrorLog".
    ''' </summary>
    Public Enum DiagnosticLevel
        ErrorLog
        WarningLog
        InfoLog
    End Enum

    Public Shared Sub Init(ByVal LogFile As String)
        ' ************************************
        ' Maximum size of the log file is 4MB 
        ' ************************************
        If IO.File.Exists(LogFile) = True Then
            ' 4194304 bytes is 4 × 1024 × 1024; a larger file is deleted so the listener starts a
            ' new one, while a smaller one is kept and appended to.
            If FileLen(LogFile) > 4194304 Then
                IO.File.Delete(LogFile)
            End If
        End If

        TextTrace = New Diagnostics.TextWriterTraceListener(LogFile)
        ' AutoFlush pushes each line to disk at once, so entries are kept without an explicit
        ' Flush call.
        Trace.AutoFlush = True
        Trace.IndentSize = 4
        Diagnostics.Trace.Listeners.Add(TextTrace)

    End Sub


    Public Shared Sub IncreaseLogIndent()
        Trace.Indent()
    End Sub


    Public Shared Sub DecreaseLogIndent()
        Trace.Unindent()
    End Sub

    Public Shared Sub WriteToEventLog(ByVal Message As String)
        Try

            ' Writes under source "APFW" with event ID 999 and the Information entry type.
            EventLog.WriteEntry("APFW", Message, EventLogEntryType.Information, 999)

        Catch ex As Exception

            ' The inner Try keeps a second failure from escaping, and the message goes to the
            ' trace file with a suffix instead.
            Try
                WriteToLog(Message + " - Windows Application Event log FULL.", DiagnosticLevel.InfoLog)
            Catch exp As Exception

            End Try
        End Try

    End Sub

    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, _
                             ByVal Level As DiagnosticLevel)

        ' Defaults are no exception, severity 0 and the message box flag on.
        WriteToLog(Message, Nothing, Level, 0, True)

    End Sub


    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, _
                                 ByVal Level As DiagnosticLevel, _
                                 ByVal ShowMsgBox As Boolean)

        WriteToLog(Message, Nothing, Level, 0, ShowMsgBox)

    End Sub

    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, _
                                 ByVal Err As Exception, _
                                 ByVal Level As DiagnosticLevel)

        WriteToLog(Message, Err, Level, 0, True)

    End Sub


    ' ******************************************************
    ' Writes the message to the trace log.
    ' ******************************************************
    <DebuggerStepThrough()> _
    Public Shared Sub WriteToLog(ByVal Message As String, _
                                 ByVal Err As Exception, _
                                 ByVal Level As DiagnosticLevel, _
                                 ByVal Severity As Integer, _
                                 ByVal ShowMsgBox As Boolean)

        Dim UnmodifiedMessage As String

        UnmodifiedMessage = Message

        ' Builds a CSV-style line of three quoted fields, e.g. "<current time>","WarningLog","Disk
        ' low".
        Message = """" & Now.ToString & """,""" & Level.ToString & """,""" & Message & """"

        Select Case Level
            Case DiagnosticLevel.ErrorLog
                If Not Err Is Nothing Then

                    ' Exception.ToString adds the type, message and stack trace after " - ".
                    Trace.WriteLine(Message & " - " + Err.ToString)

                    If Message <> "" Then
                        If ShowMsgBox Then

                            Try

                            Catch ex As Exception

                            End Try

                        End If
                    End If

                Else

                    Trace.WriteLine(Message)

                    If Message <> "" Then
                        If ShowMsgBox Then

                            Try

                            Catch ex As Exception

                            End Try

                        End If
                    End If

                End If

            ' Warning and info lines ignore Err and ShowMsgBox.
            Case DiagnosticLevel.WarningLog
                Trace.WriteLine(Message)

            Case DiagnosticLevel.InfoLog
                Trace.WriteLine(Message)

        End Select
    End Sub

End Class
