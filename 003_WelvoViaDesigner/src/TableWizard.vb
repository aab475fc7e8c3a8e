''' <summary>Creates a custom table (name, display name, the records it hangs under) or renames one.</summary>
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
        txtName.Enabled = False
        txtDisplayName.Text = CustomTable.DisplayName
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If CustomTable Is Nothing Then
            Dim parents As Act.Framework.CustomEntities.ParentEntity
            If chkContact.Checked Then parents = parents Or Act.Framework.CustomEntities.ParentEntity.Contact
            If chkCompany.Checked Then parents = parents Or Act.Framework.CustomEntities.ParentEntity.Company
            If chkGroup.Checked Then parents = parents Or Act.Framework.CustomEntities.ParentEntity.Group
            CustomTable = MetadataManager.CTM.CreateNewTable(txtName.Text, txtDisplayName.Text, parents)
            If CustomTable Is Nothing Then Return
        End If
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
