''' <summary>
''' The screens of the custom tables: add or delete a screen, set its rows and columns, tick the
''' fields it shows (a new field takes the first free cell, two columns first, as the screen
''' designer places it) and open it in the screen designer.
''' </summary>
Public Class DefineScreens
    Private ReadOnly MetadataManager As MetaDataManager
    ''' <summary>
    ''' True while lstScreens_SelectedIndexChanged copies the selected screen into the controls. The
    ''' ValueChanged and ItemCheck events this raises are then ignored, so loading a screen never
    ''' writes back to it or adds or removes its controls.
    ''' </summary>
    Private Loading As Boolean

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        Me.ShowCancelButton = False
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            cboTable.Items.Add(t.Name)
        Next
        ' Selecting the first table raises cboTable_SelectedIndexChanged, which fills the screen
        ' and field lists. With no tables, both lists stay empty.
        If cboTable.Items.Count > 0 Then cboTable.SelectedIndex = 0
    End Sub

    ''' <summary>Shows the screens of the table with this name.</summary>
    Public Sub SetTable(ByVal Name As String)
        cboTable.SelectedItem = Name
    End Sub

    Private ReadOnly Property Table As CustomTable
        Get
            Return MetadataManager.CTM.CustomTable(CStr(cboTable.SelectedItem))
        End Get
    End Property

    Private ReadOnly Property Screen As Layout.Screen
        Get
            Return CType(lstScreens.SelectedItem, Layout.Screen)
        End Get
    End Property

    Private Sub cboTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTable.SelectedIndexChanged
        ListScreens()
        clbFields.Items.Clear()
        clbFields.DisplayMember = "DisplayName"
        For Each f As Field In Table.FieldDescriptors
            ' Only fields with an underlying field, that are not the ID field and that have a
            ' display name can be ticked.
            If f.Field IsNot Nothing AndAlso Not f.IsIdField AndAlso f.DisplayName <> "" Then clbFields.Items.Add(f)
        Next
        ' Suggested as the name of a new screen for this table.
        txtScreenName.Text = Table.DisplayName
    End Sub

    Private Sub ListScreens()
        lstScreens.DisplayMember = "Name"
        lstScreens.Items.Clear()
        For Each s As Layout.Screen In Table.Screens
            lstScreens.Items.Add(s)
        Next
        ' Clearing the list and selecting nothing raises no event, so the handler is called
        ' directly to disable the controls and untick every field.
        If lstScreens.Items.Count > 0 Then lstScreens.SelectedIndex = 0 Else lstScreens_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub lstScreens_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstScreens.SelectedIndexChanged
        Loading = True
        For Each c As Control In New Control() {nudRows, nudCols, clbFields, lnkDeleteScreen, lnkDesignScreen}
            c.Enabled = Screen IsNot Nothing
        Next
        If Screen IsNot Nothing Then
            nudRows.Value = Screen.NumRows
            nudCols.Value = Screen.NumCols
        End If
        For i As Integer = 0 To clbFields.Items.Count - 1
            ' Ticking here raises ItemCheck, which returns at once because Loading is set.
            clbFields.SetItemChecked(i, Screen IsNot Nothing AndAlso Screen.ContainsField(CType(clbFields.Items(i), Field)))
        Next
        Loading = False
    End Sub

    Private Sub nudRows_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudRows.ValueChanged, nudCols.ValueChanged
        ' Both spinners share this handler, so each change writes both row and column counts.
        If Loading OrElse Screen Is Nothing Then Return
        Screen.NumRows = CInt(nudRows.Value)
        Screen.NumCols = CInt(nudCols.Value)
    End Sub

    Private Sub clbFields_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clbFields.ItemCheck
        If Loading OrElse Screen Is Nothing Then Return
        Dim f As Field = CType(clbFields.Items(e.Index), Field)
        If e.NewValue = CheckState.Checked Then
            ' ItemCheck fires before the tick changes, so the new control is placed from the cells
            ' taken before it.
            Screen.AddControl(New Layout.ControlItem(f, FreePosition(), Screen))
        Else
            ' Every control bound to a field of that name is removed, duplicates included.
            For Each ci As Layout.ControlItem In Screen.Controls.FindAll(Function(c) c.Field IsNot Nothing AndAlso c.Field.Name = f.Name)
                Screen.RemoveControl(ci)
            Next
        End If
    End Sub

    ''' <summary>The first cell no control covers, from row 1; a row is added when all are taken.</summary>
    Private Function FreePosition() As Layout.TableLayoutPosition
        ' The first pass looks only at the first two columns, or one when the screen has one
        ' column; the second looks at all. With 3 rows and 4 columns, the first pass tries rows 1
        ' to 2 in columns 0 to 1, and only when those are all taken does the second pass reach
        ' column 2.
        For Each Columns As Integer In {Math.Min(2, Screen.NumCols), Screen.NumCols}
            For r As Integer = 1 To Screen.NumRows - 1
                For c As Integer = 0 To Columns - 1
                    If Not Screen.Controls.Exists(Function(ci) Covers(ci, r, c)) Then Return New Layout.TableLayoutPosition(r, c, 1, 1)
                Next
            Next
        Next
        Screen.NumRows += 1
        ' This raises nudRows_ValueChanged, which writes the same row count back.
        nudRows.Value = Screen.NumRows
        Return New Layout.TableLayoutPosition(Screen.NumRows - 1, 0, 1, 1)
    End Function

    Private Shared Function Covers(ByVal ci As Layout.ControlItem, ByVal r As Integer, ByVal c As Integer) As Boolean
        Dim p As Layout.TableLayoutPosition = TryCast(ci.LayoutPosition, Layout.TableLayoutPosition)
        ' A control covers a cell when the cell lies inside its spans; one at row 1 with a row
        ' span of 2 covers rows 1 and 2. Controls without a table position never cover a cell.
        Return p IsNot Nothing AndAlso r >= p.Row AndAlso r < p.Row + p.RowSpan AndAlso c >= p.Column AndAlso c < p.Column + p.ColumnSpan
    End Function

    Private Sub lnkAddScreen_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAddScreen.LinkClicked
        If Table Is Nothing OrElse txtScreenName.Text = "" Then Return
        ' AddScreen hands back the screen that has the name already.
        Dim s As Layout.Screen = MetadataManager.LayoutManager.AddScreen(txtScreenName.Text)
        ' A screen that already has a table keeps it.
        If s.Table Is Nothing Then s.Table = Table
        ListScreens()
        ' Selecting the screen loads its rows, columns and ticked fields.
        lstScreens.SelectedItem = s
    End Sub

    Private Sub lnkDeleteScreen_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeleteScreen.LinkClicked
        MetadataManager.LayoutManager.RemoveScreen(Screen)
        ' Relisting selects the first screen left, or disables the controls if none remain.
        ListScreens()
    End Sub

    Private Sub DefineScreens_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Saved like the other designer dialogs once closed.
        MetadataManager.Save(MetadataManager.MetadataFile, "AutoSave")
    End Sub

    Private Sub lnkDesignScreen_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDesignScreen.LinkClicked
        Dim frm As SubEntityForm = Screen.EntityForm
        frm.DesignMode = True
        ' The screen's form is opened modally in design mode, without its own designer button.
        frm.ShowDesignerButton = False
        frm.ShowDialog(Me)
    End Sub
End Class
