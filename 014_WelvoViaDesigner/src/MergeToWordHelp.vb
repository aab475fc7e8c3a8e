''' <summary>
''' Help dialog that fills RichTextBox1 with RTF text from the project resources when it loads.
''' </summary>
Public Class MergeToWordHelp
    Private Sub MergeToWordHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        RichTextBox1.Rtf = My.Resources.Creating_a_Table_of_Child__Records
    End Sub
End Class
