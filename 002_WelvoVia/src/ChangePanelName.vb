''' <summary>
''' Asks for a new title for a panel (double-click on the panel's title).
''' </summary>
Public Class ChangePanelName

    Public Property PanelTitle() As String
        Get
            Return txtPanelTitle.Text
        End Get
        Set(ByVal Value As String)
            txtPanelTitle.Text = Value
        End Set
    End Property

End Class
