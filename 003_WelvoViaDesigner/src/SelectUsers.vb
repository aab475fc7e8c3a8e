' Runs a dialog that moves users between an all-users list and a selected list, capped at
' NumberOfLicenses. Load fills the left list from the framework's users, tagging each item with
' its User, then moves any users already in SelectedUsers across by display name. Every move goes
' through AddUser or RemoveUser, which find items by display text and refresh the count label.
' SelectedUsers must be set before the form loads. Load reads MetadataManager, which only the
' second constructor sets.
Imports Act.Framework.Users
Public Class SelectUsers

    Public Property SelectedUsers As List(Of User)

    ''' <summary>
    ''' Until this is set above zero, AddUser moves nothing, because the selected count is never
    ''' below zero.
    ''' </summary>
    Public Property NumberOfLicenses As Integer = 0

    Private MetadataManager As MetaDataManager
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        ' This call is required by the Windows Form Designer.
        MyBase.New()
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    Private Sub UpdateNumLicensesText()
        lblNumLicenses.Text = String.Format("You have a total of {0} licenses.  You have selected {1} users.", _
                                    NumberOfLicenses, _
                                    lstSelectedUsers.Items.Count)
    End Sub

    Private Sub SelectUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set up the views, then stuff them in each.
        lstAllUsers.View = View.Details
        lstAllUsers.Columns.Add("Name", 150)
        lstSelectedUsers.View = View.Details
        lstSelectedUsers.Columns.Add("Name", 150)

        'All users goes into all users
        Dim Entry As ListViewItem
        For Each u As User In MetadataManager.ActFwk.Users.Users
            Entry = lstAllUsers.Items.Add(u.DisplayName)
            Entry.Tag = u
        Next

        'If any users were already selected, then add those to the selected users list.
        For Each u As User In SelectedUsers
            ' This goes through the licence cap too, so preselected users beyond the count stay in
            ' the left list.
            AddUser(u.DisplayName)
        Next

        UpdateNumLicensesText()

    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If lstAllUsers.SelectedItems.Count > 0 Then
            'first remove all selected users from the All users list
            For Each CheckUser_ As ListViewItem In lstAllUsers.SelectedItems
                AddUser(CheckUser_.Text)
            Next
        End If
    End Sub
    Private Sub btnAddAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        For Each CheckUser_ As User In MetadataManager.ActFwk.Users.Users
            AddUser(CheckUser_.DisplayName)
        Next
    End Sub
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If lstSelectedUsers.SelectedItems.Count > 0 Then
            For Each CheckUser_ As ListViewItem In lstSelectedUsers.SelectedItems
                RemoveUser(CheckUser_.Text)
            Next
        End If
    End Sub
    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        ' Walks every framework user by name; names not in the selected list are ignored by
        ' RemoveUser.
        For Each CheckUser_ As User In MetadataManager.ActFwk.Users.Users
            RemoveUser(CheckUser_.DisplayName)
        Next
    End Sub

    Private Sub AddUser(ByVal User As String)

        ' The cap is checked before each single move: with 3 licences and 3 selected, 3 < 3 fails
        ' and the request is dropped without a message.
        If lstSelectedUsers.Items.Count < NumberOfLicenses Then
            Dim User_ListItem As ListViewItem = Nothing
            ' Matching is by display text, so if two users share a name the first one in the list
            ' is moved.
            For Each CheckUser_ As ListViewItem In lstAllUsers.Items
                If CheckUser_.Text = User Then
                    User_ListItem = CheckUser_
                    Exit For
                End If
            Next
            If Not User_ListItem Is Nothing Then
                ' The item is removed before being added, because a ListViewItem can belong to
                ' only one ListView at a time; the same instance moves, keeping its User in Tag.
                lstAllUsers.Items.Remove(User_ListItem)
                lstSelectedUsers.Items.Add(User_ListItem)
            End If
            UpdateNumLicensesText()
        End If

    End Sub
    Private Sub RemoveUser(ByVal User As String)

        Dim User_ListItem As ListViewItem = Nothing
        For Each CheckUser_ As ListViewItem In lstSelectedUsers.Items
            If CheckUser_.Text = User Then
                User_ListItem = CheckUser_
                Exit For
            End If
        Next
        If Not User_ListItem Is Nothing Then
            lstSelectedUsers.Items.Remove(User_ListItem)
            lstAllUsers.Items.Add(User_ListItem)
        End If
        ' The label is refreshed even when no item matched.
        UpdateNumLicensesText()
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The base OK handling runs before SelectedUsers is rebuilt.
        MyBase.btnOK_Click(sender, e)

        ' The caller's list object is cleared and refilled in place, not replaced.
        SelectedUsers.Clear()
        For Each CheckUser_ As ListViewItem In lstSelectedUsers.Items
            ' Each Tag was set to its User in Load, so the cast recovers the original object.
            SelectedUsers.Add(CType(CheckUser_.Tag, User))
        Next
    End Sub

    Private Sub lstAllUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAllUsers.DoubleClick
        ' The button handler ignores its arguments, so passing Nothing is enough.
        Me.btnAdd_Click(Nothing, Nothing)
    End Sub

    Private Sub lstSelectedUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedUsers.DoubleClick
        Me.btnRemove_Click(Nothing, Nothing)
    End Sub
End Class
