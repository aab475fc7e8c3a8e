' Compiles script source files into a DLL in the scripts folder, in VB or C#. Each file gets a
' reference set that covers the framework and the host assembly. Each default compile gets a new
' output file name from FindNextScriptName, so a new DLL never clashes with one already loaded or
' one left on disk. FindInterface creates an instance of the first type in an assembly that
' implements a named interface.
Imports System.CodeDom.Compiler
Imports System.IO
Imports Microsoft.CSharp
Imports Microsoft.VisualBasic
Imports System.Reflection
Imports Microsoft.VisualBasic.FileIO

Namespace Scripting
Public Class ScriptingHelper

    Public Enum Languages
        VB
        CSharp
    End Enum


    Public Overloads Shared Function CompileScript(ByVal Source As String(), ByVal Reference As String, ByVal Language As Languages) As CompilerResults
        ' Picks a new output file name on every call.
        Return CompileScript(Source, Reference, Language, FindNextScriptName)

    End Function
    Public Overloads Shared Function CompileScript(ByVal Source As String(), ByVal Reference As String, ByVal Language As Languages, ByVal OutputFile As String) As CompilerResults
        Dim CodeProvider As CodeDomProvider = Nothing
        Select Case Language
            Case Languages.VB
                CodeProvider = New VBCodeProvider
            Case Languages.CSharp
                CodeProvider = New CSharpCodeProvider
        End Select
        Return CompileScript(Source, Reference, CodeProvider, OutputFile)

    End Function

    Public Overloads Shared Function CompileScript(ByVal Source As String(), ByVal Reference As String, ByVal Provider As CodeDomProvider, ByVal OutputFile As String) As CompilerResults
        Dim CompilerParameter As New CompilerParameters
        With CompilerParameter
            .GenerateExecutable = False
            ' The assembly is written to disk in the scripts folder, and CompiledAssembly is
            ' loaded from that file.
            .GenerateInMemory = False
            .IncludeDebugInformation = True
            .OutputAssembly = Globals.ScriptsFolder & "\" & OutputFile
            If TypeOf Provider Is VBCodeProvider Then
                ' /libpath points at the host assembly's folder so that the bare file name
                ' referenced below resolves. /rootnamespace is why ScriptManager looks up types
                ' with the WelvoVia.Designer. prefix.
                .CompilerOptions = "/libpath:""" & IO.Path.GetDirectoryName(GetType(ScriptManager).Assembly.Location) & """ /target:library /rootnamespace:WelvoVia.Designer /debug+ /debug:Full /imports:System,System.Windows.Forms,Microsoft.VisualBasic,System.Diagnostics.Debugger"
            Else
                .CompilerOptions = "/lib:""" & IO.Path.GetDirectoryName(GetType(ScriptManager).Assembly.Location) & """ /target:library /debug+ /debug:full"
            End If
            ' The optional extra reference is skipped when it is Nothing or empty.
            If Not Reference Is Nothing AndAlso Reference.Length > 0 Then .ReferencedAssemblies.Add(Reference)
            'Add required references
            .ReferencedAssemblies.Add("System.dll")
            .ReferencedAssemblies.Add("System.Drawing.dll")
            .ReferencedAssemblies.Add("System.Data.dll")
            .ReferencedAssemblies.Add("System.Xml.dll")
            .ReferencedAssemblies.Add("System.Windows.Forms.dll")
            .ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")

            'Add the scripting assembly
            .ReferencedAssemblies.Add(System.IO.Path.GetFileName(GetType(ScriptManager).Assembly.Location))

            'ACT Framework
            .ReferencedAssemblies.Add(GetType(Act.Framework.ActFramework).Assembly.GetModules()(0).FullyQualifiedName)
            ' The first module's FullyQualifiedName is the full path of that assembly's file, so
            ' these resolve wherever the framework is installed.
            .ReferencedAssemblies.Add(GetType(Act.Shared.Collections.DataList).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.UI.ActApplication).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.UI.Core.CommandBarButton).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.UI.PickList.BasePickListControl).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.UI.GroupCompanyPicker.GroupCompanyPickerDialog).Assembly.GetModules()(0).FullyQualifiedName)

            .ReferencedAssemblies.Add(GetType(Act.Framework.ComponentModel.CompanyCheckBox).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.Framework.ComponentModel.Core.CustomEntityListComponent).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.Shared.ComponentModel.YesNoConverter).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.Shared.Windows.Forms.ActCheckBox).Assembly.GetModules()(0).FullyQualifiedName)
        End With

        Log.WriteToLog("Start Compile...", Log.DiagnosticLevel.InfoLog)
        Dim startMs As Integer = Environment.TickCount
        ' Source holds file paths, not code text.
        Dim Results As CompilerResults = Provider.CompileAssemblyFromFile(CompilerParameter, Source)
        ' TickCount counts milliseconds. For example, 2500 ms is logged as 2.5 seconds.
        Log.WriteToLog("Finished Compile in " & ((Environment.TickCount - startMs) / 1000) & " seconds.", Log.DiagnosticLevel.InfoLog)
        Return Results
    End Function

    ''' <summary>
    ''' Returns an instance of the first type, in GetTypes order, whose interfaces match the name
    ''' regardless of case. That type needs a parameterless constructor. Nothing is returned when no
    ''' type matches.
    ''' </summary>
    Public Shared Function FindInterface(ByVal DLL As [Assembly], ByVal InterfaceName As String) As Object
        Dim Types As Type() = DLL.GetTypes
        For Count As Integer = 0 To Types.Length - 1
            Dim Type As Type = Types(Count)

            If Not Type.GetInterface(InterfaceName, True) Is Nothing Then
                Return Activator.CreateInstance(Type)
            End If
        Next
        Return Nothing
    End Function

    Public Shared Function FindNextScriptName() As String
        Dim Highest As Integer = -1
        ' The name of a script assembly already loaded stays taken: where its file is not locked (Mono)
        ' CompileScripts deletes it, and a new file of that name would load as the old assembly.
        For Each File As String In System.IO.Directory.GetFiles(Globals.ScriptsFolder).Concat(From a In AppDomain.CurrentDomain.GetAssemblies() Where Not a.IsDynamic Select a.GetName.Name & ".dll")
            If UCase(System.IO.Path.GetExtension(File)) = ".DLL" Then
                ' Removing "Designer.Script" leaves only the number. For example,
                ' Designer.Script3.dll gives "3", while unrelated DLL names are not numeric and
                ' are ignored.
                Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(File.Replace("Designer.Script", ""))
                ' The bare Designer.Script.dll counts as number 0.
                If FileName = "" Then FileName = 0
                If IsNumeric(FileName) Then
                    Highest = Math.Max(Highest, CInt(FileName))
                End If
            End If
        Next
        ' With Designer.Script.dll and Designer.Script3.dll taken, Highest is 3 and the result is
        ' Designer.Script4.dll. If nothing is taken, the result is the bare name.
        If Highest = -1 Then
            Return "Designer.Script.dll"
        Else : Return "Designer.Script" & (Highest + 1) & ".dll"
        End If
    End Function

End Class
End Namespace
