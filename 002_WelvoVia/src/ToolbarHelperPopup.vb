''' <summary>
''' The small window that explains a panel header button while the mouse rests on it.
''' </summary>
Public Class ToolbarHelperPopup

    Public Property Image() As Image
        Get
            Return picImage.Image
        End Get
        Set(ByVal Value As Image)
            picImage.Image = Value
        End Set
    End Property

    Public Property HelpText() As String
        Get
            Return lblHelpText.Text
        End Get
        Set(ByVal Value As String)
            lblHelpText.Text = Value
        End Set
    End Property

End Class
