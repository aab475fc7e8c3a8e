' A topmost field picker that inserts Word mail merge fields for one ACT entity into the given
' Word document. The constructor fills cboFieldType with the entity itself and "My Record". For
' custom entities it also adds the allowed Contact, Company and Group links and the relationship
' names. Picking a type refills cboFields with that source's field descriptors. Choosing a field,
' or clicking btnInsertField, calls InsertField, which adds a merge field named from a source
' prefix and the field's display name at the current Word selection. DoNotInsert keeps list
' refills from writing to the document.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Act.Framework
Imports System.ComponentModel
Imports System.Security.Principal
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinToolTip
Imports Infragistics.Win

Public Class MergeWordToolbar

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            ' Metadata is reached through the entity, so Entity must be assigned before any member
            ' uses this property.
            Return Entity.ATM.MetadataManager
        End Get
    End Property

    Private Entity As ACTEntity
    Private Doc As Word.Document
    ''' <summary>
    ''' While True, cboFields_SelectedIndexChanged skips inserting; it is set only around
    ''' programmatic selection changes.
    ''' </summary>
    Dim DoNotInsert As Boolean = False

    Public Sub New(ByVal Entity As ACTEntity, ByVal Doc As Word.Document)
        Me.Entity = Entity
        Me.Doc = Doc

        InitializeComponent()
        Me.cboFieldType.Items.Add(Entity.DisplayName)

        Me.cboFieldType.Items.Add("My Record")
        If Entity.EntityType = MetaDataManager.EntityTypes.CustomEntity Then
            With CType(Entity, CustomTable)
                If .AllowedLinkToContact Then Me.cboFieldType.Items.Add("Contact")
                If .AllowedLinkToCompany Then Me.cboFieldType.Items.Add("Company")
                If .AllowedLinkToGroup Then Me.cboFieldType.Items.Add("Group")
            End With
            For Each Relate As Relationship In MetadataManager.Relationships
                ' Relationships whose child-side field name is "N/A" get no entry and so cannot be
                ' chosen as a merge source.
                If Relate.ChildTable.DisplayName = Entity.DisplayName AndAlso Relate.ChildTableFieldName <> "N/A" Then
                    Me.cboFieldType.Items.Add(Relate.ChildTableFieldName)
                End If
            Next
        End If

        ' Selecting the entity raises cboFieldType_SelectedIndexChanged, which fills cboFields
        ' with the entity's own fields before the form is shown.
        cboFieldType.SelectedItem = Entity.DisplayName

        Me.StartPosition = FormStartPosition.CenterScreen

        ' Keeps the picker above the Word window so fields can be chosen while the document is
        ' being edited.
        Me.TopMost = True

    End Sub

    Private Sub MergeWordFieldList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.TopMost = True

    End Sub

    Public Sub MergeWordToolbar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing


        ' Only a Cancel result prompts. Answering No sets e.Cancel and keeps the form open; Yes
        ' lets it close.
        If Me.DialogResult = DialogResult.Cancel Then

            If MsgBox("This will discard your changes.  Are you sure you want to exit?", _
                    MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Else
                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub lstFields_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertField.Click
        Me.InsertField()

    End Sub

    ''' <summary>
    ''' Needs a PropertyDescriptor selected in cboFields. The prefix comes from the chosen source,
    ''' and the display name has spaces and "&amp;" turned into "_" and "-" and "/" removed. For
    ''' example, "Home Phone/Fax" on the entity gives "Primary__Home_PhoneFax".
    ''' </summary>
    Private Sub InsertField()

        If cboFieldType.SelectedItem.ToString = Entity.DisplayName Then

            ' The field goes in at the active window's selection range, so it lands wherever the
            ' Word cursor currently is.
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Primary__" & DirectCast(cboFields.SelectedItem, System.ComponentModel.PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", ""))

        ElseIf cboFieldType.SelectedItem.ToString = "My Record" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "My__" & DirectCast(cboFields.SelectedItem, System.ComponentModel.PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", ""))

        ElseIf cboFieldType.SelectedItem.ToString = "Contact" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Contact__" & DirectCast(cboFields.SelectedItem, System.ComponentModel.PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", ""))

        ElseIf cboFieldType.SelectedItem.ToString = "Company" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Company__" & DirectCast(cboFields.SelectedItem, System.ComponentModel.PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", ""))

        ElseIf cboFieldType.SelectedItem.ToString = "Group" Then
            Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, "Group__" & DirectCast(cboFields.SelectedItem, System.ComponentModel.PropertyDescriptor).DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", ""))

        Else
            ' Any other label is a relationship name. The whole name, prefix included, is
            ' sanitized here, so "Sales Rep" with field "E-mail" becomes "Sales_Rep__Email". A
            ' field is added for each relationship whose child table and field name both match.
            Dim selectedlabel As String
            selectedlabel = CStr(cboFieldType.SelectedItem.ToString)

            For Each Relate As Relationship In MetadataManager.Relationships
                If Relate.ChildTable.DisplayName = Entity.DisplayName Then
                    If Relate.ChildTableFieldName = selectedlabel Then

                        Doc.MailMerge.Fields.Add(Doc.ActiveWindow.Selection.Range, (Relate.ChildTableFieldName & "__" & DirectCast(cboFields.SelectedItem, System.ComponentModel.PropertyDescriptor).DisplayName).Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", ""))


                    End If
                End If
            Next
        End If

    End Sub

    Private Sub cboFieldType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFieldType.SelectedIndexChanged

        Me.cboFields.DisplayMember = "DisplayName"

        ' Clearing first makes the list hold only the newly chosen source's fields.
        Me.cboFields.Items.Clear()


        Dim CustomFieldCollection As Object = Nothing

        Select Case Me.cboFieldType.SelectedItem.ToString
            ' The entity case is tested first, so it takes precedence over the fixed labels that
            ' follow. Fields that belong to related entities are left out.
            Case Me.Entity.DisplayName
                For Each ACTFld As Field In Me.Entity.FieldDescriptors
                    If Not ACTFld.IsRelatedEntityField Then
                        Me.cboFields.Items.Add(ACTFld.FieldDescriptor)
                    End If
                Next
            ' "My Record" and "Contact" both list contact fields, and InsertField tells them apart
            ' only by the "My__" or "Contact__" prefix.
            Case "My Record", "Contact"
                CustomFieldCollection = Me.MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors()
            Case "Company"
                CustomFieldCollection = Me.MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors
            Case "Group"
                CustomFieldCollection = Me.MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors()
            ' Lists the parent table's fields for the matching relationship, leaving out picture
            ' fields and related-entity fields.
            Case Else
                For Each Relate As Relationship In Me.MetadataManager.Relationships
                    If Relate.ChildTable.DisplayName = Me.Entity.DisplayName Then
                        If Relate.ChildTableFieldName = Me.cboFieldType.SelectedItem.ToString Then
                            Dim ACTEnt As ACTEntity = Relate.ParentTable
                            For Each Fld As Field In ACTEnt.FieldDescriptors
                                If Fld.ACTFieldType <> MetaDataManager.FieldDataTypes.Picture AndAlso Not Fld.IsRelatedEntityField Then
                                    Me.cboFields.Items.Add(Fld.FieldDescriptor)
                                End If
                            Next
                        End If
                    End If
                Next
        End Select

        ' The branch that lists the entity's own fields and the relationship branch fill cboFields
        ' directly and leave this Nothing. Only the contact, company and group lookups go through
        ' here.
        If Not CustomFieldCollection Is Nothing Then

            For Each PropDesc As PropertyDescriptor In CustomFieldCollection
                Me.cboFields.Items.Add(PropDesc)
            Next

        End If

        If Me.cboFields.Items.Count > 0 Then
            Me.DoNotInsert = True
            ' No field is preselected, so choosing any field, the first included, raises
            ' cboFields_SelectedIndexChanged and inserts it. The DoNotInsert flag suppresses any
            ' insert here, so refilling the list never writes into the document.
            Me.cboFields.SelectedIndex = -1
            Me.DoNotInsert = False
        End If

     End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Shown modally over the toolbar and disposed when it closes.
        Using frm As MergeToWordHelp = New MergeToWordHelp
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Fires on every user choice, so choosing a field inserts it at once.
    ''' </summary>
    Private Sub cboFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFields.SelectedIndexChanged
        If Not DoNotInsert Then
            InsertField()
        End If
    End Sub

End Class
