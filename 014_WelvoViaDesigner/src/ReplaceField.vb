''' <summary>Replaces the value of one field in the records chosen.</summary>
Public Class ReplaceField
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    Public Property CustomTable As CustomTable
    Public Property Entities As Object
End Class
