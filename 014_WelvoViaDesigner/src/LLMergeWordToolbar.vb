' Lets the user insert Word mail-merge fields at the document's current selection from a small
' window that stays on top. The constructor fills cboFieldType with the license table, the buyer
' table, "My Record" and, depending on the license table's link flags, Contact, Company and Group.
' Choosing an entry there refills cboFields with that source's field descriptors. Choosing a
' field, or clicking btnInsertField, calls InsertField, which builds the merge field name from a
' prefix and the field's display name. The shared DoNotInsert flag keeps the field list from
' inserting anything while it is being reset.
Imports Microsoft.Office.Interop.Word
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class LLMergeWordToolbar
    ''' <summary>
    ''' The table whose records are merged; it is the default selection, and relationship lookups
    ''' match child tables against its display name.
    ''' </summary>
    Private LicenseTable As CustomTable
    Private BuyerTable As CustomTable
    Private Doc As Microsoft.Office.Interop.Word.Document
    ''' <summary>
    ''' True only while cboFields is being reset, so that cboFields_SelectedIndexChanged skips
    ''' InsertField.
    ''' </summary>
    Private DoNotInsert As Boolean
    Dim _MetadataManager As MetaDataManager

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    ''' <summary>
    ''' The tables, document and metadata manager are stored before the last selection below,
    ''' because that selection runs cboFieldType_SelectedIndexChanged, which reads them to build the
    ''' first field list.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal LicenseTable As CustomTable, ByVal BuyerTable As CustomTable, ByVal Doc As Microsoft.Office.Interop.Word.Document)
        DoNotInsert = False
        ' These store off the neccessary information to make the required lookups.

        Me.LicenseTable = LicenseTable
        Me.BuyerTable = BuyerTable
        Me.Doc = Doc
        _MetadataManager = MetadataManager
        InitializeComponent()
        'Assign the correct table selections
        cboFieldType.Items.Add(LicenseTable.DisplayName)
        cboFieldType.Items.Add(BuyerTable.DisplayName)
        cboFieldType.Items.Add("My Record")

        'Allow the users to add related information for contacts, groups, companies
        If LicenseTable.AllowedLinkToContact Then
            cboFieldType.Items.Add("Contact")
        End If

        If LicenseTable.AllowedLinkToCompany Then
            cboFieldType.Items.Add("Company")
        End If

        If LicenseTable.AllowedLinkToGroup Then
            cboFieldType.Items.Add("Group")
        End If

        'Default the table selector back to the current table
        cboFieldType.SelectedItem = LicenseTable.DisplayName

        ' Set startup screen position and Z values
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub


    Private Sub MergeWordFieldList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps the form "on top" of other form.
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' Only a Cancel result prompts. Yes lets the close go ahead, No sets e.Cancel and keeps the
    ''' form open, and any other result closes without asking.
    ''' </summary>
    Public Sub MergeWordToolbar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'If the person clicks the X, prompt close without saving
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            If MsgBox("This will discard your changes.  Are you sure you want to exit?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                Exit Sub
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when btnInsertField is clicked and inserts whatever field cboFields currently holds.
    ''' </summary>
    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertField.Click
        InsertField()
    End Sub
    ''' <summary>
    ''' The prefix comes from the chosen source, and the field's display name has spaces turned into
    ''' underscores and hyphens removed. For example, Contact with "E-Mail Address" gives
    ''' "Contact__EMail_Address". The table names are compared before the fixed labels, so a table
    ''' whose display name equals a label gets the table prefix.
    ''' </summary>
    Private Sub InsertField()

        If cboFieldType.SelectedItem.ToString = LicenseTable.DisplayName Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "License__" & CType(cboFields.SelectedItem, PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", ""))
        ElseIf cboFieldType.SelectedItem.ToString = BuyerTable.DisplayName Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Buyer__" & CType(cboFields.SelectedItem, PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", ""))
        ElseIf cboFieldType.SelectedItem.ToString = "My Record" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "My__" & CType(cboFields.SelectedItem, PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", ""))
        ElseIf cboFieldType.SelectedItem.ToString = "Contact" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Contact__" & CType(cboFields.SelectedItem, PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", ""))
        ElseIf cboFieldType.SelectedItem.ToString = "Company" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Company__" & CType(cboFields.SelectedItem, PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", ""))
        ElseIf cboFieldType.SelectedItem.ToString = "Group" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Group__" & CType(cboFields.SelectedItem, PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", ""))
        Else
            ' Any other entry is treated as a relationship field name. Every relationship whose
            ' child table is the license table and whose child field name matches inserts a field,
            ' so duplicate matches insert more than once.
            Dim LicFieldName As String
            LicFieldName = cboFieldType.SelectedItem.ToString
            For Each Rel As Relationship In MetadataManager.Relationships
                If Rel.ChildTable.DisplayName = LicenseTable.DisplayName Then
                    If Rel.ChildTableFieldName = LicFieldName Then
                        ' Here the replacements run on the joined string, so the relationship part
                        ' is cleaned too: "Sold By" with "First Name" gives "Sold_By__First_Name".
                        Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, (Rel.ChildTableFieldName & "__" & CType(cboFields.SelectedItem, PropertyDescriptor).DisplayName).Replace(" ", "_").Replace("-", ""))
                    End If
                End If
            Next

        End If
    End Sub


    Private Sub cboFieldType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFieldType.SelectedIndexChanged
        ' Shows each descriptor's DisplayName, the same property InsertField turns into the merge
        ' field name.
        cboFields.DisplayMember = "DisplayName"
        cboFields.Items.Clear()
        Dim fdList As Object = Nothing

        Select Case cboFieldType.SelectedItem.ToString
            Case LicenseTable.DisplayName
                ' Related-entity fields are left out for both the license and the buyer table.
                For Each f As Field In LicenseTable.FieldDescriptors
                    If Not f.IsRelatedEntityField Then
                        cboFields.Items.Add(f.FieldDescriptor)
                    End If
                Next
            Case BuyerTable.DisplayName
                For Each f As Field In BuyerTable.FieldDescriptors
                    If Not f.IsRelatedEntityField Then
                        cboFields.Items.Add(f.FieldDescriptor)
                    End If
                Next
            ' "My Record" and "Contact" list the same contact descriptors; only the prefix
            ' InsertField chooses differs.
            Case "My Record", "Contact"
                fdList = _MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors
            Case "Company"
                fdList = _MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors
            Case "Group"
                fdList = _MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors
            Case Else ' This is to get the field names for the child tables
                ' The fields listed are those of the parent table, with picture fields left out.
                For Each Rel As Relationship In MetadataManager.Relationships
                    If Rel.ChildTable.DisplayName = LicenseTable.DisplayName Then
                        If Rel.ChildTableFieldName = cboFieldType.SelectedItem.ToString Then
                            For Each f As Field In Rel.ParentTable.FieldDescriptors
                                If f.ACTFieldType <> MetaDataManager.FieldDataTypes.Picture Then
                                    cboFields.Items.Add(f.FieldDescriptor)
                                End If
                            Next
                        End If
                    End If
                Next
        End Select

        ' fdList stays Nothing for the table branches, so only the contact, company and group
        ' lists are added here.
        If Not fdList Is Nothing Then
            For Each fd As PropertyDescriptor In fdList
                cboFields.Items.Add(fd)
            Next
        End If

        ' No field is preselected, so choosing any field, the first included, inserts it.
        ' DoNotInsert keeps the refilling from inserting a field.
        If cboFields.Items.Count > 0 Then
            DoNotInsert = True
            cboFields.SelectedIndex = -1
            DoNotInsert = False
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Dim HelpDialog As MergeToWordHelp
        ' Shown modally with this form as owner, and disposed once it closes.
        HelpDialog = New MergeToWordHelp
        HelpDialog.ShowDialog(Me)
        HelpDialog.Dispose()
       
    End Sub


    ''' <summary>
    ''' A selection change inserts at once whenever the flag is clear, so picking a field is enough
    ''' to insert it.
    ''' </summary>
    Private Sub cboFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFields.SelectedIndexChanged
        If DoNotInsert = False Then
            InsertField()
        End If

    End Sub


End Class
