''' <summary>
''' Tracks whether settings changed: subclasses set the flag through SetHasChanged, while any caller
''' can read HasChanged.
''' </summary>
Public Class BaseDisplayStyleProperties
    Inherits System.Windows.Forms.UserControl

    Private _HasChanged As Boolean

    Public ReadOnly Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
    End Property

    Protected Sub SetHasChanged(ByVal Value As Boolean)
        _HasChanged = Value
    End Sub

End Class
