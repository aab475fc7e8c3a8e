' Keeps the designer's list of Script objects, writes their source to the scripts folder, compiles
' it into one assembly, and creates script instances from that assembly by turning script or
' screen names into class names under WelvoVia.Designer. The Script lookups and the Scripts
' filters all scan the same _Scripts list. GetIACTScript also caches its instances in ACTScript
' until ResetACTScript replaces the table. CompileScripts has to produce an assembly before any
' Get* accessor can return an instance, because each of them returns Nothing while Assembly is
' Nothing. RegisterGlobalScriptEvents hooks the host's UI and framework events to handlers that
' forward each event to the ACT-triggered scripts, and UnRegisterGlobalScriptEvents removes those
' same handlers.
Imports System.IO
Imports System.Xml
Imports System.CodeDom.Compiler
Imports System.Reflection
Namespace Scripting
    Public Class ScriptManager
        Private _MetadataManager As MetaDataManager
        ''' <summary>
        ''' Holds every known script in the order it was added. AddScript replaces an earlier entry
        ''' of the same name instead of adding a second one, so a name-derived class name normally
        ''' maps to one script.
        ''' </summary>
        Private _Scripts As New List(Of Scripting.Script)
        ''' <summary>
        ''' Set only by CompileScripts after a compile with no errors. A failed or empty compile
        ''' leaves the previous assembly in place, so the Get* accessors keep serving the older
        ''' types.
        ''' </summary>
        Private _Assembly As Reflection.Assembly
        ''' <summary>
        ''' Maps a full type name such as WelvoVia.Designer.ACT_Script_Script to the IACTScript
        ''' instance built for it, so every event handler reuses one instance per class.
        ''' </summary>
        Private ACTScript As New Hashtable ' To store ACTScripts only.
        ''' <summary>
        ''' Passed as the first two constructor arguments only by GetIScript. The other accessors
        ''' and the event hooks use MetadataManager.ActFwk and MetadataManager.ActUI instead.
        ''' </summary>
        Private ActApp As Act.Framework.ActFramework
        Private ActUI As Act.UI.ActApplication
        ''' <summary>
        ''' Screen is the first member and has no initializer, so it is 0; ACT is 1 and ExitField is
        ''' 5. Script(String) compares against the member name from ToString, such as "ACT", not
        ''' against the number.
        ''' </summary>
        Public Enum Events
            Screen
            ExitField = 5
            ACT = 1
        End Enum

        ''' <summary>
        ''' Only stores the references and subscribes to nothing. Host events are hooked only when
        ''' RegisterGlobalScriptEvents is called.
        ''' </summary>
        Public Sub New(ByVal ActApp As Act.Framework.ActFramework, ByVal ActUI As Act.UI.ActApplication, ByVal MetadataManager As MetaDataManager)
            Me.ActApp = ActApp
            Me.ActUI = ActUI
            _MetadataManager = MetadataManager
        End Sub

        Private ReadOnly Property MetadataManager() As MetaDataManager
            Get
                Return _MetadataManager
            End Get
        End Property
        Public ReadOnly Property Assembly() As Reflection.Assembly
            Get
                Return _Assembly
            End Get
        End Property

        ''' <summary>
        ''' Scans a copy of the list for a script with the same Name and removes it, then appends
        ''' the new one, so the replacement moves to the end of the order. If several entries
        ''' already share that name, only the last one found is removed.
        ''' </summary>
        Public Sub AddScript(ByVal Script As Scripting.Script)
            Dim S As Scripting.Script = Nothing
            For Each s1 As Script In Scripts
                If s1.Name = Script.Name Then
                    S = s1
                End If
            Next
            If S IsNot Nothing Then DeleteScript(S)

            _Scripts.Add(Script)
        End Sub
        ''' <summary>
        ''' Relies on List.Remove, which removes the first matching entry and does nothing when the
        ''' script is not in the list.
        ''' </summary>
        Public Sub DeleteScript(ByVal Script As Scripting.Script)
            _Scripts.Remove(Script)
        End Sub
        Public Sub ClearScripts()
            _Scripts.Clear()
        End Sub
        ''' <summary>
        ''' Drops every cached ACT script instance, so the next GetIACTScript call builds fresh ones
        ''' from the current Assembly.
        ''' </summary>
        Public Sub ResetACTScript()
            ACTScript = New Hashtable
        End Sub

        ''' <summary>
        ''' Matches by reference, so only scripts whose Screen is this very object are returned. An
        ''' equal but separate Screen object gives an empty list.
        ''' </summary>
        Public ReadOnly Property Scripts(ByVal Screen As Layout.Screen) As List(Of Scripting.Script)
            Get
                Dim S As New List(Of Script)
                For Each Script As Script In _Scripts
                    If Script.Screen Is Screen Then S.Add(Script)
                Next
                Return S
            End Get
        End Property
        ''' <summary>
        ''' Returns a new list on each call. Callers can loop over it while AddScript or
        ''' DeleteScript change _Scripts, and changes made to the returned list don't reach the
        ''' manager.
        ''' </summary>
        Public ReadOnly Property Scripts() As List(Of Scripting.Script)
            Get
                Dim S As New List(Of Script)
                For Each Script As Script In _Scripts
                    S.Add(Script)
                Next
                Return S
            End Get
        End Property
        ''' <summary>
        ''' Every global event handler calls this with Events.ACT to choose which scripts to run.
        ''' Scripts come back in the order they were added.
        ''' </summary>
        Public ReadOnly Property Scripts(ByVal TriggerEvent As Events) As List(Of Scripting.Script)
            Get
                Dim S As New List(Of Script)
                For Each Script As Script In _Scripts
                    If Script.TriggerEvent = TriggerEvent Then S.Add(Script)
                Next
                Return S
            End Get
        End Property
        ''' <summary>
        ''' Keeps ACT and ExitField scripts, that is, anything whose TriggerEvent is not Screen.
        ''' </summary>
        Public ReadOnly Property NonScreenScripts() As List(Of Scripting.Script)
            Get
                Dim S As New List(Of Script)
                For Each Script As Script In _Scripts
                    If Not Script.TriggerEvent = Events.Screen Then S.Add(Script)
                Next
                Return S
            End Get
        End Property
        ''' <summary>
        ''' Returns the first script bound to this Screen object by reference, or Nothing. Any later
        ''' script for the same screen is never reached.
        ''' </summary>
        Public ReadOnly Property Script(ByVal Screen As Layout.Screen) As Scripting.Script
            Get
                For Each S As Scripting.Script In _Scripts
                    If S.Screen Is Screen Then Return S
                Next
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Script(ByVal Field As Field) As Scripting.Script
            Get
                For Each S As Scripting.Script In _Scripts
                    If S.Field Is Field Then Return S
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Matches the enum member name, so "ACT" finds the first ACT script while "1" finds
        ''' nothing.
        ''' </summary>
        Public ReadOnly Property Script(ByVal TriggerEvent As String) As Scripting.Script
            Get
                For Each S As Scripting.Script In _Scripts
                    If S.TriggerEvent.ToString = TriggerEvent Then Return S
                Next
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Script(ByVal TriggerEvent As Events) As Scripting.Script
            Get
                For Each S As Scripting.Script In _Scripts
                    If S.TriggerEvent = TriggerEvent Then Return S
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Builds a new instance on every call, with no caching. Returns Nothing when the Scripting
        ''' feature is off, nothing has been compiled, no class matches the screen name, or creation
        ''' throws, in which case the exception is only logged. The class needs a constructor taking
        ''' the framework, the UI, the SubEntityForm and the MetaDataManager, in that order.
        ''' </summary>
        Public ReadOnly Property GetIScript(ByVal SubEntityForm As SubEntityForm) As IScript
            Get
                If Not MetadataManager.ContainsFeature(Globals.Features.Scripting) Then Return Nothing
                If Assembly IsNot Nothing Then
                    Try
                        Debug.WriteLine(Assembly.Location)
                        ' The class name comes from the screen name: "Sales-Lead 2/3" becomes
                        ' "WelvoVia.Designer.Sales_Lead_2Slash3_Script". A screen with no matching
                        ' class yields Nothing.
                        Dim t As Type = Assembly.GetType("WelvoVia.Designer." & SubEntityForm.Screen.Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script")
                        If t IsNot Nothing Then
                            ' If the matched class doesn't implement IScript the cast throws
                            ' InvalidCastException. The Catch below logs it and the property
                            ' returns Nothing.
                            Return CType(Activator.CreateInstance(t, New Object() {ActApp, ActUI, SubEntityForm, MetadataManager}), IScript)
                        End If
                    Catch ex As Exception
                        Log.WriteToLog(ex.ToString, Log.DiagnosticLevel.ErrorLog, False)
                    End Try
                End If
                Return Nothing

            End Get
        End Property
        ''' <summary>
        ''' Unlike GetIScript and GetIExitFieldScript, this doesn't check the Scripting feature. It
        ''' returns one shared instance per class name. A lookup that finds no type, or that fails
        ''' to construct one, caches nothing, so the next call tries again.
        ''' </summary>
        Public ReadOnly Property GetIACTScript(ByVal Script As Scripting.Script) As IACTScript
            Get
                If Assembly IsNot Nothing Then

                    ' Unlike GetIScript, "/" is not replaced here. "ACT Script" maps to
                    ' "WelvoVia.Designer.ACT_Script_Script".
                    Dim F As String = "WelvoVia.Designer." & Script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_") & "_Script"
                    ' Return the ACTScript if it is already in the Hashtable (instantiated previously).
                    If ACTScript.ContainsKey(F) Then
                        ' The name-derived key is checked before Assembly.GetType. After a
                        ' recompile this therefore returns the instance built from the earlier
                        ' assembly until ResetACTScript is called.
                        Return CType(ACTScript(F), IACTScript)
                    End If

                    ' Else Create an ACT Script
                    Dim t As Type = Assembly.GetType(F)
                    If t IsNot Nothing Then
                        Dim ACTS As IACTScript = Nothing
                        Try
                            ' First tries a constructor that also takes the Script itself.
                            ' Activator.CreateInstance throws MissingMethodException when no
                            ' constructor matches these four arguments, which sends control to the
                            ' three-argument fallback below.
                            ACTS = CType(Activator.CreateInstance(t, New Object() {Me.MetadataManager.ActFwk, Me.MetadataManager.ActUI, Me.MetadataManager, Script}), IACTScript)
                            ACTScript.Add(F, ACTS)
                        Catch ex As MissingMethodException
                            Try
                                ' Fallback for classes whose constructor takes only the framework,
                                ' the UI and the MetaDataManager. If this also fails, the error is
                                ' logged and ACTS stays Nothing.
                                ACTS = CType(Activator.CreateInstance(t, New Object() {Me.MetadataManager.ActFwk, Me.MetadataManager.ActUI, Me.MetadataManager}), IACTScript)
                                ACTScript.Add(F, ACTS)
                            Catch ex1 As Exception
                                Log.WriteToLog(ex1.ToString, Log.DiagnosticLevel.ErrorLog, False)
                            End Try
                        Catch ex As Exception
                            ' Any other failure is logged here and Nothing is returned without
                            ' caching. That includes an exception thrown inside the script's
                            ' constructor, which Activator wraps in TargetInvocationException, and
                            ' a failed cast.
                            Log.WriteToLog(ex.ToString, Log.DiagnosticLevel.ErrorLog, False)
                        End Try

                        Return ACTS
                    End If
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Creates a new instance per call without the Try used elsewhere. A missing three-argument
        ''' constructor or a failed cast to IExitFieldScript therefore throws to the caller. As in
        ''' GetIACTScript, "/" in the name is kept.
        ''' </summary>
        Public ReadOnly Property GetIExitFieldScript(ByVal Script As Scripting.Script) As IExitFieldScript
            Get
                If Not MetadataManager.ContainsFeature(Globals.Features.Scripting) Then Return Nothing
                If Assembly IsNot Nothing Then
                    Dim t As Type = Assembly.GetType("WelvoVia.Designer." & Script.Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_") & "_Script")
                    If t IsNot Nothing Then
                        Return CType(Activator.CreateInstance(t, New Object() {Me.MetadataManager.ActFwk, Me.MetadataManager.ActUI, Me.MetadataManager}), IExitFieldScript)
                    End If
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Compiles every enabled, named script into a single assembly. Returns Nothing when the
        ''' scripts folder can't be created or there is nothing to compile. Otherwise it returns the
        ''' CompilerResults even when they hold errors, so the caller can inspect them.
        ''' </summary>
        Public Function CompileScripts() As System.CodeDom.Compiler.CompilerResults
            Log.WriteToLog("Begin Compile Scripts", Log.DiagnosticLevel.InfoLog)
            If Not Directory.Exists(Globals.ScriptsFolder) Then
                Try
                    Directory.CreateDirectory(Globals.ScriptsFolder)
                Catch ex As UnauthorizedAccessException
                    Log.WriteToLog("No permission to create the scripts folder", Log.DiagnosticLevel.WarningLog, False)
                    ' A failure to show the message box is swallowed, so the method still returns
                    ' Nothing.
                    Try
                        MsgBox("You do not have the required permission to run scripts.  You must have full access to the " & Globals.ProgramFilesFolder & " folder.  Contact your administrator.", MsgBoxStyle.Exclamation, "Access Denied")
                    Catch e As Exception
                    End Try
                    Return Nothing
                End Try
            End If
            Log.WriteToLog("Removing previous DLLs that may exist", Log.DiagnosticLevel.InfoLog)
            ' Deletes every file in the scripts folder, not only DLLs, before GetScriptsCode
            ' writes fresh .vb files there.
            DeleteDLLFiles()
            Dim FilesToCompile As String() = GetScriptsCode()
            ' An empty array means no enabled script has a name. In that case nothing is compiled,
            ' Assembly keeps its old value and Nothing is returned.
            If FilesToCompile.Length > 0 Then
                Dim cr As CompilerResults = Nothing
                Try
                    Log.WriteToLog("Compiling", Log.DiagnosticLevel.InfoLog)
                    ' All written files go into one VB compile, so a single script with errors
                    ' stops Assembly from being updated for all of them.
                    cr = ScriptingHelper.CompileScript(FilesToCompile, "", ScriptingHelper.Languages.VB)
                    If Not cr.Errors.HasErrors Then
                        _Assembly = cr.CompiledAssembly
                    Else
                        Log.WriteToLog("Found " & cr.Errors.Count & " errors compiling.", Log.DiagnosticLevel.ErrorLog, False)
                        For Each ce As CompilerError In cr.Errors
                            Log.WriteToLog("Error: " & ce.ToString, Log.DiagnosticLevel.ErrorLog, False)
                        Next
                    End If
                Catch ex As Exception
                    ' If CompileScript itself throws, cr stays Nothing and Nothing is returned
                    ' after the error is logged.
                    Log.WriteToLog("There was an error compiling WelvoVia Designer Scripts.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
                Return cr
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes a Scripts element that skips Screen and ExitField scripts, so those never appear
        ''' in it. A Nothing or empty ScriptsToSave means every remaining script is written.
        ''' Otherwise a script is written only when its exact Name is in the list; for example,
        ''' {"ACT Script"} writes just that one.
        ''' </summary>
        Public Sub Serialize(ByVal xw As XmlWriter, ByVal ScriptsToSave As ArrayList)
            xw.WriteStartElement("Scripts")
            For Each s As Script In Scripts
                If (s.TriggerEvent <> Events.Screen AndAlso s.TriggerEvent <> Events.ExitField) Then
                    If ScriptsToSave Is Nothing OrElse ScriptsToSave.Count = 0 OrElse ScriptsToSave.Contains(s.Name) Then
                        s.Serialize(xw)
                    End If
                End If
            Next
            xw.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Expects the reader to be on the Scripts start element and reads nothing from any other
        ''' position. Each child is handed to Script.Deserialize and then a single Read moves on, so
        ''' Script.Deserialize must leave the reader on that child's last node. A non-empty element
        ''' leaves the reader on the Scripts end tag, while an empty element moves it past.
        ''' </summary>
        Public Sub Deserialize(ByRef reader As XmlReader)
            If (reader.NodeType = XmlNodeType.Element AndAlso (reader.Name = "Scripts")) Then
                If (Not reader.IsEmptyElement) Then
                    reader.Read()
                    Do
                        Dim S As New Script(MetadataManager)
                        S.Deserialize(reader)
                        ' Goes through AddScript, so a later child with the same name replaces an
                        ' earlier one. A loaded script also replaces any same-named script the
                        ' manager already held.
                        AddScript(S)
                        reader.Read()
                    Loop While Not (reader.NodeType = XmlNodeType.EndElement AndAlso (reader.Name = "Scripts"))
                Else
                    reader.Read()
                End If
            End If
            ' Also counts scripts held before this call, so the default is added only when the
            ' manager ends up with none at all.
            If _Scripts.Count = 0 Then
                Dim NewScript As New Script(Me.MetadataManager)
                NewScript.Name = "ACT Script"
                ' The ACT trigger makes this default one of the scripts the global event handlers
                ' run and one that Serialize writes.
                NewScript.TriggerEvent = ScriptManager.Events.ACT
                AddScript(NewScript)
            End If
        End Sub

        ''' <summary>
        ''' Deletes every file in the scripts folder, whatever its extension. A file that can't be
        ''' deleted, such as one still in use, is skipped silently and the loop goes on. Does
        ''' nothing if the folder doesn't exist.
        ''' </summary>
        Public Sub DeleteDLLFiles()
            ' Delete dll files
            If Directory.Exists(Globals.ScriptsFolder) Then
                For Each fn As String In Directory.GetFiles(Globals.ScriptsFolder)
                    Try
                        File.Delete(fn)
                    Catch ex As Exception
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes each enabled script's source to ScriptsFolder\&lt;Name without "/"&gt;.vb and
        ''' returns the paths in list order, skipping scripts with a Nothing or empty Name. For
        ''' example, "Sales-Lead 2/3" is written to "Sales-Lead 23.vb". Two names that differ only
        ''' by "/" share one file, so the later script's code overwrites the earlier one's.
        ''' </summary>
        Private Function GetScriptsCode() As String()
            Dim ScriptFiles As New ArrayList
            For Each script As Script In _Scripts
                If Not script.IsDisabled Then
                    Dim ScriptCode As String = ""
                    If Not script.Name Is Nothing Then
                        ScriptCode = script.SourceCode
                        If (script.TriggerEvent = Events.Screen) Then
                            ScriptCode = script.SourceCode
                        End If
                    End If
                    If Not String.IsNullOrEmpty(script.Name) Then
                        ' Constructing a StreamWriter on a path creates the file or overwrites an
                        ' existing one. An I/O failure here propagates out of CompileScripts,
                        ' because this call is not inside its Try.
                        Dim w As New StreamWriter(Globals.ScriptsFolder & "\" & script.Name.Replace("/", "") & ".vb")
                        w.Write(ScriptCode)
                        w.Flush()
                        w.Close()
                        ScriptFiles.Add(Globals.ScriptsFolder & "\" & script.Name.Replace("/", "") & ".vb")
                    End If
                End If
            Next
            ' Returns an empty array when nothing was written, which CompileScripts treats as
            ' nothing to compile.
            Return CType(ScriptFiles.ToArray(GetType(String)), String())
        End Function

        ''' <summary>
        ''' Subscribes to events on MetadataManager.ActUI and MetadataManager.ActFwk, not on the
        ''' ActApp and ActUI fields. Each call adds another subscription, so calling this twice runs
        ''' every handler twice per event until UnRegisterGlobalScriptEvents has also been called
        ''' twice.
        ''' </summary>
        Public Sub RegisterGlobalScriptEvents()
            ' ACT! Events
            AddHandler MetadataManager.ActUI.AfterLogon, AddressOf ACTApp_Logon
            AddHandler MetadataManager.ActUI.BeforeLogoff, AddressOf ACTApp_BeforeLogOff
            AddHandler MetadataManager.ActUI.ViewLoaded, AddressOf ViewLoaded
            AddHandler MetadataManager.ActUI.CurrentContactChanging, AddressOf ACTUI_CurrentContactChanging
            AddHandler MetadataManager.ActUI.CurrentContactChanged, AddressOf ACTUI_CurrentContactChanged
            AddHandler MetadataManager.ActUI.CurrentCompanyChanging, AddressOf ACTUI_CurrentCompanyChanging
            AddHandler MetadataManager.ActUI.CurrentCompanyChanged, AddressOf ACTUI_CurrentCompanyChanged
            AddHandler MetadataManager.ActUI.CurrentGroupChanging, AddressOf ACTUI_CurrentGroupChanging
            AddHandler MetadataManager.ActUI.CurrentGroupChanged, AddressOf ACTUI_CurrentGroupChanged
            AddHandler MetadataManager.ActUI.CurrentOpportunityChanging, AddressOf ACTUI_CurrentOpportunityChanging
            AddHandler MetadataManager.ActUI.CurrentOpportunityChanged, AddressOf ACTUI_CurrentOpportunityChanged

            AddHandler MetadataManager.ActFwk.Histories.CreateHistoryComplete, AddressOf ACTApp_HistoryCreated
            AddHandler MetadataManager.ActFwk.Histories.HistoryDeleted, AddressOf ACTApp_HistoryDeleted
            AddHandler MetadataManager.ActFwk.Opportunities.AddOpportunity, AddressOf ACTApp_OpportunityCreated
            AddHandler MetadataManager.ActFwk.Opportunities.OpportunityDeleted, AddressOf ACTApp_OpportunityDeleted
            AddHandler MetadataManager.ActFwk.Activities.CreateActivityComplete, AddressOf ACTApp_ActivityCreated
            AddHandler MetadataManager.ActFwk.Activities.ActivityCleared, AddressOf ACTApp_ActivityCleared
        End Sub
        ''' <summary>
        ''' RemoveHandler with the same AddressOf targets matches the delegates added by
        ''' RegisterGlobalScriptEvents, because delegates to the same method on the same instance
        ''' compare equal. Removing one that was never added does nothing.
        ''' </summary>
        Public Sub UnRegisterGlobalScriptEvents()

            ' ACT! Events
            RemoveHandler MetadataManager.ActUI.AfterLogon, AddressOf ACTApp_Logon
            RemoveHandler MetadataManager.ActUI.BeforeLogoff, AddressOf ACTApp_BeforeLogOff
            RemoveHandler MetadataManager.ActUI.ViewLoaded, AddressOf ViewLoaded
            RemoveHandler MetadataManager.ActUI.CurrentContactChanging, AddressOf ACTUI_CurrentContactChanging
            RemoveHandler MetadataManager.ActUI.CurrentContactChanged, AddressOf ACTUI_CurrentContactChanged
            RemoveHandler MetadataManager.ActUI.CurrentCompanyChanging, AddressOf ACTUI_CurrentCompanyChanging
            RemoveHandler MetadataManager.ActUI.CurrentCompanyChanged, AddressOf ACTUI_CurrentCompanyChanged
            RemoveHandler MetadataManager.ActUI.CurrentGroupChanging, AddressOf ACTUI_CurrentGroupChanging
            RemoveHandler MetadataManager.ActUI.CurrentGroupChanged, AddressOf ACTUI_CurrentGroupChanged
            RemoveHandler MetadataManager.ActUI.CurrentOpportunityChanging, AddressOf ACTUI_CurrentOpportunityChanging
            RemoveHandler MetadataManager.ActUI.CurrentOpportunityChanged, AddressOf ACTUI_CurrentOpportunityChanged
            RemoveHandler MetadataManager.ActFwk.Histories.CreateHistoryComplete, AddressOf ACTApp_HistoryCreated
            RemoveHandler MetadataManager.ActFwk.Histories.HistoryDeleted, AddressOf ACTApp_HistoryDeleted
            RemoveHandler MetadataManager.ActFwk.Opportunities.AddOpportunity, AddressOf ACTApp_OpportunityCreated
            RemoveHandler MetadataManager.ActFwk.Opportunities.OpportunityDeleted, AddressOf ACTApp_OpportunityDeleted
            RemoveHandler MetadataManager.ActFwk.Activities.CreateActivityComplete, AddressOf ACTApp_ActivityCreated
            RemoveHandler MetadataManager.ActFwk.Activities.ActivityCleared, AddressOf ACTApp_ActivityCleared

        End Sub

#Region " Global Script Events "
        ''' <summary>
        ''' Runs ACT_AfterLogon on each ACT script's cached instance, taken from
        ''' MetadataManager.ScriptManager.GetIACTScript. A script whose class isn't found is
        ''' skipped, and an exception from one script is logged while the rest still run.
        ''' </summary>
        Public Sub ACTApp_Logon(ByVal sender As Object, ByVal e As EventArgs)
            Log.WriteToLog("Running the ACT! logon script.", Log.DiagnosticLevel.InfoLog)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing Then
                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_AfterLogon(New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Follows the same pattern as ACTApp_Logon but calls ACT_BeforeLogOff and writes no log
        ''' line first.
        ''' </summary>
        Public Sub ACTApp_BeforeLogOff(ByVal sender As Object, ByVal e As EventArgs)

            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_BeforeLogOff(New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next

        End Sub
        ''' <summary>
        ''' The view carried in e is not passed on. Scripts receive an empty ScriptRunEventArgs
        ''' tagged EventTypes.ViewLoaded.
        ''' </summary>
        Private Sub ViewLoaded(ByVal sender As Object, ByVal e As Act.UI.ViewEventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.ViewLoaded, New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Changing events have no interface method of their own and go through
        ''' ACT_OtherEventOccured with an event type. Changed events call dedicated methods such as
        ''' ACT_CurrentContactChanged.
        ''' </summary>
        Private Sub ACTUI_CurrentContactChanging(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.ContactChanging, New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        Private Sub ACTUI_CurrentContactChanged(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_CurrentContactChanged(New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Passes no company record, only EventTypes.CompanyChanging with empty args.
        ''' </summary>
        Private Sub ACTUI_CurrentCompanyChanging(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.CompanyChanging, New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        Private Sub ACTUI_CurrentCompanyChanged(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_CurrentCompanyChanged(New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' The group that is about to become current is not forwarded; scripts get only the event
        ''' type.
        ''' </summary>
        Private Sub ACTUI_CurrentGroupChanging(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then
                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.GroupChanging, New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        Private Sub ACTUI_CurrentGroupChanged(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_CurrentGroupChanged(New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Runs before the current opportunity changes. This handler passes no record, so scripts
        ''' get only EventTypes.OpportunityChanging.
        ''' </summary>
        Private Sub ACTUI_CurrentOpportunityChanging(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.OpportunityChanging, New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        Private Sub ACTUI_CurrentOpportunityChanged(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_CurrentOpportunityChanged(New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Takes no sender, to match the framework's CreateHistoryComplete signature. The created
        ''' History reaches each script inside ScriptRunEventArgs.
        ''' </summary>
        Private Sub ACTApp_HistoryCreated(ByVal History As Act.Framework.Histories.History)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.HistoryCreated, New ScriptRunEventArgs(History))
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Nothing identifying the deleted history is forwarded, because the event args are
        ''' dropped.
        ''' </summary>
        Private Sub ACTApp_HistoryDeleted(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.HistoryDeleted, New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub

        Private Sub ACTApp_OpportunityCreated(ByVal OpportunityName As String, ByVal OpportunityID As System.Guid)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        ' Fetches the opportunity by ID and takes index 0, once for each script
                        ' that has an instance. The fetch sits outside the Try, so if it throws,
                        ' the exception leaves this handler and the remaining scripts are not run.
                        Dim Opportunity As Act.Framework.Opportunities.Opportunity = MetadataManager.ActFwk.Opportunities.GetOpportunities(New Guid() {OpportunityID}, Nothing)(0)
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.OpportunityCreated, New ScriptRunEventArgs(Opportunity))
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Like HistoryDeleted, forwards only the event type with empty args.
        ''' </summary>
        Private Sub ACTApp_OpportunityDeleted(ByVal sender As Object, ByVal e As EventArgs)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.OpportunityDeleted, New ScriptRunEventArgs)
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Passes the IActivity from the framework event on to scripts through ScriptRunEventArgs.
        ''' </summary>
        Private Sub ACTApp_ActivityCreated(ByVal Activity As Act.Framework.Activities.IActivity)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.ActivityCreated, New ScriptRunEventArgs(Activity))
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Cleared activities arrive through ACT_OtherEventOccured with EventTypes.ActivityCleared
        ''' and the same IActivity the framework raised.
        ''' </summary>
        Private Sub ACTApp_ActivityCleared(ByVal Activity As Act.Framework.Activities.IActivity)
            For Each Script As Scripting.Script In Scripts(Events.ACT)
                If Not Script Is Nothing AndAlso Script.TriggerEvent <> Events.Screen Then

                    Dim ACTS As IACTScript = MetadataManager.ScriptManager.GetIACTScript(Script)
                    If ACTS IsNot Nothing Then
                        Try
                            ACTS.ACT_OtherEventOccured(IACTScript.EventTypes.ActivityCleared, New ScriptRunEventArgs(Activity))
                        Catch ex As Exception
                            Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                        End Try
                    End If
                End If
            Next
        End Sub
#End Region

    End Class
End Namespace
