Namespace UI

    ''' <summary>A button of a nav-bar group: its text and the view it shows in.</summary>
    Public Class ControlButton
        Public Property Text As String
        Public Property DisplayWhen As String
    End Class

    ''' <summary>The buttons that the nav-bar designer offers for a kind of control.</summary>
    Public Class Dialogs
        Public Function GetControlButtons(ByVal ControlType As String) As List(Of ControlButton)
            Return New List(Of ControlButton)
        End Function
    End Class

End Namespace
