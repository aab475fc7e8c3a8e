' Edits which data fields an UltraList shows as columns, and whether it draws grid lines and which
' font it uses. LoadItems fills lstColumns and lstSelectedColumns from the Component's fields, and
' puts the fields not already used by ExistingColumns into collapsed explorer-bar groups in
' lstAllColumns. The arrow pictures and double-clicks move fields between lstAllColumns and
' lstSelectedColumns, and reorder the selection. When the control is taken off its parent,
' GetListOfSelectedColumns turns the selection into ListColumn objects and assigns them to
' ParentControl.Columns. Component and ParentControl must be set before LoadItems runs.
Option Explicit On

Imports Infragistics.Win.UltraWinExplorerBar

Public Class UltraListPropertiesControl
    Inherits BaseDisplayStyleProperties

    Private _Component As IDataComponent
    ''' <summary>
    ''' Set only through the two-argument constructor, so the parameterless constructor leaves it
    ''' Nothing, and LoadItems and the option handlers that use it would then fail.
    ''' </summary>
    Private _ParentControl As UltraList
    Private _ExistingColumns As ArrayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal ParentControl As UltraList, ByVal Component As IDataComponent)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me._ParentControl = ParentControl
        Me._Component = Component

    End Sub

    ''' <summary>
    ''' The report node to limit this control to.
    ''' </summary>
    Public Property Component() As IDataComponent
        Get
            Return _Component
        End Get
        Set(ByVal value As IDataComponent)
            _Component = value
        End Set
    End Property

    ''' <summary>
    ''' Columns the list already had; may be Nothing, in which case nothing is preselected and every
    ''' field goes into the groups.
    ''' </summary>
    Public Property ExistingColumns() As ArrayList
        Get
            Return _ExistingColumns
        End Get
        Set(ByVal value As ArrayList)
            _ExistingColumns = value
        End Set
    End Property

    Public ReadOnly Property ParentControl() As UltraList
        Get
            Return _ParentControl
        End Get
    End Property

    Public Sub LoadItems()
        Dim Fields As ArrayList = Nothing
        Try
            ' Component.Fields must really be an ArrayList for this cast to work.
            Fields = CType(Component.Fields, ArrayList)
        Catch ex As MissingMethodException
            ' Only this one missing-method message gets a notice and an early exit; any other
            ' MissingMethodException is rethrown unchanged.
            If ex.Message.Contains("DRARAVAN.Relationship.get_ParentTable()") Then
                MsgBox("Your version of Report Designer is out of date.  You must upgrade to the latest version for this to work.  http://www.reportvendor.example/products/downloads.htm", MsgBoxStyle.Information)
                Exit Sub
            End If
            Throw
        End Try
        Dim CategoryKey As String
        For Each Field As IField In Fields
            If String.IsNullOrEmpty(Field.DisplayCategory) Then
                CategoryKey = Field.Table
            Else
                CategoryKey = Field.DisplayCategory
            End If
            Dim NewItem As ListViewItem
            ' A name that already holds a bracket is shown as is; otherwise the category is
            ' appended, e.g. field "Amount" in table "Orders" with no category shows as "Amount
            ' (Orders)".
            If Field.DisplayName.Contains("(") Then
                NewItem = Me.lstColumns.Items.Add(Field.DisplayName)
            Else
                NewItem = Me.lstColumns.Items.Add(Field.DisplayName & " (" & CategoryKey & ")")
            End If
            NewItem.Tag = Field
        Next

        If Not Me.ExistingColumns Is Nothing Then

            For Each Col As ListColumn In Me.ExistingColumns
                For Each it As ListViewItem In Me.lstColumns.Items
                    ' A field counts as already used only when Name, Table and Tag all match, with
                    ' Tag compared by reference identity rather than by value.
                    If Not Col.Field Is Nothing AndAlso CType(it.Tag, IField).Name = Col.Field.Name AndAlso _
                    CType(it.Tag, IField).Table = Col.Field.Table AndAlso _
                    CType(it.Tag, IField).Tag Is Col.Field.Tag Then
                        Me.lstColumns.Items.Remove(it)
                        Me.lstSelectedColumns.Items.Add(it)
                    End If
                Next
            Next


        End If


        Me.lstAllColumns.Groups.Clear()

        Dim hGroups As New Hashtable

        For Each Field As IField In Fields
            Dim Exists As Boolean = False
            If Not Me.ExistingColumns Is Nothing Then
                For Each Col As ListColumn In Me.ExistingColumns
                    If Not Col.Field Is Nothing Then
                        If Field.Table = Col.Field.Table AndAlso Col.Field.Name = Field.Name AndAlso Field.Tag Is Col.Field.Tag Then
                            Exists = True
                        End If

                    End If
                Next
            End If
            If Exists = False Then
                Dim Key As String
                ' In VB a Nothing string compares equal to "", so this picks the same key as the
                ' IsNullOrEmpty test in the first loop.
                If Field.DisplayCategory = "" Then
                    Key = Field.Table
                Else
                    Key = Field.DisplayCategory
                End If
                If hGroups.ContainsKey(Key) = False Then
                    hGroups.Add(Key, New ArrayList)
                End If
                CType(hGroups(Key), ArrayList).Add(Field)
            End If

        Next
        Dim GroupKey As String
        For Each GroupKey In hGroups.Keys
            Dim NewGroup As New UltraExplorerBarGroup
            NewGroup.Text = GroupKey
            NewGroup.Key = GroupKey
            ' Fields in each group are ordered by DisplayName through FieldSort before being
            ' turned into items.
            CType(hGroups(GroupKey), ArrayList).Sort(New FieldSort)
            For Each Fld As IField In CType(hGroups(NewGroup.Key), ArrayList)
                Dim NewItem As New UltraExplorerBarItem
                NewItem.Text = Fld.DisplayName
                NewItem.Tag = Fld
                NewGroup.Items.Add(NewItem)
            Next
            Me.lstAllColumns.Groups.Add(NewGroup)
            ' Collapsed only after being added to the bar, so every group starts closed.
            NewGroup.Expanded = False
        Next

        ' Setting Checked raises chkShowGridLines_CheckedChanged, which writes the same value
        ' straight back to ParentControl.
        Me.chkShowGridLines.Checked = Me.ParentControl.ShowGridLines

    End Sub
    ''' <summary>
    ''' Builds the new column list in selection order, reusing a parent column whose field has the
    ''' same Table and Name (Tag is not compared here) and creating a 100-wide ListColumn otherwise;
    ''' cnt counts the reused columns.
    ''' </summary>
    Public Function GetListOfSelectedColumns() As ArrayList
        Dim cnt As Integer = 0
        Dim AL As New ArrayList
        For Each lst As ListViewItem In Me.lstSelectedColumns.Items
            Dim newFld As IField = CType(lst.Tag, IField)
            Dim ColAdded As Boolean = False
            If Not ParentControl.Columns Is Nothing Then
                For Each col As ListColumn In ParentControl.Columns
                    If Not col.Field Is Nothing AndAlso col.Field.Table = newFld.Table AndAlso col.Field.Name = newFld.Name Then
                        cnt = cnt + 1
                        ColAdded = True
                        AL.Add(col)
                    End If
                Next
            End If
            If ColAdded = False Then
                AL.Add(New ListColumn(CType(lst.Tag, IField), 100))
            End If
        Next
        If Not Me.ParentControl.Columns Is Nothing Then

            ' With parent columns A,B and selection B,A, cnt is 2 but position 0 holds B instead
            ' of A, so the reordered list is returned and marked changed.
            If Me.ParentControl.Columns.Count = cnt Then
                For i As Integer = 0 To cnt - 1
                    If Me.ParentControl.Columns(i) Is AL(i) = False Then
                        SetHasChanged(True)

                        Return AL
                    End If
                Next
            End If
            ' Only when every selected item reused a column, in the same order, and the counts
            ' agree is the parent's own list returned with no change flagged; e.g. parent A,B with
            ' selection A,B,C gives cnt 2 against 3 items, so A,B plus a new C is returned.
            If cnt <> ParentControl.Columns.Count OrElse cnt <> Me.lstSelectedColumns.Items.Count Then
            Else
                Return ParentControl.Columns
            End If
        End If
        SetHasChanged(True)
        Return AL
    End Function

    ''' <summary>
    ''' Removing this control from its container is what commits the selection to the list.
    ''' </summary>
    Private Sub ListPropertiesControl_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        If Me.Parent Is Nothing AndAlso ParentControl Is Nothing = False Then
            ParentControl.Columns = Me.GetListOfSelectedColumns
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
    End Sub

    ''' <summary>
    ''' A double-click on one selected column sends it back to lstAllColumns through the same
    ''' handlers as the buttons.
    ''' </summary>
    Private Sub lstSelectedColumns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedColumns.DoubleClick
        If Me.lstSelectedColumns.SelectedItems.Count = 1 Then
            btnRemove_Click(Nothing, Nothing)
            picLeft_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnSetFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFont.Click
        Dim dlg As New FontDialog
        dlg.Font = Me.ParentControl.ListFont
        dlg.ShowDialog(Me)
        Me.ParentControl.ListFont = dlg.Font
    End Sub

    ''' <summary>
    ''' A double-click on a checked field moves it into the selection through the same handlers as
    ''' the buttons.
    ''' </summary>
    Private Sub lstAllColumns_ItemDoubleClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles lstAllColumns.ItemDoubleClick
        If Me.lstAllColumns.CheckedItem Is Nothing = False Then
            btnAdd_Click(Nothing, Nothing)
            picRight_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub picDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picDown.Click
        If Me.lstSelectedColumns.SelectedItems.Count = 1 Then
            ' Moving is done by removing the item and reinserting it one place lower; the last
            ' item stays where it is.
            Dim idx As Integer = Me.lstSelectedColumns.SelectedItems(0).Index
            If Not idx = Me.lstSelectedColumns.Items.Count - 1 Then
                Dim itm As Object
                itm = Me.lstSelectedColumns.SelectedItems(0)
                Me.lstSelectedColumns.Items.Remove(Me.lstSelectedColumns.SelectedItems(0))
                Me.lstSelectedColumns.Items.Insert(idx + 1, itm)
            End If

        End If
        ' Focus is returned so the moved item stays highlighted for repeated clicks.
        Me.lstSelectedColumns.Focus()
    End Sub

    Private Sub picUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picUp.Click
        If Me.lstSelectedColumns.SelectedItems.Count = 1 Then
            Dim idx As Integer = Me.lstSelectedColumns.SelectedItems(0).Index
            ' The first item cannot move up, so index 0 is left alone.
            If Not idx = 0 Then
                Dim itm As Object
                itm = Me.lstSelectedColumns.SelectedItems(0)
                Me.lstSelectedColumns.Items.Remove(Me.lstSelectedColumns.SelectedItems(0))
                Me.lstSelectedColumns.Items.Insert(idx - 1, itm)
            End If

        End If
        Me.lstSelectedColumns.Focus()
    End Sub

    Private Sub picLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLeft.Click
        For Each lvi As ListViewItem In Me.lstSelectedColumns.SelectedItems
            Dim fld As IField = CType(lvi.Tag, IField)
            Me.lstSelectedColumns.Items.Remove(lvi)

            Dim newItem As New UltraExplorerBarItem
            newItem.Text = fld.DisplayName
            newItem.Tag = fld
            ' Uses the same grouping key as LoadItems, category first and table otherwise,
            ' creating a collapsed group if that key is not in the bar yet.
            Dim GroupKey As String = fld.Table
            If Not String.IsNullOrEmpty(fld.DisplayCategory) Then GroupKey = fld.DisplayCategory
            If Not Me.lstAllColumns.Groups.Exists(GroupKey) Then
                Dim NewGroup As New UltraExplorerBarGroup
                NewGroup.Text = GroupKey
                NewGroup.Key = GroupKey
                Me.lstAllColumns.Groups.Add(NewGroup)
                NewGroup.Expanded = False
            End If
            ' The returned item is appended at the end of its group, so it is not placed in
            ' FieldSort order.
            Me.lstAllColumns.Groups(GroupKey).Items.Add(newItem)
        Next
    End Sub

    Private Sub picRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRight.Click
        ' Only the single checked explorer-bar item is moved, labelled with the same bracket rule
        ' as LoadItems.
        If Me.lstAllColumns.CheckedItem Is Nothing = False Then
            Dim fld As IField = CType(Me.lstAllColumns.CheckedItem.Tag, IField)
            Dim CategoryKey As String
            If String.IsNullOrEmpty(fld.DisplayCategory) Then
                CategoryKey = fld.Table
            Else
                CategoryKey = fld.DisplayCategory
            End If

            Dim NewItem As ListViewItem
            If fld.DisplayName.Contains("(") Then
                NewItem = Me.lstSelectedColumns.Items.Add(fld.DisplayName)
            Else
                NewItem = Me.lstSelectedColumns.Items.Add(fld.DisplayName & " (" & CategoryKey & ")")
            End If
            NewItem.Tag = fld

            Try
                ' Any error while removing the item from its group is ignored, so the field is
                ' still added to the selection.
                Me.lstAllColumns.CheckedItem.Group.Items.Remove(Me.lstAllColumns.CheckedItem)
            Catch

            End Try

        End If
    End Sub

    Private Sub chkShowGridLines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowGridLines.CheckedChanged
        Me.ParentControl.ShowGridLines = Me.chkShowGridLines.Checked
    End Sub

    Private Sub lstAllColumns_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstAllColumns.KeyPress
        Try
            ' Typing a character checks and scrolls to the first item in the checked item's group
            ' whose lower-cased text starts with it; with no checked item the lookup throws, and
            ' the catch makes the key do nothing.
            For Each itm As UltraExplorerBarItem In Me.lstAllColumns.CheckedItem.Group.Items
                If LCase(itm.Text).StartsWith(e.KeyChar) Then
                    lstAllColumns.CheckedItem.Checked = False
                    itm.Checked = True
                    itm.Active = True
                    itm.EnsureItemInView()
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Orders fields by DisplayName for the group sort, returning 1, 0 or -1 from VB string
    ''' comparison.
    ''' </summary>
    Public Class FieldSort
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim tx As IField = CType(x, IField)
            Dim ty As IField = CType(y, IField)

            If tx.DisplayName > ty.DisplayName Then
                Return 1
            ElseIf tx.DisplayName = ty.DisplayName Then
                Return 0
            ElseIf tx.DisplayName < ty.DisplayName Then
                Return -1
            End If
        End Function
    End Class



End Class
