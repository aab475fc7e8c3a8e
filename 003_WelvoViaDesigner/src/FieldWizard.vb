''' <summary>Adds a field to a custom table (name and type), or shows the field chosen.</summary>
Public Class FieldWizard
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        cboType.Items.AddRange({MetaDataManager.FieldDataTypes.Character, MetaDataManager.FieldDataTypes.Number, MetaDataManager.FieldDataTypes.Currency,
                                MetaDataManager.FieldDataTypes.Date, MetaDataManager.FieldDataTypes.YesNo, MetaDataManager.FieldDataTypes.Memo})
        cboType.SelectedIndex = 0
    End Sub

    Public Property CustomTable As CustomTable
    Public Property Field As Field

    Private Sub FieldWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Field Is Nothing Then Return
        txtName.Text = Field.DisplayName
        txtName.Enabled = False
        cboType.Enabled = False
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Field Is Nothing Then
            Dim fd As Act.Framework.Database.FieldDescriptor = CustomTable.AddField(txtName.Text, txtName.Text, txtName.Text, CType(CInt(cboType.SelectedItem), Act.Framework.Database.FieldDataType), True)
            If fd Is Nothing Then Return
            Field = CustomTable.AddFieldToList(fd)
        End If
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
