Imports Act.Framework.CustomEntities

''' <summary>
''' Picks one record: a contact (of the parent record's companies, else any), an opportunity, an activity, or
''' a parent record of a relationship (shown by the relationship's display field).
''' </summary>
Public Class LookupForm
    Private ReadOnly MetadataManager As MetaDataManager
    ''' <summary>
    ''' ShowType decides which kind of record the load event lists. A value matching no case leaves
    ''' the list empty.
    ''' </summary>
    Private ReadOnly ShowType As CSEDataGrid.ShowTypes
    Private ReadOnly Relationship As Relationship
    Private ReadOnly Record As CustomSubEntity

    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal ShowType As CSEDataGrid.ShowTypes)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        Me.ShowType = ShowType
    End Sub

    ''' <summary>
    ''' Relationship is set only by this constructor. ParentRecords mode reads it, so that mode
    ''' needs this constructor.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal Relationship As Relationship, ByVal Record As CustomSubEntity, ByVal ShowType As CSEDataGrid.ShowTypes)
        Me.New(MetadataManager, ShowType)
        Me.Relationship = Relationship
        Me.Record = Record
    End Sub

    ''' <summary>
    ''' Must be set before the form loads. In Contacts mode it narrows the list to the contacts of
    ''' the parent record's companies.
    ''' </summary>
    Public Property ParentRecord As Object
    ''' <summary>
    ''' Holds the list item selected when OK is pressed, or Nothing if none was selected.
    ''' </summary>
    Public Property SelectedItem As Object

    Private Sub LookupForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim fwk As Act.Framework.ActFramework = MetadataManager.ActFwk
        Select Case ShowType
            Case CSEDataGrid.ShowTypes.Contacts
                ' If ParentRecord is a custom record whose company list is not null, only those
                ' companies' contacts are listed, and none if the list is empty. Otherwise every
                ' contact is listed.
                Dim parent As CustomSubEntity = TryCast(ParentRecord, CustomSubEntity)
                If parent IsNot Nothing AndAlso parent.GetCompanies(Nothing) IsNot Nothing Then
                    For Each c As Act.Framework.Companies.Company In parent.GetCompanies(Nothing)
                        lstRecords.Items.AddRange(c.GetContacts(Nothing).Cast(Of Object).ToArray)
                    Next
                Else
                    lstRecords.Items.AddRange(fwk.Contacts.GetContacts(Nothing).Cast(Of Object).ToArray)
                End If
            Case CSEDataGrid.ShowTypes.Opportunities
                ' Casting Nothing to SortCriteria() binds the call to the overload that takes sort
                ' criteria.
                lstRecords.Items.AddRange(fwk.Opportunities.GetOpportunities(CType(Nothing, Act.Shared.Collections.SortCriteria())).Cast(Of Object).ToArray)
            Case CSEDataGrid.ShowTypes.Activities
                ' The range from Date.MinValue to Date.MaxValue spans every date, so no activity
                ' is excluded by date.
                lstRecords.Items.AddRange(fwk.Activities.GetActivityList(Nothing, Nothing, Date.MinValue, Date.MaxValue).Cast(Of Object).ToArray)
            Case CSEDataGrid.ShowTypes.ParentRecords
                ' A parent table that is not a CustomTable leaves the list empty.
                Dim parentTable As CustomTable = TryCast(Relationship.ParentTable, CustomTable)
                If parentTable IsNot Nothing Then lstRecords.Items.AddRange(parentTable.GetRows(Nothing).Cast(Of Object).ToArray)
        End Select
    End Sub

    ''' <summary>A contact by its name, an opportunity by its name, an activity by its regarding, a parent record by the relationship's display field.</summary>
    Private Sub lstRecords_Format(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles lstRecords.Format
        ' An item matching none of these cases, or a relationship without a display field, keeps
        ' its default text.
        If TypeOf e.ListItem Is Act.Framework.Contacts.Contact Then
            e.Value = CType(e.ListItem, Act.Framework.Contacts.Contact).FullName
        ElseIf TypeOf e.ListItem Is Act.Framework.Opportunities.Opportunity Then
            e.Value = Convert.ToString(CType(e.ListItem, Act.Framework.Opportunities.Opportunity).Fields("TBL_OPPORTUNITY.NAME", True))
        ElseIf TypeOf e.ListItem Is Act.Framework.Activities.Activity Then
            e.Value = CType(e.ListItem, Act.Framework.Activities.Activity).Regarding
        ElseIf Relationship IsNot Nothing AndAlso Relationship.ParentTableDisplayField IsNot Nothing Then
            e.Value = Convert.ToString(Relationship.ParentTableDisplayField.GetValue(e.ListItem))
        End If
    End Sub

    Private Sub lstRecords_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstRecords.DoubleClick
        ' Double-clicking with an item selected acts as OK. A double-click with nothing selected
        ' does nothing.
        If lstRecords.SelectedItem IsNot Nothing Then btnOK_Click(sender, e)
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The selection is stored before the base handler runs, so the caller can read it after
        ' the dialog closes.
        SelectedItem = lstRecords.SelectedItem
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
