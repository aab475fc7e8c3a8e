' A Windows Forms dialog for choosing an ordered list of user names from Globals.ACTUsers. The
' caller passes the current selection into the constructor, Load moves those names into the
' selected list, and add, remove, move and double-click handlers then shuffle items between the
' two ListViews. OK copies the selected list's order into Users; Cancel leaves Users as the caller
' passed it. DisplayStyle is stored and handed back unchanged.
Imports System.Data
Imports System.Data.SqlClient
Imports Act.Framework
Imports Act.Data
Imports Act.WelvoVia.QueryFramework
Imports Act.Shared.Windows.Forms
Imports Act.Framework.Synchronization
Imports Act.Shared.Collections
Imports Act.Shared.DataConverter
Partial Public Class UserPreferences
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Users must not be Nothing, because Load enumerates it; the fields are set here and read only
    ''' once the form loads.
    ''' </summary>
    Public Sub New(ByVal DisplayStyle As BaseDisplayStyle, ByVal Users As String())
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _DisplayStyle = DisplayStyle
        _Users = Users
    End Sub

#End Region

    Private Sub Preferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lstUsers.View = View.Details
        lstUsers.Columns.Add("Name", lstUsers.Width - 4, HorizontalAlignment.Left)
        lstUsers.Sorting = Windows.Forms.SortOrder.Ascending

        lstSelectedUsers.View = View.Details
        lstSelectedUsers.Columns.Add("Name", lstUsers.Width - 4, HorizontalAlignment.Left)

        For i As Integer = 0 To Globals.ACTUsers.Length - 1
            lstUsers.Items.Add(Globals.ACTUsers(i).DisplayName)
        Next

        ' Moves each stored name through the add handler, so the selected list keeps the order of
        ' Users: {"B","A"} gives B then A. Names missing from ACTUsers are dropped, and a repeated
        ' name finds no match the second time because it has already moved.
        For Each user As String In Me.Users
            For Each item As ListViewItem In Me.lstUsers.Items
                If user = item.Text Then
                    item.Selected = True
                    Me.lstUsers.Select()
                    Me.btnAddUser_Click(Nothing, Nothing)
                    ' Leaves the inner loop because lstUsers.Items has just changed.
                    Exit For
                End If
            Next
        Next

        ' The lists are filled before being locked, so a stored selection is still shown when it
        ' cannot be changed. Other users' records are shown only in the manager editions (see
        ' ACTEntityComponent.UserNames), so the choice is locked in the others; IsPersonalEdition
        ' alone would be "Personal or higher" and lock it exactly where it counts.
        If Not Globals.IsManagerEdition OrElse Globals.IsInReducedMode Then
            Me.lstUsers.Enabled = False
            Me.lstSelectedUsers.Enabled = False
            Me.btnAddUser.Enabled = False
            Me.btnRemoveUser.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Starts as the caller's array and is replaced only by OK, so Users returns the original after
    ''' Cancel or a plain close.
    ''' </summary>
    Private _Users As String()
    Private _DisplayStyle As BaseDisplayStyle

    Public ReadOnly Property DisplayStyle() As BaseDisplayStyle
        Get
            Return _DisplayStyle
        End Get
    End Property

    Public ReadOnly Property Users() As String()
        Get
            Return _Users
        End Get
    End Property

    Private Sub btnAddUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddUser.Click
        If Me.lstUsers.SelectedItems.Count > 0 Then
            ' Each selected item leaves the available list and is appended to the end of the
            ' selected list.
            For Each item As Object In Me.lstUsers.SelectedItems
                Me.lstUsers.Items.Remove(item)
                Me.lstSelectedUsers.Items.Add(item)
            Next
        End If
        SetColorsForSelectedUsers()
    End Sub

    Private Sub btnRemoveUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveUser.Click
        If Me.lstSelectedUsers.SelectedItems.Count > 0 Then
            For Each item As Object In Me.lstSelectedUsers.SelectedItems
                ' Resets the colour so a returned item looks like the others in the available
                ' list; sorting there puts it back in name order.
                CType(item, ListViewItem).ForeColor = Drawing.Color.Black
                Me.lstSelectedUsers.Items.Remove(item)
                Me.lstUsers.Items.Add(item)
            Next
        End If
        SetColorsForSelectedUsers()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Moving only happens with exactly one selected item; the first item cannot move up.
        ' Example: index 2 is removed and reinserted at index 1.
        If Me.lstSelectedUsers.SelectedItems.Count = 1 Then
            Dim index As Integer = Me.lstSelectedUsers.SelectedItems(0).Index
            If index <> 0 Then
                Dim item As Object = Me.lstSelectedUsers.SelectedItems(0)
                Me.lstSelectedUsers.Items.Remove(Me.lstSelectedUsers.SelectedItems(0))
                Me.lstSelectedUsers.Items.Insert(index - 1, item)
            End If
        End If
        SetColorsForSelectedUsers()
        ' Gives focus back to the list after the button click.
        Me.lstSelectedUsers.Focus()
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If Me.lstSelectedUsers.SelectedItems.Count = 1 Then
            Dim index As Integer = Me.lstSelectedUsers.SelectedItems(0).Index
            ' The last item (index Count - 1) cannot move down; otherwise index 1 goes to 2.
            If index <> Me.lstSelectedUsers.Items.Count - 1 Then
                Dim item As Object = Me.lstSelectedUsers.SelectedItems(0)
                Me.lstSelectedUsers.Items.Remove(Me.lstSelectedUsers.SelectedItems(0))
                Me.lstSelectedUsers.Items.Insert(index + 1, item)
            End If
        End If
        SetColorsForSelectedUsers()
        Me.lstSelectedUsers.Focus()
    End Sub

    Private Sub SetColorsForSelectedUsers()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim UserList As New ArrayList
            ' The order of lstSelectedUsers, as set by the move buttons, becomes the order of the
            ' returned array.
            For Each items As ListViewItem In Me.lstSelectedUsers.Items
                UserList.Add(items.Text)
            Next
            Me._Users = UserList.ToArray(GetType(String))
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Arrow
            ' Finally closes the form whether or not the copy succeeded.
            Me.Close()
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub lstUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUsers.DoubleClick
        ' Double-click does the same as the button; the handler ignores its arguments, so Nothing
        ' is passed.
        Me.btnAddUser_Click(Nothing, Nothing)
    End Sub

    Private Sub lstSelectedUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedUsers.DoubleClick
        Me.btnRemoveUser_Click(Nothing, Nothing)
    End Sub


End Class
