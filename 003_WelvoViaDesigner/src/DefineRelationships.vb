''' <summary>The relationships of a custom table: its parent tables and child tables.</summary>
Public Class DefineRelationships
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    ''' <summary>Lists the relationships of the table with this name.</summary>
    Public Sub SetTable(ByVal Name As String)
        lstRelationships.Items.Clear()
        For Each r As Relationship In MetadataManager.Relationships
            If String.Equals(r.ParentTableName, Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(r.ChildTableName, Name, StringComparison.OrdinalIgnoreCase) Then
                lstRelationships.Items.Add(r.RelationshipName)
            End If
        Next
    End Sub
End Class
