Imports Act.Framework.Database
Imports Act.Framework.PickLists

''' <summary>
''' Adds a field to a custom table (name, type, and for text its length and pick list), or changes
''' the length and pick list of the field chosen. A pick list name that does not exist yet makes a
''' new list of the items typed.
''' </summary>
Public Class FieldWizard
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        ' Index 0 is Character, so setting it fires cboType_SelectedIndexChanged and enables the
        ' length and pick list controls from the start.
        cboType.Items.AddRange({MetaDataManager.FieldDataTypes.Character, MetaDataManager.FieldDataTypes.Number, MetaDataManager.FieldDataTypes.Decimal,
                                MetaDataManager.FieldDataTypes.Currency, MetaDataManager.FieldDataTypes.Date, MetaDataManager.FieldDataTypes.DateTime,
                                MetaDataManager.FieldDataTypes.YesNo, MetaDataManager.FieldDataTypes.Memo})
        cboType.SelectedIndex = 0
        For Each list As PickList In MetadataManager.ActFwk.PickLists.GetPickLists
            cboPickList.Items.Add(list.Name)
        Next
    End Sub

    Public Property CustomTable As CustomTable
    ''' <summary>
    ''' Field Nothing means a new field on CustomTable; a set Field means editing that one.
    ''' </summary>
    Public Property Field As Field

    Private Sub FieldWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Field Is Nothing Then Return
        txtName.Text = Field.DisplayName
        txtName.Enabled = False
        cboType.SelectedItem = Field.ACTFieldType
        cboType.Enabled = False
        ' A MaxLength of 0 or less leaves nudLength at its default.
        If Field.MaxLength > 0 Then nudLength.Value = Field.MaxLength
        If Field.HasDropdown Then cboPickList.Text = MetadataManager.ActFwk.PickLists.GetPickList(Field.DropdownAttribute.PickListID).Name
        If Field.HasDropdown Then chkLimitToList.Checked = Field.DropdownAttribute.IsLimitToList
    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        Dim isText As Boolean = CType(cboType.SelectedItem, MetaDataManager.FieldDataTypes) = MetaDataManager.FieldDataTypes.Character
        For Each c As Control In New Control() {nudLength, cboPickList, txtPickListItems, chkLimitToList}
            c.Enabled = isText
        Next
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' OK closes the wizard unless this is None; the base handler sets OK when all went well.
        DialogResult = DialogResult.None
        Dim fd As FieldDescriptor
        If Field Is Nothing Then
            ' The MetaDataManager type goes through its integer into FieldDataType, so both enums
            ' must share numbers; the typed name fills all three name arguments.
            fd = CustomTable.AddField(txtName.Text, txtName.Text, txtName.Text, CType(CInt(cboType.SelectedItem), FieldDataType), False)
        Else
            fd = Field.Field
        End If
        ' With DialogResult None, returning here keeps the wizard open.
        If fd Is Nothing Then Return

        ' The check uses the field descriptor, so an edited field keeps this path whatever cboType
        ' shows.
        If fd.CanBindTo(PickListType.CharacterStandard) Then
            MetadataManager.CTM.SetMaxLength(fd, CInt(nudLength.Value))
            ' Typing the new name "Regions" with lines "North", " " and "South " makes a list of
            ' North and South; blank lines are dropped and items trimmed.
            If cboPickList.Text <> "" AndAlso MetadataManager.ActFwk.PickLists.GetPickList(cboPickList.Text) Is Nothing Then
                Dim list As PickList = MetadataManager.ActFwk.PickLists.CreatePickList(PickListType.Value, cboPickList.Text)
                For Each item As String In txtPickListItems.Lines
                    If item.Trim <> "" Then list.Items.Add(New PickListItem(item.Trim))
                Next
                MetadataManager.ActFwk.PickLists.UpdatePickList(list)
            End If
            MetadataManager.CTM.AssignPicklist(fd, cboPickList.Text, chkLimitToList.Checked, False, True, False)
        End If

        Try
            MetadataManager.ActFwk.Fields.Save(fd)
        Catch ex As Exception
            Log.WriteToLog("There was an error saving the field.", ex, Log.DiagnosticLevel.ErrorLog)
            ' A failed save is logged and the wizard stays open for another try.
            Return
        End Try
        ' The new field joins the table's list only after a successful save, and Field then holds
        ' it for the caller.
        If Field Is Nothing Then Field = CustomTable.AddFieldToList(fd)
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
