''' <summary>
''' A small window that tells the user a query is running. It is shown on its own thread, so it
''' is not tied to the form that opens it; that form places it.
''' </summary>
Public Class Updating

    Public Sub New(ByVal ParentForm As Form)

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Property DisplayText() As String
        Get
            Return lblDisplayText.Text
        End Get
        Set(ByVal value As String)
            If value <> "" Then lblDisplayText.Text = value
        End Set
    End Property

End Class
