' Stand-in for Microsoft Outlook driven through Microsoft.Office.Interop.Outlook: a mail item that
' is displayed is written as an unsent .eml file (To, Subject, plain-text Body) into the folder
' that the OUTLOOK_MAIL_DIR environment variable names, else %TEMP%/Outlook, and the file is named
' in a console line.
Imports System.IO
Imports System.Text

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem
    End Enum

    Public Enum OlBodyFormat
        olFormatPlain
    End Enum

    Public Class ApplicationClass
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Return New MailItem
        End Function
    End Class

    Public Class MailItem
        Public Property [To] As String
        Public Property Subject As String
        Public Property Body As String
        Public Property BodyFormat As OlBodyFormat

        ''' <summary>Opens the mail for the user to edit and send: here, an unsent .eml file.</summary>
        Public Sub Display()
            Dim folder As String = Environment.GetEnvironmentVariable("OUTLOOK_MAIL_DIR")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Path.GetTempPath(), "Outlook")
            Directory.CreateDirectory(folder)
            Dim name As String = Path.Combine(folder, DateTime.Now.ToString("yyyyMMdd-HHmmss-fff"))
            Dim n As Integer = 1
            Dim file As String = name & ".eml"
            Do While IO.File.Exists(file)
                n += 1
                file = name & "-" & n & ".eml"
            Loop
            Dim now As DateTimeOffset = DateTimeOffset.Now
            Dim mail As New StringBuilder
            mail.Append("X-Unsent: 1" & vbCrLf)
            mail.Append("To: " & [To] & vbCrLf)
            Dim title As String = If(Subject, "")
            ' Only a subject beyond ASCII needs the encoded form of mail headers.
            If title.Any(Function(c) AscW(c) > 126) Then title = "=?utf-8?B?" & Convert.ToBase64String(Encoding.UTF8.GetBytes(title)) & "?="
            mail.Append("Subject: " & title & vbCrLf)
            mail.Append("Date: " & now.ToString("ddd, dd MMM yyyy HH:mm:ss ", Globalization.CultureInfo.InvariantCulture) & now.ToString("zzz").Replace(":", "") & vbCrLf)
            mail.Append("MIME-Version: 1.0" & vbCrLf)
            mail.Append("Content-Type: text/plain; charset=utf-8" & vbCrLf)
            mail.Append("Content-Transfer-Encoding: 8bit" & vbCrLf & vbCrLf)
            mail.Append(If(Body, "").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
            IO.File.WriteAllText(file, mail.ToString(), New UTF8Encoding(False))
            Console.WriteLine("Outlook stand-in: mail written to " & file)
        End Sub
    End Class

End Namespace
