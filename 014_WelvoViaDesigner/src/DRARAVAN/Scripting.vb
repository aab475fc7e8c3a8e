' Compiles string sources into a DLL on disk and finds types inside loaded assemblies. The
' CompileScript overloads form a chain: the first supplies a default output name from
' FindNextScriptName, and the second maps the language choice to a CodeDom provider. The last
' overload sets the compiler options, references and output path, then runs the compile.
' FindInterface scans an assembly for the first type implementing a named interface and creates an
' instance of it.
Imports WelvoVia.Designer
Imports Act.Framework
Imports Act.UI
Imports System.Reflection
Imports System.CodeDom.Compiler
Imports System.CodeDom.Compiler.CodeDomProvider
Imports System.IO
Imports System.CodeDom
Imports Microsoft.VisualBasic
Imports Microsoft.CSharp

Namespace Global.DRARAVAN
Public Class Scripting
    Public Enum Languages
        VB
        CSharp
    End Enum

    Public Shared Function CompileScript(ByVal Source() As String, ByVal Reference As String, ByVal Language As Languages) As CompilerResults
        ' The default output name avoids overwriting DLLs still left in the scripts folder.
        Return CompileScript(Source, Reference, Language, FindNextScriptName)
    End Function


    Public Shared Function CompileScript(ByVal Source() As String, ByVal Reference As String, ByVal Language As Languages, ByVal OutputFile As String) As CompilerResults
        Dim cp As CodeDomProvider = Nothing
        Select Case Language
            Case Languages.VB
                cp = New VBCodeProvider()
            Case Languages.CSharp
                cp = New CSharpCodeProvider()
        End Select
        Return CompileScript(Source, Reference, cp, OutputFile)
    End Function

    Public Shared Function CompileScript(ByVal Source() As String, ByVal Reference As String, ByVal Provider As CodeDomProvider, ByVal OutputFile As String) As CompilerResults
        Dim cp As New CompilerParameters
        With cp
            .GenerateExecutable = False
            ' The assembly is written to the output path rather than kept only in memory, together
            ' with full debug information.
            .GenerateInMemory = False
            .IncludeDebugInformation = True
            .OutputAssembly = ProgramFilesFolder & "\Scripts\" & OutputFile
            ' /rootnamespace:DRARAVAN places the generated classes in DRARAVAN, which is why ScriptManager
            ' looks types up as "DRARAVAN.<name>_Script". /rootnamespace and /imports are Visual Basic
            ' compiler options.
            If TypeOf Provider Is VBCodeProvider Then
                .CompilerOptions = "/libpath:""" & ProgramFilesFolder & """ /target:library /rootnamespace:DRARAVAN /debug+ /debug:Full /imports:System,System.Windows.Forms,DRARAVAN,Microsoft.VisualBasic"
            Else
                .CompilerOptions = "/lib:""" & ProgramFilesFolder & """ /target:library /debug+ /debug:full"
            End If
            ' Nothing or an empty string adds no extra reference, as in ScriptManager's call.
            If Not Reference Is Nothing AndAlso Reference.Length > 0 Then
                .ReferencedAssemblies.Add(Reference)
            End If
            .ReferencedAssemblies.Add("System.dll")
            .ReferencedAssemblies.Add("System.Drawing.dll")
            .ReferencedAssemblies.Add("System.Windows.Forms.dll")
            .ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")
            .ReferencedAssemblies.Add("TaldaTro.DLL")
            ' The framework assemblies are referenced by the full file path of their first module,
            ' so the compiler finds them wherever they were loaded from. TaldaTro.DLL is found
            ' through the library path option set above.
            .ReferencedAssemblies.Add(GetType(Act.Framework.ActFramework).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.Shared.Collections.DataList).Assembly.GetModules()(0).FullyQualifiedName)
            .ReferencedAssemblies.Add(GetType(Act.UI.ActApplication).Assembly.GetModules()(0).FullyQualifiedName)
        End With
        Log.WriteToLog("Start Compile...", Log.DiagnosticLevel.InfoLog)
        Dim StartTime As Integer = Environment.TickCount
        Dim cr As CompilerResults = Provider.CompileAssemblyFromSource(cp, Source)
        ' TickCount is in milliseconds, so a 2500 ms compile is logged as 2.5 seconds.
        Log.WriteToLog("Finished Compile in " & CStr((Environment.TickCount - StartTime) / 1000) & " seconds.", Log.DiagnosticLevel.InfoLog)
        Return cr
    End Function

    Public Shared Function FindInterface(ByVal DLL As Assembly, ByVal InterfaceName As String) As Object
        Dim t As Type
        Dim ts() As Type = DLL.GetTypes
        For i As Integer = 0 To ts.Length - 1
            t = ts(i)
            ' Interface names are matched ignoring case. The first matching type in GetTypes order
            ' is created with its parameterless constructor.
            If Not t.GetInterface(InterfaceName, True) Is Nothing Then
                Return Activator.CreateInstance(t)
            End If
        Next
        Return Nothing
    End Function

    Public Shared Function FindNextScriptName() As String
        Dim Number As Integer = -1
        For Each fn As String In Directory.GetFiles(ScriptsFolder)
            If UCase(Path.GetExtension(fn)) = ".DLL" Then
                Dim n As String = Path.GetFileNameWithoutExtension(fn.Replace("Designer.Script", ""))
                ' The base name Designer.Script.dll leaves an empty string and counts as 0, so the
                ' name that follows it is Designer.Script1.dll.
                If n = "" Then n = 0
                If IsNumeric(n) Then
                    Number = Math.Max(Number, CInt(n))
                End If
            End If
        Next
        ' Example: with Designer.Script.dll and Designer.Script3.dll present, Number ends at 3 and
        ' Designer.Script4.dll is returned. Names that are not numeric once the prefix is removed
        ' are ignored.
        If Number = -1 Then
            Return "Designer.Script.dll"
        Else
            Return "Designer.Script" & CStr(Number + 1) & ".dll"
        End If
    End Function

End Class
End Namespace
