' Stand-in for the windows of the Office programs: what a program shows is written to a file under
' %TEMP%/<program>, the next free <Name>N<extension>, named in a console line.
Imports System.IO

Friend Module ShownFiles
    Friend Function NextShownFile(ByVal Program As String, ByVal Name As String, ByVal Extension As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Program)
        Directory.CreateDirectory(folder)
        Dim n As Integer = 1
        Do While File.Exists(Path.Combine(folder, Name & n & Extension))
            n += 1
        Loop
        Dim shown As String = Path.Combine(folder, Name & n & Extension)
        Console.WriteLine(Program & " stand-in: what it shows is written to " & shown)
        Return shown
    End Function
End Module
