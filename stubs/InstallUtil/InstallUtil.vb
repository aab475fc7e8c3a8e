' Stand-in for the Windows installutil host. Mono's installutil never sets an installer's Context
' (so Context.Parameters("assemblypath") is missing) and runs Install also for /u. This one runs
' the [RunInstaller(True)] classes of an assembly as installutil does: Install and Commit, or
' Uninstall with /u, with "assemblypath" set to the assembly's full path.
'   mono InstallUtil.exe [/u] <assembly>
Imports System.Collections
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Reflection

Module InstallUtil

    Sub Main(ByVal args() As String)
        Dim uninstall As Boolean = args.Length > 1 AndAlso (args(0) = "/u" OrElse args(0) = "/uninstall")
        Dim path As String = IO.Path.GetFullPath(args(args.Length - 1))
        For Each t As Type In Assembly.LoadFrom(path).GetTypes()
            Dim run As RunInstallerAttribute = Attribute.GetCustomAttribute(t, GetType(RunInstallerAttribute))
            If Not t.IsSubclassOf(GetType(Installer)) OrElse run Is Nothing OrElse Not run.RunInstaller Then Continue For
            Dim inst As Installer = Activator.CreateInstance(t)
            inst.Context = New InstallContext()
            inst.Context.Parameters("assemblypath") = path
            Dim state As New Hashtable
            If uninstall Then
                inst.Uninstall(state)
            Else
                inst.Install(state)
                inst.Commit(state)
            End If
            Console.WriteLine(IIf(uninstall, "Uninstalled ", "Installed ") & t.FullName)
        Next
    End Sub

End Module
