''' <summary>The Entity Manager's panel of the custom tables: their names and flags.</summary>
Public Class Tables

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New(MetadataManager)
        InitializeComponent()
    End Sub

    Public Property CustomTable As CustomTable

    Private Sub Tables_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lstTables.Items.Clear()
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            lstTables.Items.Add(t.DisplayName)
        Next
    End Sub
End Class
