Imports Act.Framework.CustomEntities

''' <summary>
''' Creates a custom table (name, display name, the records it hangs under) or, for a table that
''' exists, sets whether it shows in the Lookup and View menus.
''' </summary>
Public Class TableWizard
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    Public Property CustomTable As CustomTable

    Private Sub TableWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If CustomTable Is Nothing Then Return
        txtName.Text = CustomTable.Name
        txtDisplayName.Text = CustomTable.DisplayName
        chkContact.Checked = CustomTable.AllowedLinkToContact
        chkCompany.Checked = CustomTable.AllowedLinkToCompany
        chkGroup.Checked = CustomTable.AllowedLinkToGroup
        chkOpportunity.Checked = CustomTable.AllowedLinkToOpportunity
        chkShowInLookupMenu.Checked = CustomTable.ShowInLookupMenu
        chkShowListView.Checked = CustomTable.ShowListView
        ' The name and the records a table hangs under are fixed once it exists.
        For Each c As Control In New Control() {txtName, txtDisplayName, chkContact, chkCompany, chkGroup, chkOpportunity}
            c.Enabled = False
        Next
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' OK closes the wizard unless this is None; the base handler sets OK when all went well.
        DialogResult = DialogResult.None
        If CustomTable Is Nothing Then
            Dim parents As ParentEntity
            If chkContact.Checked Then parents = parents Or ParentEntity.Contact
            If chkCompany.Checked Then parents = parents Or ParentEntity.Company
            If chkGroup.Checked Then parents = parents Or ParentEntity.Group
            If chkOpportunity.Checked Then parents = parents Or ParentEntity.Opportunity
            Dim count As Integer = MetadataManager.CTM.CustomTables.Count
            Dim t As CustomTable = MetadataManager.CTM.CreateNewTable(txtName.Text, If(txtDisplayName.Text = "", txtName.Text, txtDisplayName.Text), parents)
            ' CreateNewTable has shown why a table was not made; for a name in use it hands back
            ' the table that has it, so the wizard stays open unless the list grew.
            If t Is Nothing OrElse MetadataManager.CTM.CustomTables.Count = count Then Return
            CustomTable = t
        End If
        CustomTable.ShowInLookupMenu = chkShowInLookupMenu.Checked
        CustomTable.ShowListView = chkShowListView.Checked
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
