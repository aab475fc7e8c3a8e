' Builds the ACT! stand-in's demo database in a folder: Demo.pad names Demo.sqlite, which Demo.sql
' fills; the reporting maintenance procedures then build the reporting views from its metadata.
Imports System.IO
Imports Act.Data

Public Module MakeDemo

    Public Sub Main(ByVal args() As String)
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: mono MakeDemo.exe <folder>")
            Environment.Exit(2)
        End If
        Console.WriteLine(Build(args(0)))
    End Sub

    ''' <summary>Writes a new demo database into Folder and returns the path of its .pad file.</summary>
    Public Function Build(ByVal Folder As String) As String
        Directory.CreateDirectory(Folder)
        Dim pad As String = Path.GetFullPath(Path.Combine(Folder, "Demo.pad"))
        Dim file As String = Path.Combine(Path.GetDirectoryName(pad), "Demo.sqlite")
        System.IO.File.WriteAllBytes(file, New Byte() {})
        System.IO.File.WriteAllText(pad, "Name=Demo" & vbLf & "File=Demo.sqlite" & vbLf)

        Dim conn As String = SqlFile.ConnectionStringFor(file)
        Using script As New StreamReader(GetType(MakeDemo).Assembly.GetManifestResourceStream("Demo.sql"))
            SqlFile.Execute(conn, script.ReadToEnd)
        End Using
        ReportingViews.RunProcedure(conn, "EXEC PRC_REPORT_MAKE_OLEDBVIEWS_METADATA")
        ReportingViews.RunProcedure(conn, "EXEC PRC_REPORT_MAKE_OLEDBVIEWS")
        Return pad
    End Function

End Module
