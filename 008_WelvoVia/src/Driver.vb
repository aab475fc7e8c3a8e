''' <summary>
''' Starts the application by turning command-line switches into a Hashtable of named settings and
''' passing it to Globals.Init. It then attaches a last-chance exception handler. Finally, it either
''' shows Form1 modally or runs a message loop with no form. Parsing happens before the handler is
''' attached.
''' </summary>
Public Class Driver
    '
    ' The main entry point for the application.
    '
    Public Shared Sub Main(ByVal args() As String)
        Dim parameters As New Hashtable
        Dim username As String = "", password As String = "", output As String = "", dbname As String = ""


        'Arguments that can be parsed
        '/print - Print at startup
        '/excel - Output to Excel
        '/d    - Startup dash
        '/u    - Username
        '/p    - Password
        '/f    - Database path
        '/o    - Output as a file

        For Each Str As String In args
            ' Exact matches are tested before the prefix switches, so "/print" is not read as a
            ' password of "rint".
            If Str = "/print" Then
                parameters.Add("PrintAtStartup", True)
            ElseIf Str = "/excel" Then
                parameters.Add("OutputToExcel", True)
            ElseIf Str.StartsWith("/d", StringComparison.Ordinal) Then
                ' The value follows the two-letter prefix with no separator, so "/dSales" stores
                ' "Sales"; a repeated switch makes Hashtable.Add throw.
                parameters.Add("StartupDash", Str.Substring(2))
            ElseIf Str.StartsWith("/o", StringComparison.Ordinal) Then
                parameters.Add("OutputFile", Str.Substring(2))
            ElseIf Str.StartsWith("/f", StringComparison.Ordinal) Then
                parameters.Add("DatabasePath", Str.Substring(2))
            ElseIf Str.StartsWith("/u", StringComparison.Ordinal) Then
                parameters.Add("Username", Str.Substring(2))
            ElseIf Str.StartsWith("/p", StringComparison.Ordinal) Then
                parameters.Add("Password", Str.Substring(2))
            End If
        Next

        System.Windows.Forms.Application.EnableVisualStyles()
        Globals.Init(parameters)
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledException

        Try
            Dim frm As New Form1
            ' This reads as (UserName = "SYSTEM") = False, so the dialog appears only for a
            ' non-SYSTEM user who gave no /o switch.
            If System.Environment.UserName = "SYSTEM" = False Then
                If parameters.ContainsKey("OutputFile") = False Then
                    frm.ShowDialog()
                Else
                    ' Runs a message loop with no form, so Form1 is never displayed.
                    Application.Run()
                End If
            Else
                Application.Run()
            End If
        Catch ex As Exception
            Logging.WriteToLog("Could not show dashform: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
        End Try

    End Sub

    Private Shared Sub UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        ' Shows the full exception text, including its stack trace, in a message box.
        MsgBox(e.ExceptionObject.ToString())
    End Sub
End Class
