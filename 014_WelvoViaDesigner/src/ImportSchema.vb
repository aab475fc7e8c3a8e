''' <summary>Imports the tables, fields, screens, layouts and templates of a .draravan.xml schema file.</summary>
Public Class ImportSchema
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    ''' <summary>The schema file to import.</summary>
    Public Property ImportFile As String
        Get
            Return txtFile.Text
        End Get
        Set(ByVal value As String)
            txtFile.Text = value
        End Set
    End Property
End Class
