Imports System.Reflection
Imports Act.UI.LayoutDesigner

''' <summary>
''' ACT!'s own views that the dashboard embeds: the contact detail view of the Contact Details
''' style, a copy of ACT!'s view made for the dashboard (ACT!'s view class is not public: it is made
''' by reflection with ACT!'s window). Without ACT!'s window there is none (Nothing) and the style
''' shows nothing.
''' </summary>
Public Class ACTViews

    Private Shared ContactDetailsView As Control
    Private Shared ContactDetailsViewOf As Act.UI.ActApplication

    ''' <summary>
    ''' The dashboard's contact detail view, made anew when Reload is set or ACT!'s window changed.
    ''' </summary>
    Public Shared Function GetContactDetailsView(ByVal Reload As Boolean) As Object
        If Globals.ACTUI Is Nothing Then Return Nothing
        If Reload OrElse ContactDetailsView Is Nothing OrElse ContactDetailsView.IsDisposed OrElse ContactDetailsViewOf IsNot Globals.ACTUI Then
            ContactDetailsView = CType(Globals.ACTUI.GetType().Assembly.CreateInstance("Act.UI.ContactDetailView", True, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Object() {Globals.ACTUI}, Nothing, Nothing), Control)
            ContactDetailsViewOf = Globals.ACTUI
        End If
        Return ContactDetailsView
    End Function

    ''' <summary>
    ''' Shows the contact layout of this name in the style's contact detail view.
    ''' </summary>
    Public Shared Sub ChangeLayout(ByVal Style As ContactDetails, ByVal LayoutName As String)
        Dim View As Object = GetContactDetailsView(False)
        If View Is Nothing Then Exit Sub
        For Each Layout As LayoutFileInfo In Globals.ACTUI.UILayoutDesignerManager.GetAvailableLayouts(LayoutType.Contact)
            If Layout.layoutName = LayoutName Then View.Layout = Layout
        Next
    End Sub

End Class
