' Lets the user pick grid columns from two lists: lstColumns, an explorer bar of available fields
' grouped by parent entity, and lstSelectedFields, a list view of chosen columns in display order.
' Setting CustomTable fills the groups. Setting SelectedFields then moves each already-chosen
' field from its group into the list, so CustomTable has to be set first. The buttons,
' double-clicks and key presses move fields between the lists or reorder them. Reading
' SelectedFields turns the list back into GridColumns, keeping the original settings where a field
' is unchanged.
Imports Act.UI
Imports QWhale.Editor
Imports Infragistics.Win.UltraWinExplorerBar

Public Class SelectColumns

#Region "Public Properties"
    Private _CustomTable As CustomTable
    ''' <summary>
    ''' The setter fills lstColumns from the table's FieldDescriptors and adds groups without
    ''' clearing any that already exist.
    ''' </summary>
    Public Property CustomTable() As CustomTable
        Get
            Return _CustomTable
        End Get
        Set(ByVal value As CustomTable)
            _CustomTable = value

            '   This tricky routine loads the field list control for 
            '   selecing columns for the grid with categories by entity
            '   in the database.

            Dim htEntities As New Hashtable()

            ' The first pass groups fields into one ArrayList per ParentEntityName, creating the
            ' list the first time an entity appears.
            Dim f As Field
            For Each f In CustomTable.FieldDescriptors
                If Not htEntities.ContainsKey(f.ParentEntityName) Then
                    htEntities.Add(f.ParentEntityName, New ArrayList())

                End If

                CType(htEntities(f.ParentEntityName), ArrayList).Add(f)

            Next

            Dim sEntity As String
            ' Hashtable key order is not defined, so groups may appear in any order. Only the
            ' items inside a group are sorted.
            For Each sEntity In htEntities.Keys
                Try

                    Dim group As New UltraExplorerBarGroup()
                    group.Key = sEntity
                    group.Text = sEntity

                    ' The sort is ascending by DisplayName, using FieldSort.
                    CType(htEntities(sEntity), ArrayList).Sort(New FieldSort())

                    For Each f In CType(htEntities(sEntity), ArrayList)

                        Dim col As New UltraExplorerBarItem()
                        col.Text = f.DisplayName
                        ' The item key is the DisplayName. The SelectedFields setter looks items
                        ' up by this key, and btnMoveLeft_Click rebuilds items the same way.
                        col.Key = f.DisplayName

                        col.Tag = f

                        group.Items.Add(col)


                    Next

                    '   If the entity is not the main table 
                    '   make the group collapsed so performance
                    '   is better when the dialog is opened.

                    If sEntity <> Me.CustomTable.DisplayName Then
                        group.Expanded = False
                    End If

                    ' The group is added only after all its items are built, so an exception
                    ' leaves that whole group out of the bar.
                    lstColumns.Groups.Add(group)
                Catch ex As Exception
                    ' Game over....
                End Try


            Next

        End Set
    End Property


    ''' <summary>
    ''' Orders Field objects by DisplayName with VB string comparison. For example, "Amount" against
    ''' "Name" returns -1 and "Name" against "Name" returns 0.
    ''' </summary>
    Public Class FieldSort
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim fld1 As Field = CType(x, Field)
            Dim fld2 As Field = CType(y, Field)

            If fld1.DisplayName > fld2.DisplayName Then
                Return 1
            ElseIf fld1.DisplayName = fld2.DisplayName Then
                Return 0
            ElseIf fld1.DisplayName < fld2.DisplayName Then
                Return -1
            End If

        End Function

    End Class

    ''' <summary>
    ''' Holds the GridColumns given to the SelectedFields setter, so the getter can hand back the
    ''' same objects.
    ''' </summary>
    Private OriginalList As List(Of GridColumn)
    ''' <summary>
    ''' The getter walks lstSelectedFields in its current order and returns one entry for each
    ''' matching original column, or a new column where none matches.
    ''' </summary>
    Public Property SelectedFields() As List(Of GridColumn)
        Get
            Dim retVal As New List(Of GridColumn)
            For Each itm As ListViewItem In lstSelectedFields.Items

                ' If there are no columns, item.Tag will be empty
                Dim bOriginalFound As Boolean = False
                Dim fld As Field = CType(itm.Tag, Field)
                Dim oc As GridColumn
                ' A match means the same Field reference, not an equal name, so reused columns
                ' keep their width, sort and other settings.
                For Each oc In OriginalList
                    If fld Is oc.Field Then
                        retVal.Add(oc)
                        bOriginalFound = True
                    End If
                Next

                If Not bOriginalFound Then
                    ' A field added in the dialog gets default settings: width 100, no sort
                    ' indicator and an empty string.
                    retVal.Add(New GridColumn(CType(itm.Tag, Field), 100, GridColumn.SortIndicator.None, ""))
                End If
            Next


            Return retVal
        End Get
        Set(ByVal value As List(Of GridColumn))
            ' Each column's field is checked in its entity group and then moved into
            ' lstSelectedFields in the given order. A Nothing value only clears the list.
            OriginalList = value

            lstSelectedFields.Items.Clear()



            If Not value Is Nothing Then
                Dim c As GridColumn
                For Each c In value
                    If Not c.Field Is Nothing Then

                        Dim entity As String = c.Field.ParentEntityName
                        Try
                            ' If the group or item key is not found, the exception is swallowed
                            ' and the field is not checked.
                            lstColumns.Groups.Item(entity).Items(c.Field.DisplayName).Checked = True
                        Catch
                        End Try

                        ' Relies on the item just checked becoming lstColumns.CheckedItem.
                        If Not lstColumns.CheckedItem Is Nothing Then


                            Dim fld As Field = CType(lstColumns.CheckedItem.Tag, Field)

                            Dim fldEntity = fld.ParentEntityName


                            Dim itm As ListViewItem
                            ' Names that already contain "(" are shown as they are. Otherwise the
                            ' entity is added, so "Name" in "Customer" shows as "Name (Customer)".
                            If (fld.DisplayName.Contains("(")) Then
                                itm = lstSelectedFields.Items.Add(fld.DisplayName)
                            Else
                                itm = lstSelectedFields.Items.Add(fld.DisplayName & " (" & fldEntity & ")")
                            End If

                            itm.Tag = fld

                            Try
                                ' Removing the item from its group means a selected field cannot
                                ' be picked a second time.
                                lstColumns.Groups.Item(fld.ParentEntityName).Items.Remove(lstColumns.CheckedItem)
                            Catch ' ubher ...
                            End Try

                        End If
                    End If
                Next
            End If


        End Set
    End Property

