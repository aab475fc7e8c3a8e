' Describes a link between a parent table, either a built-in entity or a custom table, and a child
' custom table, and fetches records across that link in both directions. A relationship is built
' from explicit values or read from a Relationship XML element by Deserialize; Serialize writes
' the same attributes back. When ChildTableField is set, the child row stores the parent's ID in
' that field and lookups filter on it. When it is Nothing, lookups go through the framework's own
' entity associations instead. Tables, fields and screens are looked up through MetadataManager on
' each access rather than cached, and per-user grid columns and groups are kept in lazily created
' lists.
Imports Act.Framework.Interfaces
Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports System.ComponentModel
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.Opportunities
Imports Act.Framework.Activities
Imports Act.Framework.Enums
Imports System.Linq
Imports System.Reflection

Public Class Relationship

#Region " Private Data "
    ''' <summary>
    ''' Source for every table, field and screen lookup; the Boolean constructor leaves it Nothing,
    ''' so only name-based members such as RelationshipName and ToString work on those instances.
    ''' </summary>
    Private _MetadataManager As MetaDataManager
    Private _Name As String
    Private _ParentTableName As String
    Private _ChildTableName As String
    ''' <summary>
    ''' Child-table field holding the parent record's ID; Nothing means the link is an entity
    ''' association, which selects the GetCustomSubEntities and GetContacts-style branches below.
    ''' </summary>
    Private _ChildTableField As Field
    ''' <summary>
    ''' Parent field shown for the link; Deserialize resolves it by name first and then by display
    ''' name.
    ''' </summary>
    Private _ParentTableDisplayField As Field
    Private _ScreenName As String
    Private _ShowLayoutTab As Boolean

    'Personal List values
    Private _ChildGridColumns As List(Of GridColumn)
    Private _ParentGridColumns As List(Of GridColumn)
    Private _ChildGridGroups As List(Of GridColumn)
    Private _ParentGridGroups As List(Of GridColumn)

    Private _CurrentFilter As String
    Private _GridFilter As String
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The reader must be positioned on a Relationship element, otherwise every field stays unset.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal reader As System.Xml.XmlReader)
        _MetadataManager = MetadataManager
        ' The manager is assigned first because Deserialize resolves ChildTable and the parent
        ' fields through it.
        Deserialize(reader)
    End Sub

    ''' <summary>
    ''' Field-based link; ChildTableField must not be Nothing because it is dereferenced to register
    ''' the back-reference.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal Name As String, ByVal ParentTableName As String, ByVal ChildTableName As String, ByVal ChildTableField As Field, ByVal ParentTableDisplayField As Field, ByVal ScreenName As String)
        _MetadataManager = MetadataManager
        _Name = Name
        _ParentTableName = ParentTableName
        _ChildTableName = ChildTableName
        _ChildTableField = ChildTableField
        _ParentTableDisplayField = ParentTableDisplayField
        _ScreenName = ScreenName

        ' Gives the field a back-reference to this relationship, as Deserialize also does after
        ' resolving the field.
        _ChildTableField.Relationship = Me
    End Sub

    ''' <summary>
    ''' Association-based link: ChildTableField stays Nothing, so record lookups use the framework's
    ''' entity links rather than an ID filter.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal Name As String, ByVal ParentTableName As String, ByVal ChildTableName As String, ByVal ParentTableDisplayField As Field, ByVal ScreenName As String)
        _MetadataManager = MetadataManager
        _Name = Name
        _ParentTableName = ParentTableName
        _ChildTableName = ChildTableName
        _ParentTableDisplayField = ParentTableDisplayField
        _ScreenName = ScreenName
    End Sub

    ''' <summary>
    ''' The argument is ignored; only the name is set and no manager is attached.
    ''' </summary>
    Public Sub New(ByVal IsEmpty As Boolean)
        RelationshipName = "Non"
    End Sub
#End Region

    Public ReadOnly Property MetadataManager As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

#Region " Personal Settings "

    ''' <summary>
    ''' Created on first read; callers add groups directly to the returned list.
    ''' </summary>
    Public ReadOnly Property ChildGridGroups() As List(Of GridColumn)
        Get
            If _ChildGridGroups Is Nothing Then
                _ChildGridGroups = New List(Of GridColumn)
            End If
            Return _ChildGridGroups
        End Get
    End Property

    Public ReadOnly Property ParentGridGroups() As List(Of GridColumn)
        Get
            If _ParentGridGroups Is Nothing Then
                _ParentGridGroups = New List(Of GridColumn)
            End If
            Return _ParentGridGroups
        End Get
    End Property

    ''' <summary>
    ''' Lists are cleared in place rather than replaced, so callers holding a reference see them
    ''' emptied. Afterwards ChildGridColumns rebuilds its defaults on the next read because it
    ''' treats an empty list as unset, while ParentGridColumns stays empty because it checks only
    ''' for Nothing.
    ''' </summary>
    Public Sub ClearAllPersonalSettings()
        If _ChildGridColumns IsNot Nothing Then
            _ChildGridColumns.Clear()
        End If

        If _ParentGridColumns IsNot Nothing Then
            _ParentGridColumns.Clear()
        End If

        If _ChildGridGroups IsNot Nothing Then
            _ChildGridGroups.Clear()
        End If

        If _ParentGridGroups IsNot Nothing Then
            _ParentGridGroups.Clear()
        End If

        ' A filter that was never set stays Nothing; a set filter becomes "".
        If _GridFilter IsNot Nothing Then
            _GridFilter = ""
        End If
    End Sub

    ''' <summary>
    ''' Adding before the first read means the default columns are never filled in, since the getter
    ''' rebuilds only when the list is empty.
    ''' </summary>
    Public Sub AddChildGridColumn(ByVal gc As GridColumn)
        If _ChildGridColumns Is Nothing Then
            _ChildGridColumns = New List(Of GridColumn)
        End If
        _ChildGridColumns.Add(gc)
    End Sub

    Public Sub AddParentGridColumn(ByVal gc As GridColumn)
        If _ParentGridColumns Is Nothing Then
            _ParentGridColumns = New List(Of GridColumn)
        End If
        _ParentGridColumns.Add(gc)
    End Sub

    Public ReadOnly Property ChildGridColumns() As List(Of GridColumn)
        Get
            ' An empty list counts as unset and is rebuilt from the child table's default field
            ' list on every read. If ChildTable is Nothing, an empty list is returned and rebuilt
            ' again next time.
            If _ChildGridColumns Is Nothing OrElse _ChildGridColumns.Count = 0 Then
                _ChildGridColumns = New List(Of GridColumn)
                If ChildTable IsNot Nothing Then
                    For Each f As Field In ChildTable.GetDefaultFieldList()
                        Dim gc As New GridColumn(f)
                        _ChildGridColumns.Add(gc)
                    Next
                End If
            End If
            Return _ChildGridColumns
        End Get

    End Property

    Public ReadOnly Property ParentGridColumns() As List(Of GridColumn)
        Get
            ' Only a Nothing list triggers the defaults; a list emptied by
            ' ClearAllPersonalSettings is returned empty.
            If _ParentGridColumns Is Nothing Then
                _ParentGridColumns = New List(Of GridColumn)
                If ParentTable IsNot Nothing Then
                    For Each f As Field In ParentTable.GetDefaultFieldList()
                        Dim gc As New GridColumn(f)
                        _ParentGridColumns.Add(gc)
                    Next
                End If
            End If
            Return _ParentGridColumns
        End Get

    End Property
