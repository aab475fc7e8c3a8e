''' <summary>An error for the user: the message, with the details below it.</summary>
Public Class ErrorWindow

    Public Sub New(ByVal Message As String, ByVal Details As String, ByVal Ex As Exception)
        InitializeComponent()
        lblMessage.Text = Message
        txtDetails.Text = Details
    End Sub

End Class
