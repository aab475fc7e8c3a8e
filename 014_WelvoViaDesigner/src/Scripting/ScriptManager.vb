' Keeps the list of Script definitions for an entity and writes their source code to .vb files in
' the scripts folder. It compiles those files into a single assembly through ScriptingHelper. It
' then creates script objects from that assembly by turning a screen or script name into a type
' name under WelvoVia.Designer. CompileScripts must succeed and the Scripting feature must be
' enabled before the Get accessors return anything. The constructor adds a default ACT script.
' Deserialize replaces that script with any ACT script found in the metadata, and Serialize writes
' back only the scripts that are not Screen or ExitField scripts.
Imports System.IO
Imports System.Reflection
Imports System.Xml

Imports Act.Framework.CustomEntities

Namespace Scripting

Public Class ScriptManager

    Private _MetadataManager As MetaDataManager
    ''' <summary>
    ''' Insertion order matters: each Script lookup returns the first match.
    ''' </summary>
    Private _Scripts As New List(Of Script)
    ''' <summary>
    ''' Set only by a compile that has no errors. A failed compile leaves the previous assembly in
    ''' place.
    ''' </summary>
    Private _Assembly As Assembly
    ''' <summary>
    ''' Cache for GetIACTScript. Once it is created, the same instance is returned for every later
    ''' call, whatever Script is passed.
    ''' </summary>
    Private ACTScript As IACTScript

    Public Sub New(ByVal ActApp As Act.Framework.ActFramework, ByVal ActUI As Act.UI.ActApplication, ByVal MetadataManager As MetadataManager)

        Me.ActApp = ActApp
        Me.ActUI = ActUI
        _MetadataManager = MetadataManager

        'All entities will have an "ACT" script 
        Dim Script As New Script
        ' This name resolves to the type WelvoVia.Designer.ACT_Script when the script instance is
        ' looked up.
        Script.Name = "ACT Script"
        Script.TriggerEvent = ScriptManager.Events.ACT
        AddScript(Script)

    End Sub

    Private Dim ActApp As Act.Framework.ActFramework
    Private Dim ActUI As Act.UI.ActApplication

#Region "Properties"

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Public ReadOnly Property Assembly() As Assembly
        Get
            ' Hides a compiled assembly when the Scripting feature is off.
            If MetadataManager.ContainsFeature(Globals.Features.Scripting) Then

                Return _Assembly

            Else : Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Scripts(ByVal Screen As WelvoVia.Designer.Layout.Screen) As List(Of Script)
        Get

            Dim ScreenScripts As New List(Of Script)

            For Each Script As Script In _Scripts
                ' This is a reference comparison, so only the very same Screen object matches, not
                ' an equal one.
                If Script.Screen Is Screen Then
                    ScreenScripts.Add(Script)
                End If
            Next

            Return ScreenScripts

        End Get
    End Property

    Public ReadOnly Property Scripts() As List(Of Script)
        Get

            ' The list is a new copy, so a caller that adds to or removes from it leaves _Scripts
            ' unchanged.
            Dim ScriptList As New List(Of Script)

            For Each Script As Script In _Scripts
                ScriptList.Add(Script)
            Next

            Return ScriptList

        End Get
    End Property

    ''' <summary>
    ''' Returns a list of all scripts that are not on a Screen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NonScreenScripts() As List(Of Script)
        Get

            Dim ScriptList As New List(Of Script)

            For Each Script As Script In _Scripts
                ' Only Screen scripts are left out; ExitField and ACT scripts are both returned.
                If Not Script.TriggerEvent = ScriptManager.Events.Screen Then
                    ScriptList.Add(Script)
                End If
            Next

            Return ScriptList

        End Get
    End Property

    Public ReadOnly Property Script(ByVal Screen As WelvoVia.Designer.Layout.Screen) As Script
        Get
            For Each Item As Script In _Scripts
                If Item.Screen Is Screen Then Return Item
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Script(ByVal Field As Field) As Script
        Get
            For Each Item As Script In _Scripts
                If Item.Field Is Field Then Return Item
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Script(ByVal TriggerEvent As String) As Script
        Get
            For Each Item As Script In _Scripts
                ' Compares against the enum member name, such as "ACT" or "ExitField". A numeric
                ' string such as "1" never matches.
                If Item.TriggerEvent.ToString = TriggerEvent Then Return Item
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Script(ByVal TriggerEvent As ScriptManager.Events) As Script
        Get
            For Each Item As Script In _Scripts
                If Item.TriggerEvent = TriggerEvent Then Return Item
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetIScript(ByVal SubEntityForm As SubEntityForm) As IScript
        Get

            If Not MetadataManager.ContainsFeature(Globals.Features.Scripting) Then Return Nothing

            If Not Assembly Is Nothing Then

                Try
                    Debug.WriteLine(Assembly.Location)

                    ' Spaces and hyphens become underscores and a slash becomes Slash, so screen
                    ' "A-B/C" looks for WelvoVia.Designer.A_BSlashC_Script. That type needs a
                    ' constructor taking these four arguments.
                    Dim Type As Type = Assembly.GetType("WelvoVia.Designer." & SubEntityForm.Screen.Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script")
                    ' The type must have a four-argument constructor. A missing constructor or a
                    ' constructor that throws is logged, and Nothing is returned.
                    If Not Type Is Nothing Then Return Activator.CreateInstance(Type, ActApp, ActUI, SubEntityForm, MetadataManager)

                Catch ex As Exception
                    Log.WriteToLog(ex.ToString, Log.DiagnosticLevel.ErrorLog, False)
                End Try
            End If

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' This is only for non screen scripts
    ''' </summary>
    ''' <param name="Script">The script to get the IACTScript for.</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetIACTScript(ByVal Script As Script) As IACTScript
        Get

            If Not MetadataManager.ContainsFeature(Globals.Features.Scripting) Then Return Nothing

            If Not Assembly Is Nothing Then

                If ACTScript Is Nothing Then
                    ' Unlike screen lookups, "/" is not replaced here. "ACT Script" becomes
                    ' WelvoVia.Designer.ACT_Script.
                    Dim Type As Type = Assembly.GetType("WelvoVia.Designer." & Script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_") & "_Script")
                    If Not Type Is Nothing Then
                        Try
                            ' If construction fails, ACTScript stays Nothing and Nothing is
                            ' returned, so the next call tries again.
                            ACTScript = Activator.CreateInstance(Type, MetadataManager.ActFwk, MetadataManager.ActUI, MetadataManager)
                        Catch ex As Exception
                            Log.WriteToLog(ex.ToString, Log.DiagnosticLevel.ErrorLog, False)
                        End Try
                        ' When no matching type exists, the code falls through to Nothing without
                        ' caching anything.
                        Return ACTScript
                    End If
                Else

                    Return ACTScript

                End If


            End If

            Return Nothing

        End Get
    End Property

    Public ReadOnly Property GetIExitFieldScript(ByVal Script As Script) As IExitFieldScript
        Get

            If Not MetadataManager.ContainsFeature(Globals.Features.Scripting) Then Return Nothing

            If Not Assembly Is Nothing Then

                ' This accessor has no cache and no Try. Each call creates a new instance, and
                ' constructor exceptions reach the caller.
                Dim Type As Type = Assembly.GetType("WelvoVia.Designer." & Script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_") & "_Script")
                ' Exit-field script types need a three-argument constructor that takes the
                ' framework, the UI and the metadata manager.
                If Not Type Is Nothing Then Return Activator.CreateInstance(Type, MetadataManager.ActFwk, MetadataManager.ActUI, MetadataManager)

            End If

            Return Nothing

        End Get
    End Property

#End Region

    ''' <summary>
    ''' Comparisons use these explicit values: Screen 0, ACT 1 and ExitField 5.
    ''' </summary>
    Public Enum Events
        Screen = 0
        ExitField = 5
        ACT = 1
    End Enum

    Public Sub AddScript(ByVal Script As Script)
        _Scripts.Add(Script)
    End Sub

    Public Sub ClearScripts()
        ' This also removes the default ACT script, and it leaves the compiled assembly as it is.
        _Scripts.Clear()
    End Sub

    ''' <summary>
    ''' Returns the compiler results even when they contain errors. It returns Nothing when the
    ''' scripts folder cannot be created or when there are no named scripts.
    ''' </summary>
    Public Function CompileScripts() As System.CodeDom.Compiler.CompilerResults

        Log.WriteToLog("Begin Compile Scripts", Log.DiagnosticLevel.InfoLog)
        If Not System.IO.Directory.Exists(Globals.ScriptsFolder) Then
            Try
                System.IO.Directory.CreateDirectory(Globals.ScriptsFolder)
            Catch ex As UnauthorizedAccessException
                Log.WriteToLog("No permission to create the scripts folder", Log.DiagnosticLevel.WarningLog, False)
                Try
                    ' Any failure to show the message box is ignored, so the method still returns
                    ' Nothing quietly.
                    MsgBox("You do not have the required permission to run scripts.  You must have full access to the " & Globals.ProgramFilesFolder & " folder.  Contact your administrator.", MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton1, "Access Denied")
                Catch ex2 As Exception

                End Try
                Return Nothing
            End Try
        End If

        Log.WriteToLog("Removing previous DLLs that may exist", Log.DiagnosticLevel.InfoLog)
        ' Deleting the old files first keeps the folder from filling up. Files that cannot be
        ' deleted, such as a locked DLL, are left behind, and FindNextScriptName then moves past
        ' their names.
        DeleteDLLFiles()

        Dim fileset As String() = GetScriptsCode()
        ' Empty only when no script has a non-empty name, for example after ClearScripts.
        If fileset.Length > 0 Then

            Dim compileResults As System.CodeDom.Compiler.CompilerResults = Nothing

            Try

                Log.WriteToLog("Compiling", Log.DiagnosticLevel.InfoLog)
                ' An empty reference string adds no extra assembly beyond the standard set.
                compileResults = Scripting.ScriptingHelper.CompileScript(fileset, "", Scripting.ScriptingHelper.Languages.VB)

                If Not compileResults.Errors.HasErrors Then
                    _Assembly = compileResults.CompiledAssembly
                Else
                    Log.WriteToLog("Found " & compileResults.Errors.Count & " errors compiling.", Log.DiagnosticLevel.ErrorLog, False)
                    For Each err As System.CodeDom.Compiler.CompilerError In compileResults.Errors
                        Log.WriteToLog("Error: " & err.ToString, Log.DiagnosticLevel.ErrorLog, False)
                    Next
                End If

            Catch ex As Exception
                Log.WriteToLog("There was an error compiling WelvoVia Designer Scripts.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try

            ' Can still be Nothing here if CompileScript threw before returning.
            Return compileResults

        End If

        Return Nothing

    End Function

#Region "Serialization"

    Public Sub Serialize(ByVal xw As XmlWriter)
        xw.WriteStartElement("Scripts")
        For Each Script As Script In Scripts
            If Not (Script.TriggerEvent = ScriptManager.Events.Screen OrElse Script.TriggerEvent = ScriptManager.Events.ExitField) Then ' Screen Scripts are not serialized in the metadata
                Script.Serialize(xw)
            End If
        Next
        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The reader must be positioned on the Scripts start element, or nothing is read. It is left
    ''' on &lt;/Scripts&gt;, or just past an empty &lt;Scripts/&gt;.
    ''' </summary>
    Public Sub Deserialize(ByRef reader As XmlReader)
        If reader.NodeType = XmlNodeType.Element AndAlso reader.Name = "Scripts" Then
            If Not reader.IsEmptyElement Then
                ' Steps into the first child. The Do loop runs at least once, so a non-empty
                ' Scripts element is expected to hold at least one script.
                reader.Read()
                Do
                    Dim ps As New Script
                    ps.Deserialize(reader)
                    If ps.TriggerEvent = ScriptManager.Events.ACT Then
                        ' Keeps a single ACT script by dropping the default one that the
                        ' constructor added. If there is none, Remove gets Nothing and does
                        ' nothing.
                        _Scripts.Remove(Script(ScriptManager.Events.ACT))
                    End If
                    AddScript(ps)
                    ' Advances past the node that Script.Deserialize leaves the reader on, so the
                    ' loop can test for the closing Scripts tag.
                    reader.Read()
                Loop While Not (reader.NodeType = XmlNodeType.EndElement AndAlso reader.Name = "Scripts")
            Else
                ' Skips an empty <Scripts/> element.
                reader.Read()
            End If
        End If
    End Sub

#End Region

#Region "Compile Scripts"

    Public Sub DeleteDLLFiles()
        If System.IO.Directory.Exists(Globals.ScriptsFolder) Then
            For Each FileSource As String In System.IO.Directory.GetFiles(Globals.ScriptsFolder)
                Try
                    ' Delete failures are ignored because a loaded script DLL may still be locked.
                    IO.File.Delete(FileSource)
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes each named script's source code to ScriptsFolder\Name.vb and returns the file paths
    ''' in list order. These paths are what the compiler reads.
    ''' </summary>
    Private Function GetScriptsCode() As String()

        Dim ScriptsCode As New ArrayList

        For Each Script As Script In _Scripts
            Dim Code As String = ""
            If Not Script.Name Is Nothing Then
                Code = Script.SourceCode
                If Script.TriggerEvent = ScriptManager.Events.Screen Then
                    Code = Script.SourceCode
                ElseIf Script.TriggerEvent = ScriptManager.Events.ExitField Then
                    'exit script does not have a sourcecode field because we manage it in the layout grid.
                End If
            End If

            If Not String.IsNullOrEmpty(Script.Name) Then
                ' "/" is removed from the file name. For example, a script named "A/B" is written
                ' to AB.vb.
                Dim Writer As New StreamWriter(Globals.ScriptsFolder & "\" & Script.Name.Replace("/", "") & ".vb")
                Writer.Write(Code)
                Writer.Flush()
                Writer.Close()
                ScriptsCode.Add(Globals.ScriptsFolder & "\" & Script.Name.Replace("/", "") & ".vb")
            End If
        Next

        Return ScriptsCode.ToArray(GetType(String))

    End Function

#End Region


End Class

End Namespace
