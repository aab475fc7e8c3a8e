''' <summary>
''' The relationships of a custom table: a parent (a main entity or another custom table), the key
''' field of this table that holds the parent record's ID ("NOT USED" links to contacts, companies
''' and groups the ACT! way), the parent field shown for it and the screen its records open in.
''' </summary>
Public Class DefineRelationships
    Private ReadOnly MetadataManager As MetaDataManager
    Private Table As CustomTable

    ''' <summary>
    ''' Table stays Nothing until SetTable runs, and every handler below reads it.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        Me.ShowCancelButton = False
    End Sub

    ''' <summary>Lists the relationships of the table with this name and what a new one can use.</summary>
    Public Sub SetTable(ByVal Name As String)
        ' SetTable rebuilds every list from scratch; the add handler calls it again so that a key
        ' field just used drops out of cboKeyField.
        Table = MetadataManager.CTM.CustomTable(Name)
        cboParent.Items.Clear()
        ' These four must stay first and in this order: the add handler treats indexes 0 to 3 as
        ' ACT! entities and parses their text with Enum.Parse, so each must match a EntityTypes
        ' member name.
        cboParent.Items.AddRange({"Contact", "Company", "Group", "Opportunity"})
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            ' The table itself is left out, so it cannot be chosen as its own parent.
            If t IsNot Table Then cboParent.Items.Add(t.Name)
        Next
        cboKeyField.Items.Clear()
        cboKeyField.Items.Add("NOT USED")
        For Each f As Field In Table.FieldDescriptors
            ' Only Character fields that exist and have no relationship yet are offered, so one
            ' key field serves at most one relationship.
            If f.Field IsNot Nothing AndAlso f.Relationship Is Nothing AndAlso f.ACTFieldType = MetaDataManager.FieldDataTypes.Character Then cboKeyField.Items.Add(f.DisplayName)
        Next
        cboScreen.Items.Clear()
        For Each s As Layout.Screen In Table.Screens
            cboScreen.Items.Add(s.Name)
        Next
        ListRelationships()
    End Sub

    Private Sub ListRelationships()
        ' DisplayMember shows RelationshipName while the items stay Relationship objects, which
        ' the Relationship property casts back.
        lstRelationships.DisplayMember = "RelationshipName"
        lstRelationships.Items.Clear()
        For Each r As Relationship In Table.Relationships
            lstRelationships.Items.Add(r)
        Next
    End Sub

    Private ReadOnly Property Relationship As Relationship
        Get
            Return CType(lstRelationships.SelectedItem, Relationship)
        End Get
    End Property

    Private Sub cboParent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboParent.SelectedIndexChanged
        cboDisplayField.Items.Clear()
        Dim parent As ACTEntity = MetadataManager.ATM.ACTEntity(CStr(cboParent.SelectedItem))
        If parent Is Nothing Then Return
        For Each f As Field In parent.FieldDescriptors
            ' Related-entity fields, blank names and repeated display names are skipped, so each
            ' name appears once.
            If Not f.IsRelatedEntityField AndAlso f.DisplayName <> "" AndAlso Not cboDisplayField.Items.Contains(f.DisplayName) Then cboDisplayField.Items.Add(f.DisplayName)
        Next
    End Sub

    Private Sub lstRelationships_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRelationships.SelectedIndexChanged
        If Relationship Is Nothing Then Return
        txtName.Text = Relationship.RelationshipName
        ' Setting the parent fires cboParent_SelectedIndexChanged, which refills cboDisplayField;
        ' the display field must therefore be set after this line.
        cboParent.SelectedItem = Relationship.ParentTableName
        cboKeyField.Text = Relationship.ChildTableFieldName
        cboDisplayField.Text = If(Relationship.ParentTableDisplayField Is Nothing, "", Relationship.DisplayField)
        cboScreen.Text = Relationship.ScreenName
    End Sub

    Private Sub lnkAddRelationship_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAddRelationship.LinkClicked
        ' The first four parents are ACT!'s entities, the others custom tables.
        Dim ParentType As MetaDataManager.EntityTypes = MetaDataManager.EntityTypes.CustomEntity
        If cboParent.SelectedIndex < 0 Then Return
        If cboParent.SelectedIndex < 4 Then ParentType = CType([Enum].Parse(GetType(MetaDataManager.EntityTypes), CStr(cboParent.SelectedItem)), MetaDataManager.EntityTypes)
        ' With no name typed, parent "Company" and table "Invoices" give "Company - Invoices".
        Dim Name As String = If(txtName.Text = "", cboParent.SelectedItem & " - " & Table.Name, txtName.Text)
        Dim r As Relationship = MetadataManager.CreateNewRelationship(Name, ParentType, CStr(cboParent.SelectedItem), Table.Name, cboKeyField.Text, cboDisplayField.Text, cboScreen.Text)
        If r IsNot Nothing Then
            SetTable(Table.Name)
            ' Selecting the new item fires the list's selection handler, which loads it into the
            ' editors.
            lstRelationships.SelectedItem = r
        End If
    End Sub

    Private Sub lnkSaveRelationship_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSaveRelationship.LinkClicked
        If Relationship Is Nothing Then Return
        ' Only name, display field and screen can change; parent and key field stay as created.
        MetadataManager.ModifyRelationship(Relationship, txtName.Text, cboDisplayField.Text, cboScreen.Text)
        ' Clearing the items also clears the selection, so nothing is selected after a save.
        ListRelationships()
    End Sub

    Private Sub lnkDeleteRelationship_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeleteRelationship.LinkClicked
        If Relationship Is Nothing Then Return
        MetadataManager.DeleteRelationship(Relationship)
        ListRelationships()
    End Sub
End Class
