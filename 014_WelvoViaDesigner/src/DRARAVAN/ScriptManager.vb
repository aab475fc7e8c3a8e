' Keeps the in-memory list of scripts, turns them into Visual Basic source, compiles them into one
' assembly and creates instances of the compiled classes on demand. Each script becomes a class
' whose name comes from Script.Name: spaces become underscores, parentheses are dropped and
' "_Script" is appended. GetScriptsCode and every GetIScript/GetIACTScript lookup must apply this
' same rule, or types will not be found. Lookups return an instance only after CompileScripts has
' succeeded, because until then the stored assembly is Nothing. Serialize writes only scripts
' whose trigger is not Screen, while Deserialize adds a script for each node it visits inside
' Scripts.
Imports WelvoVia.Designer
Imports ACT.UI.Windows.Forms
Imports System.IO
Imports ACT.Framework
Imports ACT.UI
Imports System.Reflection
Imports DRARAVAN
Imports System.Layout

Namespace Global.DRARAVAN
Public Class ScriptManager
    ''' <summary>
    ''' The list-returning properties hand out new lists, so callers can filter or reorder them
    ''' without touching this one. The Script objects in them are the same instances.
    ''' </summary>
    Private _Scripts As New List(Of Script)
    ''' <summary>
    ''' Set only by a CompileScripts call that has no compiler errors. A failed compile leaves the
    ''' previously compiled assembly in place.
    ''' </summary>
    Private _Assembly As System.Reflection.Assembly

    Public ReadOnly Property Assembly() As System.Reflection.Assembly
        Get
            ' Even with a compiled assembly, callers see Nothing unless the scripting feature
            ' check passes, and then all GetI... properties return Nothing.
            If ContainsFeature(Features.Scripting) Then Return _Assembly
            Return Nothing
        End Get
    End Property

    Public Enum Events
        Screen
        Logon
        Logoff
        ContactChanged
        ExitField
    End Enum

    Public Sub AddScript(ByVal Script As Script)
        _Scripts.Add(Script)
    End Sub

    Public Sub ClearScripts()
        _Scripts.Clear()
    End Sub

    Public ReadOnly Property Scripts(ByVal Screen As DRARAVAN.Layout.Screen) As List(Of Script)
        Get
            Dim ret As New List(Of Script)
            For Each script As script In _Scripts
                ' Compares by reference, so passing Nothing yields the scripts that have no screen
                ' attached.
                If script.Screen Is Screen Then
                    ret.Add(script)
                End If
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property NonScreenScripts() As List(Of Script)
        Get
            Dim ret As New List(Of Script)
            For Each script As script In _Scripts
                ' Filters on the trigger event, not on Screen, so a script with a screen but a
                ' non-Screen trigger is included.
                If Not script.TriggerEvent = Events.Screen Then
                    ret.Add(script)
                End If
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property Scripts() As List(Of Script)
        Get
            Dim ret As New List(Of Script)
            For Each script As Script In _Scripts
                ret.Add(script)
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property Script(ByVal Screen As DRARAVAN.Layout.Screen) As Script
        Get
            For Each s As Script In _Scripts
                If s.Screen Is Screen Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Script(ByVal TriggerEvent As String) As Script
        Get
            For Each s As Script In _Scripts
                ' Compares against the enum member's name, e.g. "Logon", and returns only the
                ' first match.
                If s.TriggerEvent.ToString = TriggerEvent Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetIScript(ByVal SubEntityForm As SubEntityForm) As IScript
        Get
            If Not Assembly Is Nothing Then
                Try
                    ' Example: a screen named "Contact (Main)" becomes "Contact_(Main)", then
                    ' "Contact_Main", giving type "DRARAVAN.Contact_Main_Script". The DRARAVAN
                    ' prefix comes from the /rootnamespace option in Scripting.CompileScript.
                    Dim t As Type = Assembly.GetType("DRARAVAN." & SubEntityForm.Screen.Name.Replace(" ", "_").Replace("(", "").Replace(")", "") & "_Script")
                    If Not t Is Nothing Then
                        ' The compiled class needs a constructor taking these three arguments,
                        ' otherwise CreateInstance throws. Here that failure is logged and Nothing
                        ' is returned, unlike the two overloads below, which let exceptions reach
                        ' the caller.
                        Return Activator.CreateInstance(t, ACTApp, ACTUI, SubEntityForm)
                    End If
                Catch ex As Exception
                    Log.WriteToLog(ex.ToString, Log.DiagnosticLevel.ErrorLog, False)
                End Try
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetIScript(ByVal Script As Script) As IScript
        Get
            If Not Assembly Is Nothing Then
                Dim t As Type = Assembly.GetType("DRARAVAN." & Script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "") & "_Script")
                If Not t Is Nothing Then
                    ' For a screen script, Name comes from the screen, so this finds the same
                    ' class as the form overload but creates it with no form.
                    Return Activator.CreateInstance(t, ACTApp, ACTUI, Nothing)
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetIACTScript(ByVal Script As Script) As IACTScript
        Get
            If Not Assembly Is Nothing Then
                Dim t As Type = Assembly.GetType("DRARAVAN." & Script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "") & "_Script")
                If Not t Is Nothing Then
                    ' Non-screen scripts implement IACTScript and are created through a
                    ' two-argument constructor.
                    Return Activator.CreateInstance(t, ACTApp, ACTUI)
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public Function CompileScripts() As System.CodeDom.Compiler.CompilerResults
        Log.WriteToLog("Begin Compile Scripts", Log.DiagnosticLevel.InfoLog)
        ' A permission failure while creating the folder shows a message and stops compilation
        ' before any files are deleted.
        If Not System.IO.Directory.Exists(ScriptsFolder) Then
            Try
                System.IO.Directory.CreateDirectory(ScriptsFolder)
            Catch ex As UnauthorizedAccessException
                Log.WriteToLog("No permission to create the scripts folder", Log.DiagnosticLevel.WarningLog, False)
                MsgBox("You do not have the required permission to run scripts.  You must have full access to the " & DRARAVAN.ProgramFilesFolder & " folder.  Contact your administrator.", MsgBoxStyle.Exclamation, "Access Denied")
                Return Nothing
            End Try
        End If
        Log.WriteToLog("Removing previous DLLs that may exist", Log.DiagnosticLevel.InfoLog)
        ' Files that cannot be deleted stay in place. FindNextScriptName then picks a
        ' higher-numbered output name, so the new assembly does not collide with them.
        DeleteDLLFiles()
        Dim Code() As String = GetScriptsCode()
        If Code.Length > 0 Then
            Dim cr As System.CodeDom.Compiler.CompilerResults = Nothing
            Try
                Log.WriteToLog("Compiling", Log.DiagnosticLevel.InfoLog)
                ' No extra reference is passed. The output file name comes from
                ' Scripting.FindNextScriptName.
                cr = Scripting.CompileScript(Code, "", Scripting.Languages.VB)
                If cr.Errors.Count = 0 Then
                    _Assembly = cr.CompiledAssembly
                Else
                    Log.WriteToLog("Found " & CStr(cr.Errors.Count) & " errors compiling.", Log.DiagnosticLevel.ErrorLog, False)
                    For Each err As System.CodeDom.Compiler.CompilerError In cr.Errors
                        Log.WriteToLog("Error: " & err.ToString, Log.DiagnosticLevel.ErrorLog, False)
                    Next
                End If
            Catch ex As Exception
                Log.WriteToLog("There was an error compiling WelvoVia Designer Scripts.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
            ' Nothing if the compiler threw before producing results, so callers must check both
            ' for Nothing and for Errors.
            Return cr
        Else
            ' With no scripts, nothing is compiled and the stored assembly is left as it was.
            Return Nothing
        End If
    End Function

    Public Sub Serialize(ByVal xw As System.Xml.XmlWriter)
        xw.WriteStartElement("Scripts")
        For Each script As Script In Scripts
            If Not script.TriggerEvent = Events.Screen Then script.Serialize(xw)
        Next
        xw.WriteEndElement()
    End Sub

    Public Sub Deserialize(ByRef reader As System.Xml.XmlReader)
        If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.Name = "Scripts" Then
            If Not reader.IsEmptyElement Then
                ' Moves from <Scripts> to its first child. The loop body runs at least once,
                ' handles one node per pass, and stops with the reader on the closing </Scripts>
                ' tag.
                reader.Read()
                Do
                    Dim s As New Script
                    s.Deserialize(reader)
                    AddScript(s)
                    reader.Read()
                Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.Name = "Scripts"
            Else
                ' An empty <Scripts/> has no end tag, so a single Read moves past it.
                reader.Read()
            End If
        End If
    End Sub

    Public Sub DeleteDLLFiles()
        If System.IO.Directory.Exists(ScriptsFolder) Then
            For Each filename As String In System.IO.Directory.GetFiles(ScriptsFolder)
                Try
                    ' Each failure is swallowed, so one undeletable file does not stop the
                    ' remaining files from being removed.
                    System.IO.File.Delete(filename)
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    Private Function GetScriptsCode() As String()
        Dim Code As New ArrayList
        For Each script As Script In _Scripts
            ' Screen scripts get the IScript declaration and the ScriptClass resource; all others
            ' get the IACTScript declaration and ScriptACTClass. The user's SourceCode is pasted
            ' directly into the class body, so it must be valid as class members.
            If Not script.Screen Is Nothing Then
                Dim str As String
                'Script version
                str = "Imports ACT.UI" & vbCrLf
                str &= "Imports ACT.Framework" & vbCrLf
                str &= "Imports ACT.Framework.Contacts" & vbCrLf
                str &= "Imports ACT.Framework.Companies" & vbCrLf
                str &= "Imports ACT.Framework.Groups" & vbCrLf

                str &= "Public Class " & script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "") & "_Script : Implements DRARAVAN.IScript" & vbCrLf
                str &= script.SourceCode & vbCrLf & vbCrLf
                str &= My.Resources.ScriptClass & vbCrLf
                str &= "End Class" & vbCrLf & vbCrLf
                Code.Add(str)
            Else
                Dim str As String
                'ACT Script version
                str = "Imports ACT.UI" & vbCrLf
                str &= "Imports ACT.Framework" & vbCrLf
                str &= "Imports ACT.Framework.Contacts" & vbCrLf
                str &= "Imports ACT.Framework.Companies" & vbCrLf
                str &= "Imports ACT.Framework.Groups" & vbCrLf
                str &= "Public Class " & script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "") & "_Script : Implements DRARAVAN.IACTScript" & vbCrLf
                str &= script.SourceCode & vbCrLf & vbCrLf
                str &= My.Resources.ScriptACTClass & vbCrLf
                str &= "End Class" & vbCrLf & vbCrLf
                Code.Add(str)
            End If
        Next
        ' One element per script. Each is a separate compilation unit, and all of them are passed
        ' together to a single compile.
        Return Code.ToArray(GetType(String))
    End Function

End Class
End Namespace
