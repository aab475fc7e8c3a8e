''' <summary>
''' A panel of the Entity Manager (Home, Tables, Screens, Calculations, Scripts): it works on the
''' metadata and tells the manager, through ActionOccured, to refresh, select a node or go to a table.
''' </summary>
Public Class BaseEntityManagerPanel
    Inherits UserControl

    Public Event ActionOccured(ByVal sender As Object, ByVal e As ActionOccuredEventArgs)

    Private ReadOnly _MetadataManager As MetaDataManager

    Public Sub New()
    End Sub

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager
    End Sub

    Public ReadOnly Property MetadataManager As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Protected Sub onActionOccured(ByVal sender As Object, ByVal e As ActionOccuredEventArgs)
        RaiseEvent ActionOccured(sender, e)
    End Sub

    Public Class ActionOccuredEventArgs
        Inherits EventArgs

        Public Enum Actions
            RefreshEntities
            SelectEntity
            GoToTable
        End Enum

        Public Sub New(ByVal Action As Actions, ByVal Args() As String)
            Me.Action = Action
            Me.Args = Args
        End Sub

        Public ReadOnly Property Action As Actions
        Public ReadOnly Property Args As String()
        Public Property CustomTable As CustomTable
    End Class
End Class
