''' <summary>
''' Wraps a CheckedListBox with a title label and a bottom panel holding select-all and clear-all
''' buttons, passing the list's items, check state, sorting and selection straight through. Callers
''' fill it with AddItem, check entries by their text with SetChecked, reorder them with MoveUp and
''' MoveDown, and read the checked text back from GetChecked. The button handlers and the public
''' SelectAll share one checking loop, and every member works on the same lstList.
''' </summary>
Public Class CheckBoxList

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub CheckBoxList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub CheckBoxList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the select-all button at half the control's width; Width / 2 is a Double rounded
        ' to even on assignment, so a width of 301 gives 150.5 and then 150.
        btnSelectAll.Width = Me.Width / 2
    End Sub

    Public ReadOnly Property List() As CheckedListBox
        Get
            Return lstList
        End Get
    End Property

    Public Property ShowTitle() As Boolean
        Get
            Return lblTitle.Visible
        End Get
        Set(ByVal Value As Boolean)
            lblTitle.Visible = Value
        End Set
    End Property

    Public Property ShowBottomButtons() As Boolean
        Get
            Return pnlBottomButtons.Visible
        End Get
        Set(ByVal Value As Boolean)
            pnlBottomButtons.Visible = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal Value As String)
            lblTitle.Text = Value
        End Set
    End Property

    Public Property TitleTextAlignment() As ContentAlignment
        Get
            Return lblTitle.TextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            lblTitle.TextAlign = Value
        End Set
    End Property

    Public Property TitleBorderStyle() As BorderStyle
        Get
            Return lblTitle.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            lblTitle.BorderStyle = Value
        End Set
    End Property

    Public ReadOnly Property GetChecked() As String()
        Get
            ' The array is sized to the number of checked items, so with none checked Count - 1 is
            ' -1 and a zero-length array comes back; the copy fits because AddItem only adds
            ' strings.
            Dim arrReturn(List.CheckedItems.Count - 1) As String
            List.CheckedItems.CopyTo(arrReturn, 0)
            Return arrReturn
        End Get
    End Property

    Public Sub SelectAll()
        ' Reuses the click handler, which reads neither sender nor e, so passing Nothing for both
        ' is enough.
        btnSelectAll_Click(Nothing, Nothing)
    End Sub
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim i As Long
        For i = 0 To lstList.Items.Count - 1
            lstList.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub
    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        ' Unchecking an item drops it from CheckedIndices, so the loop always clears entry 0 until
        ' the collection is empty; stepping through fixed positions would skip entries as the
        ' collection shrinks.
        While lstList.CheckedIndices.Count <> 0
            lstList.SetItemChecked(lstList.CheckedIndices.Item(0), False)
        End While
    End Sub

    Public Sub AddItem(ByVal Text As String)
        AddItem(Text, False)
    End Sub

    Public Sub AddItem(ByVal Text As String, ByVal isChecked As Boolean)
        lstList.Items.Add(Text, isChecked)
    End Sub

    Public Sub SetChecked(ByVal Items() As Object)
        If Items Is Nothing Then Exit Sub
        Dim i As Long
        For i = 0 To Items.Length - 1
            'if you set checked based on the object, not the index, you get strange behavior.  Blanks items are always selected,
            'then the first instance of those items get's selected.  I can't find an explanation for this.  Therefore, this code 
            'checks for the index manually, and jumps out on nothing instances.
            Dim intIndex As Long, intCount As Byte
            intCount = 0
            ' FindString matches any item that begins with the text, ignoring case, so "Red" also
            ' finds "Redwood"; the exact comparison below decides whether the found item is the
            ' one to check.
            intIndex = lstList.FindString(Items(i))
            ' An exception while matching one entry is caught here, and the loop moves on to the
            ' next entry.
            Try
                Do Until intIndex = -1
                    intCount += 1
                    If lstList.Items.Item(intIndex).ToString = Items(i) Then
                        lstList.SetItemChecked(intIndex, True)
                        'jump out of the loop
                        intIndex = -1
                    Else
                        ' An empty string is a prefix of every item, so it stops at once;
                        ' otherwise the count caps the search at ten prefix matches, which also
                        ' ends it when FindString wraps back to the start of the list.
                        If Items(i) = "" OrElse intCount >= 10 Then
                            intIndex = -1
                        Else
                            intIndex = lstList.FindString(Items(i), intIndex)
                        End If
                    End If
                Loop
            Catch ex As Exception

            End Try
        Next
    End Sub

    Public Sub MoveUp(ByVal Item As String)
        Dim intIndex As Integer
        Dim intState As Byte
        intIndex = lstList.Items.IndexOf(Item)
        If intIndex <> -1 Then
            ' The check state is read before Remove because the reinserted item starts unchecked;
            ' for a checked item at index 3, it is removed, inserted at 2, and then checked again
            ' at 2.
            intState = lstList.GetItemCheckState(intIndex)
            lstList.Items.Remove(Item)
            lstList.Items.Insert(intIndex - 1, Item)
            lstList.SelectedItem = Item
            lstList.SetItemCheckState(intIndex - 1, intState)
        End If
    End Sub

    Public Sub MoveDown(ByVal Item As String)
        Dim intIndex As Integer
        Dim intState As Byte
        intIndex = lstList.Items.IndexOf(Item)
        If intIndex <> -1 Then
            intState = lstList.GetItemCheckState(intIndex)
            lstList.Items.Remove(Item)
            ' After the removal the list is one shorter, so inserting at index + 1 puts the item
            ' below its old neighbour: with A, B, C, moving B gives A, C and then A, C, B.
            lstList.Items.Insert(intIndex + 1, Item)
            lstList.SelectedItem = Item
            lstList.SetItemCheckState(intIndex + 1, intState)
        End If
    End Sub

    Public Property Sort() As Boolean
        Get
            Return lstList.Sorted
        End Get
        Set(ByVal Value As Boolean)
            lstList.Sorted = Value
        End Set
    End Property

    Public ReadOnly Property SelectedItems() As ListBox.SelectedObjectCollection
        Get
            Return lstList.SelectedItems
        End Get
    End Property
    Public ReadOnly Property SelectedIndex() As Integer
        Get
            Return lstList.SelectedIndex
        End Get
    End Property

    Public Property CheckOnClick() As Boolean
        Get
            Return lstList.CheckOnClick
        End Get
        Set(ByVal Value As Boolean)
            lstList.CheckOnClick = Value
        End Set
    End Property

    ''' <summary>
    ''' Removes every item along with its check state.
    ''' </summary>
    Public Sub ClearList()
        lstList.Items.Clear()
    End Sub

End Class
