Imports System.IO

''' <summary>
''' Keeps the Designer's activation and trial files out of a test's way: the ones there are moved
''' aside while it runs and put back after, and any the test left are removed.
''' </summary>
Public Class ActivationFiles
    Implements IDisposable

    Public Const Product As String = "WelvoVia Designer"
    Public Const ActivationName As String = "TLDNAReg"
    Public Const TrialName As String = "tldna.dat"

    Private ReadOnly Moved As New Dictionary(Of String, String)

    ''' <summary>The activation files ActivationHelper reads (TLDNAReg.dat, TLDNAReg1.dat ... TLDNAReg5.dat).</summary>
    Public Shared ReadOnly Property ActivationFiles As String()
        Get
            Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WelvoVia Results", Product)
            Return {"", "1", "2", "3", "4", "5"}.Select(Function(alt) Path.Combine(folder, ActivationName & alt & ".dat")).ToArray
        End Get
    End Property

    Public Shared ReadOnly Property TrialFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WelvoVia Results", Product, TrialName)
        End Get
    End Property

    Public Sub New()
        For Each f As String In ActivationFiles.Concat({TrialFile})
            If File.Exists(f) Then
                Dim aside As String = f & ".test-aside"
                File.Move(f, aside)
                Moved(f) = aside
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As String In ActivationFiles.Concat({TrialFile})
            If File.Exists(f) Then File.Delete(f)
        Next
        For Each pair In Moved
            File.Move(pair.Value, pair.Key)
        Next
    End Sub
End Class
