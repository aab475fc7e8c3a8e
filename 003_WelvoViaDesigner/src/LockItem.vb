''' <summary>Locks a table or script for resale: its product SKU, company and unlock password.</summary>
Public Class LockItem

    Public Property Item As ILockableItem

    Private Sub LockItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Item IsNot Nothing AndAlso Item.LockInfo IsNot Nothing Then
            txtSKU.Text = Item.LockInfo.ProductSKU
            txtCompany.Text = Item.LockInfo.Company
        End If
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Item.LockInfo Is Nothing Then Item.LockInfo = New LockInfo
        Item.LockInfo.ProductSKU = txtSKU.Text
        Item.LockInfo.Company = txtCompany.Text
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
