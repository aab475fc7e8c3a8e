Public Class BlankPanel

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Shared, so the name can be read without creating a panel.
    ''' </summary>
    Public Shared ReadOnly Property PanelName() As String
        Get
            Return "Blank Panel"
        End Get
    End Property

End Class
