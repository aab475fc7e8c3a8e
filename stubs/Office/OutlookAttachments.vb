' Stand-in for Outlook's Application class and a mail item's attachments: the attached files'
' names are kept with the mail item (the .eml written on Display holds only the text).
Namespace Microsoft.Office.Interop.Outlook

    Public Class Application
        Inherits ApplicationClass
    End Class

    Public Class Attachments
        Inherits List(Of String)

        Public Overloads Function Add(ByVal Source As Object) As Object
            MyBase.Add(CStr(Source))
            Return Source
        End Function
    End Class

    Partial Public Class MailItem
        Public ReadOnly Property Attachments As New Attachments
    End Class

End Namespace
