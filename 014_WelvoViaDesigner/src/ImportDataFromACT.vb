''' <summary>Moves data kept in ACT! fields into custom tables.</summary>
Public Class ImportDataFromACT
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub
End Class
