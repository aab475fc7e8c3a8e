''' <summary>
''' Adds a field of the table (or the grid of a relationship whose parent it is) to a screen being
''' designed: the ones not on the screen yet are listed; a double-click or OK places the chosen one.
''' </summary>
Public Class AddFieldToScreenDialog
    Private ReadOnly CustomTable As CustomTable
    Private ReadOnly Screen As Layout.Screen
    Private ReadOnly Form As SubEntityForm

    Public Sub New(ByVal CustomTable As CustomTable, ByVal Screen As Layout.Screen, ByVal Form As SubEntityForm)
        InitializeComponent()
        Me.CustomTable = CustomTable
        Me.Screen = Screen
        Me.Form = Form
        For Each f As Field In CustomTable.FieldDescriptors
            If Not Screen.ContainsField(f) Then lstFields.Items.Add(f)
        Next
        For Each r As Relationship In CustomTable.ATM.MetadataManager.Relationships
            If r.ParentTableName = CustomTable.Name AndAlso Not Screen.ContainsGrid(r) Then lstFields.Items.Add(r)
        Next
    End Sub

    Private Sub lstFields_Format(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles lstFields.Format
        If TypeOf e.ListItem Is Field Then e.Value = CType(e.ListItem, Field).DisplayName Else e.Value = CType(e.ListItem, Relationship).RelationshipName
    End Sub

    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFields.DoubleClick
        AddSelected()
    End Sub

    ''' <summary>Places the chosen field or grid on the screen and takes it off the list.</summary>
    Private Sub AddSelected()
        Dim item As Object = lstFields.SelectedItem
        If TypeOf item Is Field Then
            Form.AddFieldToScreen(CType(item, Field))
        ElseIf TypeOf item Is Relationship Then
            Form.AddGridToScreen(CType(item, Relationship))
        Else
            Return
        End If
        lstFields.Items.Remove(item)
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        AddSelected()
        MyBase.btnOK_Click(sender, e)
    End Sub

    ''' <summary>The screen's Add Field button, disabled while the dialog is open, works again.</summary>
    Private Sub AddFieldToScreenDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Form.btnAddField.Enabled = True
    End Sub
End Class
