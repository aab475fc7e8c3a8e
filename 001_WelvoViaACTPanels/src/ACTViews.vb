''' <summary>
''' ACT!'s own views that the dashboard embeds: the contact detail view of the Contact Details
''' style. ACT!'s window offers it only when the dashboard runs inside ACT!; without it there is
''' none (Nothing) and the style shows nothing.
''' </summary>
Public Class ACTViews

    Public Shared Function GetContactDetailsView(ByVal Reload As Boolean) As Object
        If Globals.ACTUI Is Nothing Then Return Nothing
        Return Globals.ACTUI.Controls.Find("ContactDetailView", True).FirstOrDefault
    End Function

    ''' <summary>
    ''' Shows the named layout in the style's contact detail view.
    ''' </summary>
    Public Shared Sub ChangeLayout(ByVal Style As ContactDetails, ByVal LayoutName As String)
        Dim View As Object = GetContactDetailsView(False)
        If View Is Nothing OrElse String.IsNullOrEmpty(LayoutName) Then Exit Sub
        View.LayoutName = LayoutName
    End Sub

End Class
