' Loads the records and the column layout for the CSEDataGrid control. RetrieveSubEntityList picks
' the entity list to show from ShowType and ParentTableName. It either reuses a ready list,
' queries the child table for a parent record, or gathers potential parent records for a child
' record, and returns the list through its ByRef argument. GetListOfColumnsToDisplay picks the
' grid columns and groups for the same ShowType, building a default column set and caching it on
' the custom table when none is stored. Both read shared control state such as ShowType,
' Relationship, CustomTable, ParentRecord and ChildRecord, which the chosen branch uses directly.
#Region "Imports Statements"

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System.ComponentModel
Imports Act.Collections
Imports Act.Data
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.ComponentModel.Core
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities
Imports Infragistics.Win.UltraWinToolbars
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.Text.RegularExpressions

Imports Act.Framework.CustomEntities
Imports WelvoVia.SystemAdmin

Imports Act.ComponentModel
Imports Act.Contacts

#End Region

Partial Public Class CSEDataGrid

    Inherits UserControl

#Region "Private Variables"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Assigns cel from ShowType and, when a child table is set, from ParentTableName. The name
    ''' tests are case-sensitive, so a parent named "contact" falls through to the ShowType checks.
    ''' If no branch applies, for example an Opportunity parent or a missing ChildTable outside the
    ''' ResultSet and CustomTable modes, cel keeps the value the caller passed in.
    ''' </summary>
    Private Sub RetrieveSubEntityList(ByRef cel As CustomEntityList(Of CustomSubEntity))
        If ShowType = ShowTypes.ResultSet Then
            ' Result-set mode reuses the list already held in CustomEntityList and runs no query.
            cel = CustomEntityList
        ElseIf ShowType = ShowTypes.CustomTable Then
            ' CustomTable mode reads rows straight from CustomTable and ignores any parent record.
            cel = CustomTable.GetRows(Nothing)
        ElseIf Not ChildTable Is Nothing Then

            ' The ParentTableName tests come before the ChildRecords and ParentRecords modes in
            ' the same chain, so a Contact, Company, Group or Opportunity parent wins over those
            ' modes.
            If ParentTableName = "Contact" Then
                ' With a UI present, the grid shows the children of ParentRecord. Without one, it
                ' uses the current user's own contact record as the parent.
                If Not MetadataManager.ActUI Is Nothing Then


                    ' Collects the IDs of child rows that point at the parent through a lookup
                    ' field, so they can be merged with the directly linked children.
                    Dim idlist As New ArrayList

                    'Get the children
                    cel = ChildTable.GetRows(CObj(ParentRecord), Nothing)
                    If Not cel Is Nothing Then
                        ' The relationship lookup runs only when there are 10000 or fewer direct
                        ' children. Larger lists are shown exactly as GetRows returned them.
                        If cel.Count <= 10000 Then

                            'Now add any records that are linked via a contact to a contact company link
                            For Each r As Relationship In MetadataManager.Relationships
                                ' Matches relationships whose child table name equals this table's
                                ' display name ignoring case and whose parent is Contact. The
                                ' field must exist because its descriptor builds the filter.
                                If r.ChildTableName.ToUpper = ChildTable.DisplayName.ToUpper And r.ParentTableName = "Contact" AndAlso Not r.ChildTableField Is Nothing Then
                                    Dim fd As Act.Framework.ComponentModel.DBFieldDescriptor = DirectCast(r.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor
                                    ' Selects child rows whose link field equals the parent ID as
                                    ' text, that is, the parent's Guid written as a string.
                                    Dim fc As New ComparisonFilterCriteria(fd, ComparisonFilterCriteria.Operation.Equals, ParentRecord.ID.ToString)
                                    Dim celL As CustomEntityList(Of CustomSubEntity) = ChildTable.GetRows(Nothing, fc)

                                    For Each cse As CustomSubEntity In celL
                                        idlist.Add(cse.ID)
                                    Next
                                End If


                            Next

                            ' The list is rebuilt only when field-linked rows were found: the
                            ' direct children's IDs are appended and both sets are fetched
                            ' together by ID. Otherwise cel stays the plain GetRows result.
                            If idlist.Count > 0 Then
                                For Each cse As CustomSubEntity In cel

                                    idlist.Add(cse.ID)
                                Next

                                ' ArrayList.ToArray(Type) turns the collected IDs into a Guid
                                ' array for the lookup by ID.
                                cel = ChildTable.Manager.GetCustomEntitiesByID(Nothing, idlist.ToArray(GetType(System.Guid)))

                            End If

                        End If
                    End If

                Else
                    'Get the current user's records.
                    cel = ChildTable.GetRows(MetadataManager.ActFwk.Contacts.GetContactsByID(Nothing, MetadataManager.ActFwk.CurrentUser.MyRecord)(0), Nothing)
                End If
            ElseIf ParentTableName = "Company" Then
                ' Company parents repeat the Contact merge, but without the UI check or the
                ' 10000-row limit.
                Dim idlist As New ArrayList

                'Get the children
                cel = ChildTable.GetRows(CObj(ParentRecord), Nothing)

                'Now add any records that are linked via a contact to a contact company link

                For Each r As Relationship In MetadataManager.Relationships
                    ' Only relationships whose parent table is Company and whose child name
                    ' matches this table add extra rows here.
                    If r.ChildTableName.ToUpper = ChildTable.DisplayName.ToUpper And r.ParentTableName = "Company" AndAlso Not r.ChildTableField Is Nothing Then
                        Dim fd As Act.Framework.ComponentModel.DBFieldDescriptor = DirectCast(r.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor
                        Dim fc As New ComparisonFilterCriteria(fd, ComparisonFilterCriteria.Operation.Equals, ParentRecord.ID.ToString)
                        Dim celL As CustomEntityList(Of CustomSubEntity) = ChildTable.GetRows(Nothing, fc)

                        For Each cse As CustomSubEntity In celL
                            idlist.Add(cse.ID)
                        Next
                    End If
                Next

                If idlist.Count > 0 Then
                    For Each cse As CustomSubEntity In cel
                        idlist.Add(cse.ID)
                    Next

                    cel = ChildTable.Manager.GetCustomEntitiesByID(Nothing, idlist.ToArray(GetType(System.Guid)))

                End If


            ElseIf ParentTableName = "Group" Then
                ' Group parents use the same merge, keyed on relationships whose parent table is
                ' Group.
                Dim idList As New ArrayList
                'Get the children
                cel = ChildTable.GetRows(CObj(ParentRecord), Nothing)

                'Now add any records that are linked via a contact to a contact company link
                For Each r As Relationship In MetadataManager.Relationships
                    If r.ChildTableName.ToUpper = ChildTable.DisplayName.ToUpper And r.ParentTableName = "Group" AndAlso Not r.ChildTableField Is Nothing Then
                        Dim fd As Act.Framework.ComponentModel.DBFieldDescriptor = DirectCast(r.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor
                        Dim fc As New ComparisonFilterCriteria(fd, ComparisonFilterCriteria.Operation.Equals, ParentRecord.ID.ToString)
                        Dim celL As CustomEntityList(Of CustomSubEntity) = ChildTable.GetRows(Nothing, fc)

                        For Each cse As CustomSubEntity In celL
                            idList.Add(cse.ID)
                        Next
                    End If
                Next

                If idList.Count > 0 Then
                    For Each cse As CustomSubEntity In cel
                        idList.Add(cse.ID)
                    Next

                    cel = ChildTable.Manager.GetCustomEntitiesByID(Nothing, idList.ToArray(GetType(System.Guid)))

                End If

            ElseIf ParentTableName = "Opportunity" Then
                ' Opportunity parents are not loaded here. Leaving the sub keeps cel exactly as it
                ' was passed in.
                Exit Sub

            ElseIf ShowType = ShowTypes.ChildRecords Then
                ' Child records are requested by the parent's ID as text. With no parent record,
                ' cel is left unchanged.
                If Not ParentRecord Is Nothing Then
                    cel = Me.Relationship.GetChildRecords(ParentRecord.ID.ToString)

                End If
            ElseIf ShowType = ShowTypes.ParentRecords Then
                If Not ChildRecord Is Nothing Then

                    Try

                        ' Gathers the IDs of every potential parent found by the link checks
                        ' below, so that one final lookup returns them all.
                        Dim lsTmp As New ArrayList()


                        ' The cast and all lookups sit inside the Try. Any exception ends the
                        ' search, and cel keeps whatever was last assigned, which may be one
                        ' intermediate list.
                        Dim cse As CustomSubEntity = DirectCast(ChildRecord, CustomSubEntity)

                        ' Each check requires both tables to allow the same kind of link, for
                        ' example contact links on both parent and child. A check that fails adds
                        ' nothing.
                        If CType(Me.Relationship.ParentTable, CustomTable).AllowedLinkToContact = True AndAlso Me.Relationship.ChildTable.AllowedLinkToContact = True Then
                            Dim cl As ContactList = cse.GetContacts()

                            If Not cl Is Nothing AndAlso cl.Count > 0 Then

                                'Only load records for the first linked contact - more is confusing
                                cel = Me.Relationship.GetPotentialParentList(cl(0))

                                ' Each potential parent's ID is kept before the next check
                                ' overwrites cel.
                                For Each s As CustomSubEntity In cel
                                    lsTmp.Add(s.ID)
                                Next
                            End If
                        End If


                        ' The company check follows the same pattern, using the first company
                        ' linked to the child record.
                        If CType(Me.Relationship.ParentTable, CustomTable).AllowedLinkToCompany = True AndAlso Me.Relationship.ChildTable.AllowedLinkToCompany = True Then

                            Dim cl As CompanyList = cse.GetCompanies()
                            If Not cl Is Nothing AndAlso cl.Count > 0 Then

                                'Only load records for the first linked company - more is confusing
                                cel = Me.Relationship.GetPotentialParentList(cl(0))

                                For Each s As CustomSubEntity In cel
                                    lsTmp.Add(s.ID)
                                Next

                            End If
                        End If

                        ' The group check likewise uses only the first linked group.
                        If CType(Me.Relationship.ParentTable, CustomTable).AllowedLinkToGroup = True AndAlso Me.Relationship.ChildTable.AllowedLinkToGroup = True Then


                            Dim cl As GroupList = cse.GetGroups()

                            If Not cl Is Nothing AndAlso cl.Count > 0 Then

                                'Only load records for the first linked group - more is confusing
                                cel = Me.Relationship.GetPotentialParentList(cl(0))

                                For Each s As CustomSubEntity In cel
                                    lsTmp.Add(s.ID)
                                Next
                            End If
                        End If


                        ' This cross check covers a parent table that links to companies and a
                        ' child that links to contacts. It uses the company of the first linked
                        ' contact and is skipped when that contact has no company (Guid.Empty).
                        If CType(Me.Relationship.ParentTable, CustomTable).AllowedLinkToCompany = True AndAlso Me.Relationship.ChildTable.AllowedLinkToContact = True Then

                            Dim cl As ContactList = cse.GetContacts()
                            If Not cl Is Nothing AndAlso cl.Count > 0 Then

                                'Only load the active contact's company
                                If cl(0).CompanyID <> Guid.Empty Then

                                    ' Takes the first company returned for that company ID.
                                    Dim company As Act.Framework.Companies.Company = MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, cl(0).CompanyID)(0)
                                    cel = Me.Relationship.GetPotentialParentList(company)

                                    For Each s As CustomSubEntity In cel
                                        lsTmp.Add(s.ID)
                                    Next
                                End If

                            End If

                        End If

                        ' Replaces the intermediate lists with the parent table's records for all
                        ' gathered IDs. An ID found by several checks is passed more than once.
                        cel = CType(Me.Relationship.ParentTable, CustomTable).Manager.GetCustomEntitiesByID(Nothing, lsTmp.ToArray(GetType(Guid)))

                    Catch ex As Exception
                    End Try
                End If
            End If
        End If 'Child table is not nothing
    End Sub

    ''' <summary>
    ''' The Columns parameter hides the field of the same name, while Groups is assigned to the
    ''' field directly. ct is set for ChildRecords, ParentRecords, ResultSet and CustomTable.
    ''' </summary>
    Private Sub GetListOfColumnsToDisplay(ByRef Columns As List(Of GridColumn))

        ' ct records which table the fallback at the end reads its field descriptors from.
        Dim ct As CustomTable = Nothing


        ' Child and parent modes take the columns and groups stored on the relationship for that
        ' side.
        If ShowType = ShowTypes.ChildRecords Then
            Columns = Me.Relationship.ChildGridColumns
            ct = Me.Relationship.ChildTable
            Groups = Me.Relationship.ChildGridGroups

        ElseIf ShowType = ShowTypes.ParentRecords Then
            Columns = Me.Relationship.ParentGridColumns
            ct = CType(Me.Relationship.ParentTable, CustomTable)
            Groups = Me.Relationship.ParentGridGroups

        ElseIf ShowType = ShowTypes.ResultSet Then
            ct = CustomTable
            ' With no saved columns, a default set is built from the field descriptors and saved
            ' back on CustomTable, so later calls reuse it.
            If CustomTable.GridColumns Is Nothing OrElse CustomTable.GridColumns.Count = 0 Then
                Columns = New List(Of GridColumn)

                Dim ii As Integer = 0
                For i As Integer = 0 To CustomTable.FieldDescriptors.Count - 1
                    ' The pattern is case-sensitive and matches anywhere in the name. A name such
                    ' as CREATEDATE is skipped, while a lowercase name passes.
                    Dim exp As New Regex("(CREATE|EDIT|PRIVATE)")
                    If Not exp.IsMatch(CustomTable.FieldDescriptors(i).Name) Then
                        Dim gc As New GridColumn(CustomTable.FieldDescriptors(i))
                        Columns.Add(gc)
                        ' ii counts only the columns actually added, not the descriptors examined.
                        ii = ii + 1
                    End If

                    ' Stops once 12 columns are added. For example, with 20 descriptors where 3 of
                    ' the first 15 are skipped, the loop ends at index 14.
                    If ii >= 12 Then Exit For

                Next

                CustomTable.GridColumns = Columns

            Else

                Columns = CustomTable.GridColumns

            End If

            Groups = CustomTable.GridGroups

        ElseIf ShowType = ShowTypes.CustomTable Then
            ct = CustomTable

            If CustomTable.GridColumns Is Nothing OrElse CustomTable.GridColumns.Count = 0 Then
                Columns = New List(Of GridColumn)

                ' CustomTable mode seeds the columns from the table's default field list, with no
                ' count limit, and caches them the same way.
                For Each f As Field In CustomTable.GetDefaultFieldList
                    Dim gc As New GridColumn(f)
                    Columns.Add(gc)
                Next
                CustomTable.GridColumns = Columns
            Else

                Columns = CustomTable.GridColumns

            End If
            Groups = CustomTable.GridGroups
        End If

        ' Last resort when the chosen source gave no columns: use up to the first six descriptors
        ' of ct. With 3 descriptors, Math.Min(5, 2) gives indexes 0 to 2. With 20 it gives 0 to 5.
        ' With none, the range 0 to -1 is empty.
        If Columns Is Nothing OrElse Columns.Count = 0 Then
            Columns = New List(Of GridColumn)
            For i As Integer = 0 To Math.Min(5, ct.FieldDescriptors.Count - 1)
                Dim gc As New GridColumn(ct.FieldDescriptors(i))
                Columns.Add(gc)
            Next
        End If

    End Sub
#End Region

End Class
