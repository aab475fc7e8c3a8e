''' <summary>
''' Writes timestamped, quoted, comma-separated lines to a Log.txt file through the shared Trace
''' listeners, and uses the trace indent level to show nesting. Init must run first: it removes an
''' oversized file and attaches the file listener that every later write goes through. The XML
''' helpers take the caller's name from the stack and wrap each loop or element in a matching
''' begin/end pair, so nested reading appears as indented blocks.
''' </summary>
Public Class Logging
    Private Shared TextTrace As System.Diagnostics.TextWriterTraceListener

    Public Enum DiagnosticLevel
        ErrorLog = 0
        WarningLog = 1
        InfoLog = 2
        ' The levels the plug-ins log at; all but Off are written.
        OnlyCritical
        Minimal
        Errors
        [Error]
        Warning
        Basic
        Normal
        AdditionalInfo
        Verbose
        ''' <summary>
        ''' Counting on from InfoLog = 2 makes OnlyCritical 3 and Off 12.
        ''' </summary>
        Off
    End Enum

    Public Shared Sub Init()
        'Check the Length of the Log File before performing writes
        If IO.File.Exists(AppDataFolder & "\Log.txt") Then
            ' A file larger than 8 MiB (8,388,608 bytes) is deleted so the log starts over; a
            ' smaller file is kept and appended to.
            If FileLen(AppDataFolder & "\Log.txt") > (1024 * 1024 * 8) Then
                IO.File.Delete(AppDataFolder & "\Log.txt")
            End If
        End If

        TextTrace = New System.Diagnostics.TextWriterTraceListener(AppDataFolder + "\Log.txt")
        ' AutoFlush writes each line out as soon as it is logged, and each indent level adds four
        ' spaces.
        Trace.AutoFlush = True
        Trace.IndentSize = 4
        ' Each call to Init adds another listener to the shared Trace collection.
        Trace.Listeners.Add(TextTrace)
    End Sub

    Public Shared Sub IncreaseLogIndent()
        Trace.Indent()
    End Sub
    Public Shared Sub DecreaseLogIndent()
        Trace.Unindent()
    End Sub
    Public Shared Sub WriteToLog(ByVal Message As String, ByVal Level As DiagnosticLevel)
        WriteToLog(Message, Level, 0)
    End Sub
    Public Shared Sub WriteToLog(ByVal Message As String, ByVal Level As DiagnosticLevel, ByVal Severity As Integer)
        ' Builds a line such as "timestamp","ErrorLog","text", with every field in double quotes.
        Message = """" + Now.ToString() + """,""" + Level.ToString() + """,""" + Message + """"
        ' Every level except Off writes the same line.
        Select Case Level
            Case DiagnosticLevel.ErrorLog
                Trace.WriteLine(Message)
            Case DiagnosticLevel.WarningLog
                Trace.WriteLine(Message)
            Case DiagnosticLevel.InfoLog
                Trace.WriteLine(Message)
            Case DiagnosticLevel.Off
            Case Else
                Trace.WriteLine(Message)
        End Select
    End Sub

    Public Shared Sub WriteBeginDeserializationLoopToLog()
        Dim callStack As New System.Diagnostics.StackTrace()
        ' Frame 1 is the method that called this helper, so the log names the caller rather than
        ' Logging itself.
        Dim method As System.Reflection.MethodBase = callStack.GetFrame(1).GetMethod()
        WriteToLog("Beginning Deserialization Loop in " + method.ReflectedType.Name + "." + method.Name, DiagnosticLevel.InfoLog)
        ' Indenting after the begin line and unindenting before the end line leaves both at the
        ' same depth, with the loop's output one step deeper; calls must be paired or the indent
        ' stays off.
        Trace.IndentLevel += 1
    End Sub

    Public Shared Sub WriteEndDeserializationLoopToLog()
        Trace.IndentLevel -= 1
        Dim callStack As New System.Diagnostics.StackTrace()
        Dim method As System.Reflection.MethodBase = callStack.GetFrame(1).GetMethod()
        WriteToLog("Finished Deserialization Loop in " + method.ReflectedType.Name + "." + method.Name, DiagnosticLevel.InfoLog)
    End Sub

    Public Shared Sub WriteReaderToLog(ByVal reader As Xml.XmlReader)
        ' Whitespace nodes are skipped so formatting between elements does not fill the log.
        If reader.NodeType = Xml.XmlNodeType.Whitespace Then Return
        Dim callStack As New System.Diagnostics.StackTrace()
        Dim method As System.Reflection.MethodBase = callStack.GetFrame(1).GetMethod()
        WriteToLog(method.ReflectedType.Name + "." + method.Name + " - Node Type: " + reader.NodeType.ToString() + " - Name: " + reader.Name + " - Is Empty Element: " + CStr(reader.IsEmptyElement), DiagnosticLevel.InfoLog, 3)
    End Sub

    Public Shared Sub WriteBeginElementToLog(ByVal reader As Xml.XmlReader)
        Dim callStack As New System.Diagnostics.StackTrace()
        Dim method As System.Reflection.MethodBase = callStack.GetFrame(1).GetMethod()
        WriteToLog("Beginning Element" + method.ReflectedType.Name + "." + method.Name + " - Element Name: " + reader.Name, DiagnosticLevel.InfoLog, 3)
        ' Pairs with WriteEndElementToLog in the same way as the loop helpers.
        Trace.IndentLevel += 1
    End Sub
    Public Shared Sub WriteEndElementToLog(ByVal reader As Xml.XmlReader)
        Trace.IndentLevel -= 1
        Dim callStack As New System.Diagnostics.StackTrace()
        Dim method As System.Reflection.MethodBase = callStack.GetFrame(1).GetMethod()
        WriteToLog("Finished Element " + method.ReflectedType.Name + "." + method.Name + " - Element Name: " + reader.Name, DiagnosticLevel.InfoLog, 3)
    End Sub

End Class
