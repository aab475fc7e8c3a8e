Imports Act.Framework.CustomEntities

''' <summary>A drop-down of the database's users that shows and sets a record's record manager.</summary>
Public Class RecordManagerControl
    Inherits ComboBox

    Private _MetadataManager As MetaDataManager
    Private Record As CustomSubEntity

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        Me.MetadataManager = MetadataManager
    End Sub

    Public Property CustomEntityList As CustomEntityList(Of CustomSubEntity)

    Public Property MetadataManager As MetaDataManager
        Get
            Return _MetadataManager
        End Get
        Set(ByVal value As MetaDataManager)
            _MetadataManager = value
            Items.Clear()
            If value Is Nothing Then Return
            For Each u As Act.Framework.Users.User In value.ActFwk.Users.Users
                Items.Add(u.DisplayName)
            Next
        End Set
    End Property

    ''' <summary>Shows the record manager of the record, which the user chosen then becomes.</summary>
    Public Sub SetPosition(ByVal Record As CustomSubEntity)
        If Record Is Nothing Then Return
        SelectedItem = Record.Fields("MANAGERUSERNAME", True)
        Me.Record = Record
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        If Record IsNot Nothing Then Record.Fields("MANAGERUSERNAME", True) = SelectedItem
        MyBase.OnSelectedIndexChanged(e)
    End Sub
End Class
