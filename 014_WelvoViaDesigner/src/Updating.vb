''' <summary>A small window that says what is being done while the user waits.</summary>
Public Class Updating

    Public Property DisplayText As String
        Get
            Return lblDisplayText.Text
        End Get
        Set(ByVal value As String)
            lblDisplayText.Text = value
        End Set
    End Property

End Class
