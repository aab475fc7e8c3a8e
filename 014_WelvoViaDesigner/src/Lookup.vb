''' <summary>Looks up the records of a custom table.</summary>
Public Class Lookup
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    Public Property CustomTable As CustomTable
End Class
