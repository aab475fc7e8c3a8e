' Stand-in for Office's setup as far as programs find Office by it: installed by the InstallUtil
' stand-in, it registers Excel.Application, Word.Application and Outlook.Application under
' HKEY_CLASSES_ROOT (which Mono keeps in /etc/mono/registry), each naming the stand-in class it
' stands for; uninstalling removes them.
'     mono InstallUtil.exe [/u] Microsoft.Office.Interop.dll
Imports System.Collections
Imports System.ComponentModel
Imports System.Configuration.Install
Imports Microsoft.Win32

Namespace Microsoft.Office.Interop

    <RunInstaller(True)>
    Public Class OfficeSetup
        Inherits Installer

        Private Shared ReadOnly Programs As Type() = {GetType(Excel.Application), GetType(Word.Application), GetType(Outlook.Application)}

        ''' <summary>The program's name under HKEY_CLASSES_ROOT: Excel.Application for Microsoft.Office.Interop.Excel.Application.</summary>
        Private Shared Function ProgID(ByVal Program As Type) As String
            Return Program.FullName.Substring("Microsoft.Office.Interop.".Length)
        End Function

        Public Overrides Sub Install(ByVal stateSaver As IDictionary)
            MyBase.Install(stateSaver)
            For Each p As Type In Programs
                Registry.ClassesRoot.CreateSubKey(ProgID(p)).SetValue("", p.FullName)
            Next
        End Sub

        Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
            MyBase.Uninstall(savedState)
            For Each p As Type In Programs
                Registry.ClassesRoot.DeleteSubKeyTree(ProgID(p), False)
            Next
        End Sub
    End Class

End Namespace