#End Region

#Region " Properties "

    Public Property ShowLayoutTab() As Boolean
        Get
            Return _ShowLayoutTab
        End Get
        Set(ByVal value As Boolean)
            _ShowLayoutTab = value
        End Set
    End Property

    ''' <summary>
    ''' The six built-in names map to their entries in MetadataManager.ATM. Any other name is
    ''' treated as a custom table, and a lookup failure returns Nothing instead of raising.
    ''' Deserialize uses this to test whether the parent table can be resolved.
    ''' </summary>
    Public Function GetEntityManager(ByVal TableName As String) As ACTEntity
        Select Case TableName
            Case "Contact"
                Return MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
            Case "Company"
                Return MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
            Case "Group"
                Return MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
            Case "Activity"
                Return MetadataManager.ATM(MetaDataManager.EntityTypes.Activity)
            Case "Opportunity"
                Return MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity)
            Case "History"
                Return MetadataManager.ATM(MetaDataManager.EntityTypes.History)
            Case Else
                Try
                    Return MetadataManager.CTM.CustomTable(TableName)
                Catch ex As Exception
                    Return Nothing
                End Try
        End Select
    End Function

    Public Property RelationshipName() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Spaces become underscores and hyphens are dropped, e.g. "Order Line-Items" gives
    ''' "Order_LineItems"; RelationshipName must be set.
    ''' </summary>
    Public ReadOnly Property RelationshipNameClean() As String
        Get
            Return RelationshipName.Replace(" ", "_").Replace("-", "")
        End Get
    End Property

    Public ReadOnly Property ParentTableName() As String
        Get
            Return _ParentTableName
        End Get

    End Property

    ''' <summary>
    ''' Unlike GetEntityManager, a failed custom-table lookup here is not caught.
    ''' </summary>
    Public ReadOnly Property ParentTable() As ACTEntity
        Get
            ' Enum.Parse needs these names to match EntityTypes members exactly.
            If ParentTableName = "Contact" OrElse ParentTableName = "Company" OrElse ParentTableName = "Group" OrElse ParentTableName = "Activity" OrElse ParentTableName = "Opportunity" OrElse ParentTableName = "History" Then
                Return MetadataManager.ATM(CType([Enum].Parse(GetType(MetaDataManager.EntityTypes), ParentTableName), MetaDataManager.EntityTypes))
            Else
                Return MetadataManager.CTM.CustomTable(ParentTableName)
            End If
        End Get
    End Property

    Public ReadOnly Property ChildTableName() As String
        Get
            Return _ChildTableName
        End Get

    End Property

    ''' <summary>
    ''' Always a custom-table lookup by name, repeated on every access.
    ''' </summary>
    Public ReadOnly Property ChildTable() As CustomTable
        Get
            Return MetadataManager.CTM.CustomTable(ChildTableName)
        End Get
    End Property

    Public Property ChildTableField() As Field
        Get
            Return _ChildTableField
        End Get
        Set(ByVal value As Field)
            _ChildTableField = value
        End Set
    End Property

    ''' <summary>
    ''' Association-based relationships have no child field, so they report "N/A".
    ''' </summary>
    Public ReadOnly Property ChildTableFieldName() As String
        Get
            If ChildTableField IsNot Nothing Then
                Return ChildTableField.DisplayName
            Else
                Return "N/A"
            End If
        End Get
    End Property

    Public Property GridFilter() As String
        Get
            Return _GridFilter
        End Get
        Set(ByVal value As String)
            _GridFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Returns "" when the stored name is unset or no longer a key in LayoutManager.Screens.
    ''' Serialize writes this getter's value, so a screen that has gone is saved as "".
    ''' </summary>
    Public Property ScreenName As String
        Get
            If _ScreenName IsNot Nothing AndAlso MetadataManager.LayoutManager.Screens.ContainsKey(_ScreenName) Then
                Return _ScreenName
            Else
                Return ""
            End If

        End Get
        Set(value As String)
            _ScreenName = value
        End Set
    End Property

    ''' <summary>
    ''' The ScreenName getter never returns Nothing, so the outer check always passes. A name that
    ''' is not a key in Screens falls back to the child table's first screen, and the result is
    ''' Nothing when the child table has no screens.
    ''' </summary>
    Public ReadOnly Property Screen As Layout.Screen
        Get
            If ScreenName IsNot Nothing Then
                If MetadataManager.LayoutManager.Screens.ContainsKey(ScreenName) Then
                    Return MetadataManager.LayoutManager.Screens(ScreenName)
                Else
                    If ChildTable IsNot Nothing AndAlso ChildTable.Screens IsNot Nothing AndAlso ChildTable.Screens.Count > 0 Then
                        Return ChildTable.Screens(0)
                    End If
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ParentTableDisplayField As Field
        Get
            Return _ParentTableDisplayField
        End Get
    End Property

    Public Sub SetParentTableDisplayField(ByVal value As Field)
        _ParentTableDisplayField = value
    End Sub

    ''' <summary>
    ''' Requires ParentTableDisplayField to be set.
    ''' </summary>
    Public ReadOnly Property DisplayField As String
        Get
            Return ParentTableDisplayField.DisplayName
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Results are sorted by CREATE_DATE ascending, so the child table must have that field. With a
    ''' child field, rows are filtered on that field equal to ParentTableID. Without one, the parent
    ''' entity fetched by ID supplies its linked sub-entities, and errors there are swallowed. The
    ''' result is Nothing when the child table is not found.
    ''' </summary>
    Public Function GetChildRecords(ByVal ParentTableID As String) As CustomEntityList(Of CustomSubEntity)
        Dim t As CustomTable = MetadataManager.CTM.CustomTable(ChildTableName)
        If t IsNot Nothing AndAlso ChildTableField IsNot Nothing Then
            Dim CreateDate As Field = t.GetField("CREATE_DATE")
            ' The filter is built on the framework descriptor wrapped inside ACTFieldDescriptor.
            Dim cfc As New ComparisonFilterCriteria(CType(ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ComparisonFilterCriteria.Operation.EqualTo, ParentTableID)
            Return t.GetRows(New Act.Shared.Collections.SortCriteria() {New Act.Shared.Collections.SortCriteria(CType(CreateDate.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending)}, New IFilterCriteria() {cfc})
        ElseIf t IsNot Nothing Then
            Dim CreateDate As Field = t.GetField("CREATE_DATE")
            Try
                ' ParentTable takes no argument, so ParentTable(ParentTableID) indexes the
                ' returned entity's default member with the ID.
                Return t.Manager.GetCustomSubEntities(ParentTable(ParentTableID), New Act.Shared.Collections.SortCriteria() {New Act.Shared.Collections.SortCriteria(CType(CreateDate.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending)})
            Catch ex As Exception
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' An unknown SortField falls back to the CREATE_DATE overload, so GetChildRecords(id,
    ''' "NoSuchField") gives the same result as GetChildRecords(id).
    ''' </summary>
    Public Function GetChildRecords(ByVal ParentTableID As String, ByVal SortField As String) As CustomEntityList(Of CustomSubEntity)
        Dim t As CustomTable = MetadataManager.CTM.CustomTable(ChildTableName)
        If t IsNot Nothing AndAlso ChildTableField IsNot Nothing Then
            Dim sortBy As Field = t.GetField(SortField)
            If sortBy Is Nothing Then
                Return GetChildRecords(ParentTableID)
            Else
                Dim cfc As New ComparisonFilterCriteria(CType(ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ComparisonFilterCriteria.Operation.EqualTo, ParentTableID)
                Return t.GetRows(New Act.Shared.Collections.SortCriteria() {New Act.Shared.Collections.SortCriteria(CType(sortBy.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending)}, New IFilterCriteria() {cfc})
            End If
        ElseIf t IsNot Nothing Then
            Dim sortBy As Field = t.GetField(SortField)

            If sortBy Is Nothing Then
                Return GetChildRecords(ParentTableID)
            End If

            Try
                Return t.Manager.GetCustomSubEntities(ParentTable(ParentTableID), New Act.Shared.Collections.SortCriteria() {New Act.Shared.Collections.SortCriteria(CType(sortBy.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending)})
            Catch ex As Exception
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Sorts by SortField and then SortField2, both ascending, with no fallback. In the filtered
    ''' branch a name that does not resolve raises; in the association branch the error is swallowed
    ''' and Nothing is returned.
    ''' </summary>
    Public Function GetChildRecords(ByVal ParentTableID As String, ByVal SortField As String, ByVal SortField2 As String) As CustomEntityList(Of CustomSubEntity)
        Dim t As CustomTable = MetadataManager.CTM.CustomTable(ChildTableName)
        If t IsNot Nothing AndAlso ChildTableField IsNot Nothing Then
            Dim sortBy As Field = t.GetField(SortField)
            Dim sortBy2 As Field = t.GetField(SortField2)
            Dim cfc As New ComparisonFilterCriteria(CType(ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ComparisonFilterCriteria.Operation.EqualTo, ParentTableID)
            Return t.GetRows(New Act.Shared.Collections.SortCriteria() {New Act.Shared.Collections.SortCriteria(CType(sortBy.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending), New Act.Shared.Collections.SortCriteria(CType(sortBy2.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending)}, New IFilterCriteria() {cfc})
        ElseIf t IsNot Nothing Then
            Dim sortBy As Field = t.GetField(SortField)
            Dim sortBy2 As Field = t.GetField(SortField2)
            Try
                Return t.Manager.GetCustomSubEntities(ParentTable(ParentTableID), New Act.Shared.Collections.SortCriteria() {New Act.Shared.Collections.SortCriteria(CType(sortBy.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending), New Act.Shared.Collections.SortCriteria(CType(sortBy2.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ListSortDirection.Ascending)})
            Catch ex As Exception
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The parent must be a custom table. Rows linked to the contact are returned only if that
    ''' table allows contact links, otherwise Nothing.
    ''' </summary>
    Public Function GetPotentialParentList(ByVal Contact As Contact) As CustomEntityList(Of CustomSubEntity)
        Dim t As CustomTable = MetadataManager.CTM.CustomTable(ParentTableName)
        If t.AllowedLinkToContact Then
            Return t.GetRows(Contact, Nothing)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same as the contact overload, gated by whether the table allows company links.
    ''' </summary>
    Public Function GetPotentialParentList(ByVal Company As Company) As CustomEntityList(Of CustomSubEntity)
        Dim t As CustomTable = MetadataManager.CTM.CustomTable(ParentTableName)
        If t.AllowedLinkToCompany Then
            Return t.GetRows(Company, Nothing)
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Same as the contact overload, gated by whether the table allows group links.
    ''' </summary>
    Public Function GetPotentialParentList(ByVal Group As Group) As CustomEntityList(Of CustomSubEntity)
        Dim t As CustomTable = MetadataManager.CTM.CustomTable(ParentTableName)
        If t.AllowedLinkToGroup Then
            Return t.GetRows(Group, Nothing)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reverses GetChildRecords. Without a child field, the first linked entity of the parent type
    ''' is returned. Any parent name other than Contact, Company, Group or Opportunity matches no
    ''' case and yields Nothing. Errors are logged and also yield Nothing.
    ''' </summary>
    Public Function GetParentRecord(ByVal component As CustomSubEntity) As Object
        Try
            If ChildTableField Is Nothing Then
                Select Case ParentTableName
                    Case "Contact"
                        Dim lst As ContactList = component.GetContacts(Nothing)
                        If lst IsNot Nothing AndAlso lst.Count > 0 Then
                            Return lst(0)
                        End If
                    Case "Company"
                        Dim lst As CompanyList = component.GetCompanies(Nothing)
                        If lst IsNot Nothing AndAlso lst.Count > 0 Then
                            Return lst(0)
                        End If
                    Case "Group"
                        Dim lst As GroupList = component.GetGroups(Nothing)
                        If lst IsNot Nothing AndAlso lst.Count > 0 Then
                            Return lst(0)
                        End If
                    Case "Opportunity"
                        Dim lst As OpportunityList = component.GetOpportunities(Nothing)
                        If lst IsNot Nothing AndAlso lst.Count > 0 Then
                            Return lst(0)
                        End If
                End Select
            Else
                ' The ID is read from the component through the child field; an empty value
                ' returns Nothing.
                Dim ParentTableID As String = CType(ChildTableField.FieldDescriptor.GetValue(component), String)
                If ParentTableID IsNot Nothing Then
                    Return ParentTable(ParentTableID)
                End If
            End If
        Catch ex As Exception
            Log.WriteToLog("There was a problem getting the parent record.", ex, Log.DiagnosticLevel.ErrorLog, 0, False)
        End Try

        Return Nothing
    End Function

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Errors are logged inside the Try, and WriteEndElement still runs, so the element stays
    ''' closed for the rest of the document.
    ''' </summary>
    Friend Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("Relationship")
        Try
            xw.WriteAttributeString("Name", RelationshipName)
            ' The Boolean is converted to "True" or "False", which Boolean.TryParse in Deserialize
            ' reads back.
            xw.WriteAttributeString("ShowLayoutTab", Me.ShowLayoutTab)
            xw.WriteAttributeString("ParentTableName", ParentTableName)
            xw.WriteAttributeString("ChildTableName", ChildTableName)
            If ChildTableField IsNot Nothing Then
                ' Written as the alias and read back through ChildTable.GetField, so GetField must
                ' accept the alias.
                xw.WriteAttributeString("ChildTableField", ChildTableField.FieldAlias)
            End If
            If ParentTableDisplayField IsNot Nothing Then
                ' Both the name and the display name are saved so that Deserialize can fall back
                ' to the display name.
                xw.WriteAttributeString("ParentTableDisplayField", ParentTableDisplayField.Name)
                xw.WriteAttributeString("ParentTableDisplayFieldDisplayName", ParentTableDisplayField.DisplayName)
            End If
            xw.WriteAttributeString("ScreenName", ScreenName)
        Catch ex As Exception
            Log.WriteToLog("There was an error saving a relationship.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Elements with any other name are ignored. Every step after the three names depends on
    ''' ChildTable resolving; if it does not, the child field, display field, screen name and
    ''' ShowLayoutTab all stay at their defaults.
    ''' </summary>
    Friend Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        If reader.LocalName = "Relationship" Then
            _Name = reader("Name")
            _ParentTableName = reader("ParentTableName")
            _ChildTableName = reader("ChildTableName")

            If ChildTable IsNot Nothing Then
                ' A missing attribute reads as Nothing, which VB string comparison treats as "",
                ' so the lookup is skipped.
                If reader("ChildTableField") <> "" Then
                    _ChildTableField = ChildTable.GetField(reader("ChildTableField"))
                    If _ChildTableField IsNot Nothing Then
                        _ChildTableField.Relationship = Me
                    End If
                End If

                ' Lookup failures are swallowed, leaving the display field Nothing when neither
                ' the name nor the display name resolves.
                If (GetEntityManager(Me.ParentTableName) IsNot Nothing) Then

                    Try
                        _ParentTableDisplayField = GetEntityManager(Me.ParentTableName).FieldDescriptor(CType(reader("ParentTableDisplayField"), String))
                    Catch
                    End Try
                    If _ParentTableDisplayField Is Nothing Then
                        Try
                            _ParentTableDisplayField = ParentTable.GetField(CType(reader("ParentTableDisplayFieldDisplayName"), String))
                        Catch
                        End Try
                    End If
                End If

                _ScreenName = reader("ScreenName")

                ' If ShowLayoutTab is missing and there is no child field, it becomes True. With
                ' "True" or "False" the parsed value is used. With "" and a child field, TryParse
                ' fails and writes False, which stays. With "yes" and no child field, TryParse
                ' writes False and the second check then sets it to True.
                Dim stt As String = reader("ShowLayoutTab")
                If ((stt = "") AndAlso (Me.ChildTableField Is Nothing)) Then
                    Me.ShowLayoutTab = True
                Else
                    If Not Boolean.TryParse(stt, Me.ShowLayoutTab) AndAlso Me.ChildTableField Is Nothing Then
                        Me.ShowLayoutTab = True
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    Public Overrides Function ToString() As String
        Return RelationshipName
    End Function

End Class
