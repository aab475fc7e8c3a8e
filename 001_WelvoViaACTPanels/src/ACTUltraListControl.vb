' Provides a grid-based list display style for ACT panels and links row selection to a contact
' details panel. When a row is selected, the row's bound object is resolved to a contact and
' passed to the dashboard's "Contact Details" cell panel, so that panel follows the list.
Imports Act.Framework
Imports Act.Framework.Components
Imports Act.Framework.Contacts
Imports Act.Shared
Imports Act.WelvoVia
Imports Act.WelvoVia.Framework
Imports WelvoVia.Framework.PanelFramework
Imports Infragistics.Win.UltraWinGrid
Public Class ACTUltraListControl
	Inherits UltraList

       Public Overrides ReadOnly Property StyleType() As String
           Get
               Return "List"
           End Get
       End Property
       Public Overrides ReadOnly Property StyleName() As String
           Get
               Return "ACTList"
           End Get
       End Property
       Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
           If Globals.IsVersionAllowed Then
               ' A panel with no component qualifies; otherwise it must be an ACT panel whose
               ' component is neither contact details nor calendar.
               If Panel.Component Is Nothing OrElse _
                   Panel.Component.PanelType = "ACT Panel" AndAlso CType(Panel.Component, BaseACTComponent).ComponentType <> Globals.ComponentTypes.ContactDetails AndAlso
                   CType(Panel.Component, BaseACTComponent).ComponentType <> Globals.ComponentTypes.ACTCalendar Then
                   Return True
               End If
           End If
           Return False
       End Function

       Private Sub lstList_SelectedIndexChanged(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs) Handles grdData.AfterSelectChange
           ' Only row selections are handled; with several rows selected just the first is used,
           ' and nothing happens when the dashboard has no contact details panel.
           If e.Type.Name = "UltraGridRow" Then
               If grdData.Selected.Rows.Count > 0 Then
                   Dim contactPanel As ContactDetails = CType(ParentPanel.HostDashboard.CellPanel("Contact Details"), ContactDetails)
                   If contactPanel IsNot Nothing Then
                       contactPanel.SetContact(CType(ACTComponentController.GetSubComponent(Nothing, grdData.Selected.Rows(0).ListObject, Globals.ComponentTypes.Contact, "Contact", Nothing), Contact))
                   End If
               End If
           End If
       End Sub
End Class