#End Region

#Region "Button Fun"
    ''' <summary>
    ''' Moves the one checked available field into lstSelectedFields, using the same display rule as
    ''' the SelectedFields setter.
    ''' </summary>
    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        If Not lstColumns.CheckedItem Is Nothing Then

            Dim fld As Field = CType(lstColumns.CheckedItem.Tag, Field)

            Dim fldEntity = fld.ParentEntityName

            Dim itm As ListViewItem
            If (fld.DisplayName.Contains("(")) Then
                itm = lstSelectedFields.Items.Add(fld.DisplayName)
            Else
                itm = lstSelectedFields.Items.Add(fld.DisplayName & " (" & fldEntity & ")")
            End If

            itm.Tag = fld

            Try
                lstColumns.Groups.Item(fld.ParentEntityName).Items.Remove(lstColumns.CheckedItem)
            Catch ' ubher ...
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Returns each selected field to its entity group as a new item whose key and text are the
    ''' DisplayName, so the setter's lookup still works.
    ''' </summary>
    Private Sub btnMoveLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveLeft.Click
        '   Changed to use lists implemented as UltraExplorerBars
        '   instead of just lists to address categories

        For Each i As ListViewItem In lstSelectedFields.SelectedItems

            Dim fld As Field = CType(i.Tag, Field)
            Dim itm As New UltraExplorerBarItem
            itm.Text = fld.DisplayName
            itm.Key = fld.DisplayName
            itm.Tag = (fld)

            ' The item is added at the end of its group and the group is not sorted again.
            lstColumns.Groups.Item(fld.ParentEntityName).Items.Add(itm)

            lstSelectedFields.Items.Remove(i)
        Next

    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Runs only with exactly one selected item that is not already first. An item at index 3
        ' is removed and put back at index 2.
        If lstSelectedFields.SelectedItems.Count <> 1 OrElse lstSelectedFields.SelectedIndices(0) <= 0 Then Return

        Dim curIndex As Int32 = lstSelectedFields.SelectedIndices(0)
        Dim itmMoving As ListViewItem = lstSelectedFields.SelectedItems(0)
        lstSelectedFields.Items.Remove(itmMoving)
        lstSelectedFields.Items.Insert(curIndex - 1, itmMoving)

        btnMoveUp.Focus()
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        ' Mirrors btnMoveUp_Click: an item at index 3 of 5 moves to index 4, and the last item
        ' (index 4) stays where it is.
        If lstSelectedFields.SelectedItems.Count <> 1 OrElse lstSelectedFields.SelectedIndices(0) >= lstSelectedFields.Items.Count - 1 Then Return

        Dim curIndex As Int32 = lstSelectedFields.SelectedIndices(0)
        Dim itmMoving As ListViewItem = lstSelectedFields.SelectedItems(0)
        lstSelectedFields.Items.Remove(itmMoving)
        lstSelectedFields.Items.Insert(curIndex + 1, itmMoving)

        btnMoveDown.Focus()
    End Sub


    Private Sub lstSelectedFields_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSelectedFields.DoubleClick
        ' The button handlers ignore sender and e, so passing Nothing is enough to reuse them.
        btnMoveLeft_Click(Nothing, Nothing)
    End Sub

    Private Sub lstColumns_ItemDoubleClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles lstColumns.ItemDoubleClick
        btnMoveRight_Click(Nothing, Nothing)
    End Sub

#End Region


    ''' <summary>
    ''' Moves the check to the first item, in group order, whose text starts with the typed
    ''' character. The search covers only the group of the currently checked item.
    ''' </summary>
    Private Sub lstAllColumns_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstColumns.KeyPress
        Try

            ' With no checked item this throws, and the empty Catch turns the key press into a
            ' no-op.
            Dim grp As UltraExplorerBarGroup = lstColumns.CheckedItem.Group

            For Each b As UltraExplorerBarItem In grp.Items
                ' Both the item text and the typed key are lowercased, so case is ignored.
                If LCase(b.Text).StartsWith(LCase(e.KeyChar.ToString())) Then
                    lstColumns.CheckedItem.Checked = False
                    b.Checked = True
                    b.Active = True
                    b.EnsureItemInView()
                    Exit For
                End If

            Next

            Return

        Catch ex As Exception
            ' Nada
        End Try

    End Sub
End Class
