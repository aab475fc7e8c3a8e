''' <summary>
''' Locks a table or script for resale: its product SKU and version, the seller's company, name,
''' phone and web site, and the unlock password (kept encrypted). A locked item stays disabled
''' until its SKU is purchased.
''' </summary>
Public Class LockItem

    Public Property Item As ILockableItem

    Private Sub LockItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Item IsNot Nothing AndAlso Item.LockInfo IsNot Nothing Then
            txtSKU.Text = Item.LockInfo.ProductSKU
            txtCompany.Text = Item.LockInfo.Company
            txtName.Text = Item.LockInfo.Name
            txtPhone.Text = Item.LockInfo.Phone
            txtWebsite.Text = Item.LockInfo.Website
            txtVersion.Text = Item.LockInfo.ProductVersion.ToString
        End If
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Item.LockInfo Is Nothing Then Item.LockInfo = New LockInfo
        Item.LockInfo.ProductSKU = txtSKU.Text
        Item.LockInfo.Company = txtCompany.Text
        Item.LockInfo.Name = txtName.Text
        Item.LockInfo.Phone = txtPhone.Text
        Item.LockInfo.Website = txtWebsite.Text
        Dim version As Decimal
        If Decimal.TryParse(txtVersion.Text, version) Then Item.LockInfo.ProductVersion = version
        ' A password left empty keeps the one set before.
        If txtPassword.Text <> "" Then Item.LockInfo.Password = Item.LockInfo.EncryptPassword(txtPassword.Text)
        Item.IsLocked = True
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
