''' <summary>Asks which merge field holds the e-mail address, and the subject, for a merge to e-mail.</summary>
Public Class WordEmailPopup

    Public Sub New(ByVal Document As Microsoft.Office.Interop.Word.Document)
        InitializeComponent()
        For Each f As Microsoft.Office.Interop.Word.MailMergeField In Document.MailMerge.Fields
            cboEmailField.Items.Add(f.Code.Text.Trim.Replace("MERGEFIELD ", ""))
        Next
    End Sub

    Public ReadOnly Property EmailField As String
        Get
            Return cboEmailField.Text
        End Get
    End Property

    Public ReadOnly Property Subject As String
        Get
            Return txtSubject.Text
        End Get
    End Property
End Class
