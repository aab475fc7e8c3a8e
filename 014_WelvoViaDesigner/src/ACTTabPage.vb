Imports Act.Framework.CustomEntities

''' <summary>
''' A tab on a contact, company, group or opportunity detail view that lists the child records of
''' one relationship for the current record of that view.
''' </summary>
Public Class ACTTabPage
    Inherits TabPage

    Public Enum EntityTypes
        Contact
        Company
        Group
        Opportunity
    End Enum

    Private ReadOnly MetadataManager As MetaDataManager
    Private ReadOnly Grid As New CSEDataGrid With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        Me.MetadataManager = MetadataManager
        Controls.Add(Grid)
    End Sub

    Public Property Relationship As Relationship
    Public Property ParentEntity As EntityTypes

    ''' <summary>Sets the grid up for the relationship's child records; False when the tab has nothing to show.</summary>
    Public Shadows Function Load() As Boolean
        If Relationship Is Nothing OrElse Relationship.ChildTable Is Nothing Then Return False
        Text = Relationship.ChildTable.DisplayName
        Name = Relationship.RelationshipName
        Grid.MetadataManager = MetadataManager
        Grid.ShowType = CSEDataGrid.ShowTypes.ChildRecords
        Grid.Relationship = Relationship
        Grid.ShowAddButton = True
        Return True
    End Function

    ''' <summary>Shows the child records of the view's current record.</summary>
    Public Sub UpdateGrid()
        Dim State As Act.UI.ApplicationState = MetadataManager.ActUI.ApplicationState
        Select Case ParentEntity
            Case EntityTypes.Contact : Grid.ParentRecord = State.CurrentContact
            Case EntityTypes.Company : Grid.ParentRecord = State.CurrentCompany
            Case EntityTypes.Group : Grid.ParentRecord = State.CurrentGroup
            Case EntityTypes.Opportunity : Grid.ParentRecord = State.CurrentOpportunity
        End Select
        Grid.UpdateGrid()
    End Sub
End Class
