Imports WelvoVia.Designer
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ChangeColumns
   Inherits System.Web.UI.Page
   Implements System.Web.SessionState.IRequiresSessionState

   Private Table As CustomTable
   Private Relationship As Relationship
   Private GridCols As List(Of GridColumn)
   Private Fields As List(Of Field)

   Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      Try
         Page.Title = "Change Columns"
         CType(Master.FindControl("HeaderText"), Label).Text = "Change Columns"
         ' The name of the table whose columns we are modifying
         Dim strTableName As String = Request.QueryString("TableName")
         ' See if we are changing the columns for a relationship child table
         Dim strRelationShipName As String = Request.QueryString("RelationshipName")

         ' Get the table based on the table name
         Table = DRARAVAN.Globals.CTM.CustomTable(strTableName)
         ' Resolved on every request, postbacks included, because btnOK_Click needs it and page
         ' fields do not survive between requests.
         Relationship = DRARAVAN.Globals.MetaDataManager.GetRelationship(strRelationShipName)

         ' On postback both lists come back from view state with the user's edits, so they are
         ' only filled on the first load.
         If Not Page.IsPostBack Then
            ' If the relationship is nothing, then we are modifying the columns for the main table
            If Relationship Is Nothing Then
               GridCols = Table.GridColumns
               Fields = Table.FieldDescriptors
            Else
               GridCols = Relationship.ChildGridColumns
               Fields = Relationship.ChildTable.FieldDescriptors
            End If
            For Each fld As Field In Fields
               Dim li As New ListItem(fld.DisplayName)
               ' Value holds the field name, which is matched against grid columns and passed to
               ' GetField. DisplayName is only shown.
               li.Value = fld.Name
               lstAllFields.Items.Add(li)
            Next fld

            ' Initialize each field to have the state that it does 
            ' now in the main table
            For Each gc As GridColumn In GridCols
               Dim liIndex As Integer = 1
               Dim liCount As Integer = lstAllFields.Items.Count
               Dim li As ListItem
               ' Skip the first item, which is always the Id field
               Do While liIndex < lstAllFields.Items.Count
                  li = lstAllFields.Items(liIndex)
                  If gc.Field.Name = li.Value Then
                     li.Selected = True
                     ' Reuses the move handler, which moves whatever is selected, so the item must
                     ' be selected first. Columns are moved in GridCols order, which becomes their
                     ' order in lstSelectedFields.
                     btnMoveRight_Click(Nothing, Nothing)
                  Else
                     ' The index only advances on a miss. A match removes the item, so the next
                     ' candidate slides into the same index.
                     liIndex += 1
                  End If
               Loop
            Next
         End If

         ' Return false stops the postback, so Cancel saves nothing.
         btnCancel.Attributes.Add("onclick", "window.close(); return false;")
      Catch ex As Exception
         ' The lists may be incomplete, so OK is disabled and nothing can be saved from them.
         Response.Write(Server.HtmlEncode(ex.ToString))
         btnOK.Enabled = False
      End Try
   End Sub

   Protected Sub btnMoveRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
      If lstAllFields.SelectedItem IsNot Nothing Then
         ' The moved item keeps its Selected flag, so clearing the target's selection first leaves
         ' at most one selected item there.
         lstSelectedFields.SelectedIndex = -1
         Dim li As ListItem = lstAllFields.SelectedItem
         lstAllFields.Items.Remove(li)
         lstSelectedFields.Items.Add(li)
      End If
   End Sub

   Protected Sub btnMoveLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveLeft.Click
      If lstSelectedFields.SelectedItem IsNot Nothing Then
         lstAllFields.SelectedIndex = -1
         Dim li As ListItem = lstSelectedFields.SelectedItem
         lstSelectedFields.Items.Remove(li)
         lstAllFields.Items.Add(li)
      End If
   End Sub

   Protected Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
      If lstSelectedFields.SelectedItem IsNot Nothing Then
         If lstSelectedFields.SelectedIndex > 0 Then
            Dim li As ListItem
            Dim liIndex As Integer = lstSelectedFields.SelectedIndex
            li = lstSelectedFields.SelectedItem
            lstSelectedFields.Items.Remove(li)
            ' E.g. the item at 3 is removed and reinserted at 2, above its former neighbour.
            lstSelectedFields.Items.Insert(liIndex - 1, li)
         End If
      End If
   End Sub

   Protected Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
      If lstSelectedFields.SelectedItem IsNot Nothing Then
         If lstSelectedFields.SelectedIndex < lstSelectedFields.Items.Count - 1 Then
            Dim li As ListItem
            Dim liIndex As Integer = lstSelectedFields.SelectedIndex
            li = lstSelectedFields.SelectedItem
            lstSelectedFields.Items.Remove(li)
            ' After removal the former next item sits at this index, so inserting at index + 1
            ' places the item after it.
            lstSelectedFields.Items.Insert(liIndex + 1, li)
         End If
      End If
   End Sub

   Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
      ' Clear all the columns in the child table
      If Relationship IsNot Nothing Then
         ' Fields are looked up in the child table's own fields.
         Table = Relationship.ChildTable
         Relationship.ChildGridColumns.Clear()
      Else
         Table.GridColumns.Clear()
      End If
      For Each li As ListItem In lstSelectedFields.Items
         Try
            Dim fld As Field = Table.GetField(li.Value)
            ' Values with no matching field are dropped.
            If fld IsNot Nothing Then
               If Relationship IsNot Nothing Then
                  Relationship.AddChildGridColumn(New GridColumn(fld))
               Else
                  Table.GridColumns.Add(New GridColumn(fld))
               End If
            End If
         Catch ex As Exception
            ' The settings are not saved and the window stays open with the error.
            Response.Write(Server.HtmlEncode(ex.ToString))
            Exit Sub
         End Try
      Next li
      ' Resave the personal settings file
      DRARAVAN.Globals.SavePersonalSettings()
      ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "Close", "<script language='javascript'> window.close();</script>", False)
   End Sub
End Class
