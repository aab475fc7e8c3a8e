''' <summary>Picks one record: a contact, company, group, opportunity or parent record.</summary>
Public Class LookupForm
    Private ReadOnly MetadataManager As MetaDataManager
    Private ReadOnly ShowType As CSEDataGrid.ShowTypes
    Private ReadOnly Relationship As Relationship
    Private ReadOnly Record As Act.Framework.CustomEntities.CustomSubEntity

    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal ShowType As CSEDataGrid.ShowTypes)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        Me.ShowType = ShowType
    End Sub

    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal Relationship As Relationship, ByVal Record As Act.Framework.CustomEntities.CustomSubEntity, ByVal ShowType As CSEDataGrid.ShowTypes)
        Me.New(MetadataManager, ShowType)
        Me.Relationship = Relationship
        Me.Record = Record
    End Sub

    Public Property ParentRecord As Object
    Public Property SelectedItem As Object
End Class
