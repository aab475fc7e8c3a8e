' Lets the user pick one group from a list, with a "-None-" entry first whose ID is an empty
' string. On load, the list is filled from the application's groups, and the entry whose ID equals
' the ID passed to the constructor is preselected. OK copies the chosen entry's name and ID into
' the public fields for the caller to read. The nested Group class pairs a name with an ID and
' supplies the list text.
Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities
Imports Act.UI

Public Class SelectGroup
    Inherits BaseComponentProperties

    Public GroupName As String
    Public GroupID As String

    Sub New(ByVal GroupID As String)

        InitializeComponent()
        Me.GroupID = GroupID
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub SelectGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lstGroups.Items.Add(New Group("-None-", ""))

        ' GetGroups(Nothing) is called again for the count and for each item.
        For i As Integer = 0 To ACTApp.Groups.GetGroups(Nothing).Count - 1
            Dim Current As Act.Framework.Groups.Group = ACTApp.Groups.GetGroups(Nothing)(i)
            lstGroups.Items.Add(New Group(Current.Name, Current.ID.ToString))
        Next

        Dim SelectedGroup As Group = Nothing

        ' If IDs repeat, the last match wins. If nothing matches, the selection is cleared. An
        ' empty GroupID selects "-None-".
        For Each Current As Group In lstGroups.Items
            If Current.GroupID = GroupID Then SelectedGroup = Current
        Next

        lstGroups.SelectedItem = SelectedGroup
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With no selection, both fields keep their earlier values, and GroupName stays Nothing if
        ' it was never set.
        If lstGroups.SelectedItems.Count = 1 Then
            Me.GroupName = CType(lstGroups.SelectedItem, Group).GroupName
            Me.GroupID = CType(lstGroups.SelectedItem, Group).GroupID
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub

    Private Class Group
        Public GroupName As String
        Public GroupID As String
        Sub New(ByVal Name As String, ByVal ID As String)
            GroupName = Name
            GroupID = ID
        End Sub
        ''' <summary>
        ''' Supplies the text the list box shows for each entry.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return GroupName
        End Function
    End Class
End Class
