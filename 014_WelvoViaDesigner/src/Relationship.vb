' Describes a link between a parent table and a child custom table. The parent may be a built-in
' entity or a custom table. The two are tied either by a child field that holds the parent's ID
' or, when no child field is set, by the framework's own record links. Tables are looked up by
' name through MetaDataManager on each access: built-in names go through ATM and all others
' through CTM. On that basis the class supplies grid column and group lists, the screen for child
' records, and queries for child records, candidate parents and a child's parent. Serialize and
' Deserialize keep it as the attributes of a Relationship XML element, and Deserialize needs the
' metadata manager set first because it resolves fields against live tables.
Imports WelvoVia.Designer.Layout
Imports Act.Framework.CustomEntities
Imports Act.Shared.Collections
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports System.Xml
Imports System.Xml.Serialization

Public Class Relationship
	Private _MetadataManager As MetaDataManager
	Private _Name As String
       Private _ParentTableName As String
       Private _ChildTableName As String
       ''' <summary>
       ''' The child-table field whose value holds the parent record's ID. When Nothing, child and
       ''' parent are related through framework links instead, which changes how GetChildRecords and
       ''' GetParentRecord search and how ShowLayoutTab defaults on load.
       ''' </summary>
       Private _ChildTableField As Field
       Private _ParentTableDisplayField As Field
       Private _ScreenName As String
       Private _ShowLayoutTab As Boolean
       ''' <summary>
       ''' Column lists start as Nothing and are created on the first Add or first read; the
       ''' read-side getters fill them from the table's default field list.
       ''' </summary>
       Private _ChildGridColumns As List(Of GridColumn)
       Private _ParentGridColumns As List(Of GridColumn)
       Private _ChildGridGroups As List(Of GridColumn)
       Private _ParentGridGroups As List(Of GridColumn)
       Private _CurrentFilter As String
	Private _GridFilter As String

	Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal reader As XmlReader)
		' The manager must be stored before Deserialize runs, since loading resolves ChildTable,
		' ParentTable and the entity managers through it.
		Me._MetadataManager = MetadataManager
		Me.Deserialize(reader)
	End Sub

	''' <summary>
	''' Builds a field-linked relationship; unlike the other constructors it also points the child
	''' field back at this relationship.
	''' </summary>
	Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal Name As String, ByVal ParentTableName As String, ByVal ChildTableName As String, ByVal ChildTableField As Field, ByVal ParentTableDisplayField As Field, ByVal ScreenName As String)
		Me._MetadataManager = MetadataManager
		Me._Name = Name
		Me._ParentTableName = ParentTableName
		Me._ChildTableName = ChildTableName
		Me._ChildTableField = ChildTableField
		Me._ParentTableDisplayField = ParentTableDisplayField
		Me._ScreenName = ScreenName
		Me._ChildTableField.Relationship = Me
       End Sub

       ''' <summary>
       ''' Builds a relationship with no child field, so records are related through framework links
       ''' and ChildTableField stays Nothing.
       ''' </summary>
       Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal Name As String, ByVal ParentTableName As String, ByVal ChildTableName As String, ByVal ParentTableDisplayField As Field, ByVal ScreenName As String)
           Me._MetadataManager = MetadataManager
           Me._Name = Name
           Me._ParentTableName = ParentTableName
           Me._ChildTableName = ChildTableName
           Me._ParentTableDisplayField = ParentTableDisplayField
           Me._ScreenName = ScreenName
       End Sub

       ''' <summary>
       ''' The argument is not read; only the name is set, and the metadata manager, tables and
       ''' fields all stay Nothing.
       ''' </summary>
       Public Sub New(ByVal IsEmpty As Boolean)
           Me.RelationshipName = "Non"
       End Sub

       Public ReadOnly Property MetadataManager() As MetaDataManager
           Get
               Return Me._MetadataManager
           End Get
       End Property

       ''' <summary>
       ''' Group lists are created empty on first read and, unlike the column lists, never receive
       ''' default entries.
       ''' </summary>
       Public ReadOnly Property ChildGridGroups() As List(Of GridColumn)
           Get
               If Me._ChildGridGroups Is Nothing Then
                   Me._ChildGridGroups = New List(Of GridColumn)()
               End If
               Return Me._ChildGridGroups
           End Get
       End Property

       Public ReadOnly Property ParentGridGroups() As List(Of GridColumn)
           Get
               If Me._ParentGridGroups Is Nothing Then
                   Me._ParentGridGroups = New List(Of GridColumn)()
               End If
               Return Me._ParentGridGroups
           End Get
       End Property

       ''' <summary>
       ''' Adding first creates a one-item list, so a later read of ChildGridColumns sees a
       ''' non-empty list and adds no defaults; for example, one Add followed by a read returns just
       ''' that column.
       ''' </summary>
       Public Sub AddChildGridColumn(ByVal gc As GridColumn)
           If Me._ChildGridColumns Is Nothing Then
               Me._ChildGridColumns = New List(Of GridColumn)()
           End If
           Me._ChildGridColumns.Add(gc)
       End Sub

       Public Sub AddParentGridColumn(ByVal gc As GridColumn)
           If Me._ParentGridColumns Is Nothing Then
               Me._ParentGridColumns = New List(Of GridColumn)()
           End If
           Me._ParentGridColumns.Add(gc)
       End Sub

       Public ReadOnly Property ChildGridColumns() As List(Of GridColumn)
           Get
               ' Refills with defaults whenever the list is Nothing or empty, so clearing the
               ' returned list makes the next read restore the child table's default fields.
               If Me._ChildGridColumns Is Nothing OrElse Me._ChildGridColumns.Count = 0 Then
                   Me._ChildGridColumns = New List(Of GridColumn)()
                   If Me.ChildTable IsNot Nothing Then
                       For Each f As Field In ChildTable.GetDefaultFieldList()
                           Dim gc As GridColumn = New GridColumn(f)
                           Me._ChildGridColumns.Add(gc)
                       Next
                   End If
               End If
               Return Me._ChildGridColumns
           End Get
       End Property

       Public ReadOnly Property ParentGridColumns() As List(Of GridColumn)
           Get
               ' Only a Nothing list is filled here; an emptied parent list stays empty, unlike
               ' the child list.
               If Me._ParentGridColumns Is Nothing Then
                   Me._ParentGridColumns = New List(Of GridColumn)()
                   If Me.ParentTable IsNot Nothing Then
                       For Each f As Field In ParentTable.GetDefaultFieldList()
                           Dim gc As GridColumn = New GridColumn(f)
                           Me._ParentGridColumns.Add(gc)
                       Next
                   End If
               End If
               Return Me._ParentGridColumns
           End Get
       End Property

       Public Property ShowLayoutTab() As Boolean
           Get
               Return Me._ShowLayoutTab
           End Get
           Set(ByVal value As Boolean)
               Me._ShowLayoutTab = value
           End Set
       End Property

       ''' <summary>
       ''' Maps a table name to its manager: the six built-in names go to ATM entity types, and any
       ''' other name is tried as a custom table. A lookup that throws yields Nothing, so callers
       ''' such as Deserialize can test the result instead of catching.
       ''' </summary>
       Public Function GetEntityManager(ByVal TableName As String) As ACTEntity
           Select Case (TableName)
               Case "Contact"
                   Return Me.MetadataManager.ATM(MetaDataManager.EntityTypes.Contact)
               Case "Company"
                   Return Me.MetadataManager.ATM(MetaDataManager.EntityTypes.Company)
               Case "Group"
                   Return Me.MetadataManager.ATM(MetaDataManager.EntityTypes.Group)
               Case "Activity"
                   Return Me.MetadataManager.ATM(MetaDataManager.EntityTypes.Activity)
               Case "Opportunity"
                   Return Me.MetadataManager.ATM(MetaDataManager.EntityTypes.Opportunity)
               Case "History"
                   Return Me.MetadataManager.ATM(MetaDataManager.EntityTypes.History)
               Case Else
                   Try
                       Return Me.MetadataManager.CTM(TableName)
                   Catch ex As Exception
                       Return Nothing
                   End Try
           End Select
       End Function

	Public Property RelationshipName() As String
           Get
               Return Me._Name
           End Get
           Set(ByVal value As String)
               Me._Name = value
           End Set
       End Property
       ''' <summary>
       ''' Removes spaces and hyphens from the name: "Broker - Detail" becomes "Broker_-_Detail"
       ''' after the first Replace and "Broker__Detail" after the second.
       ''' </summary>
       Public ReadOnly Property RelationshipNameClean() As String
           Get
               Return Me.RelationshipName.Replace(" ", "_").Replace("-", "")
           End Get
       End Property
	Public ReadOnly Property ParentTableName() As String
           Get
               Return Me._ParentTableName
           End Get
       End Property

       ''' <summary>
       ''' Resolved on every read rather than cached, so it reflects the metadata manager's current
       ''' tables.
       ''' </summary>
       Public ReadOnly Property ParentTable() As ACTEntity
           Get
               ' The six built-in names must match MetaDataManager.EntityTypes members exactly,
               ' since Enum.Parse is case-sensitive. Every other name is
               ' looked up as a custom table.
               If Me.ParentTableName <> "Contact" AndAlso Me.ParentTableName <> "Company" _
               AndAlso Me.ParentTableName <> "Group" AndAlso Me.ParentTableName <> "Activity" _
               AndAlso Me.ParentTableName <> "Opportunity" AndAlso Me.ParentTableName <> "History" Then
                   Return Me.MetadataManager.CTM(Me.ParentTableName)
               Else
                   Return Me.MetadataManager.ATM(CType([Enum].Parse(GetType(MetaDataManager.EntityTypes), Me.ParentTableName), MetaDataManager.EntityTypes))
               End If
           End Get
       End Property

       Public ReadOnly Property ChildTableName() As String
           Get
               Return Me._ChildTableName
           End Get
       End Property

       ''' <summary>
       ''' The child is always looked up as a custom table through CTM, whatever the parent kind.
       ''' </summary>
       Public ReadOnly Property ChildTable() As CustomTable
           Get
               Return Me.MetadataManager.CTM(Me.ChildTableName)
           End Get
       End Property

       Public Property ChildTableField() As Field
           Get
               Return Me._ChildTableField
           End Get
           Set(ByVal value As Field)
               Me._ChildTableField = value
           End Set
       End Property

       Public ReadOnly Property ChildTableFieldName() As String
           Get
               ' "N/A" marks a relationship linked without a child field.
               If Me.ChildTableField IsNot Nothing Then
                   Return Me.ChildTableField.DisplayName
               Else
                   Return "N/A"
               End If
           End Get
       End Property

	Public Property GridFilter() As String
		Get
			Return Me._GridFilter
		End Get
		Set(ByVal value As String)
			Me._GridFilter = value
		End Set
	End Property

	Public Property ScreenName() As String
		Get
               ' A name is returned only while the layout manager still holds that screen, so a
               ' deleted or unset screen reads as an empty string, and Serialize saves it that
               ' way.
               If Me._ScreenName IsNot Nothing AndAlso Me.MetadataManager.LayoutManager.Screens.ContainsKey(Me._ScreenName) Then
                   Return Me._ScreenName
			Else
				Return ""
			End If
		End Get
		Set(ByVal value As String)
			Me._ScreenName = value
		End Set
	End Property

	Public ReadOnly Property Screen() As Screen
		Get
			If Not Me.ScreenName Is Nothing Then
				If Me.MetadataManager.LayoutManager.Screens.ContainsKey(Me.ScreenName) Then
					Return Me.MetadataManager.LayoutManager.Screens(Me.ScreenName)
					'Screen is deleted
				Else
                       ' When the name is not a key in the layout screens, the child table's first
                       ' screen is used, and Nothing when that table has no screens.
                       If Me.ChildTable IsNot Nothing AndAlso Me.ChildTable.Screens IsNot Nothing _
                           AndAlso Me.ChildTable.Screens.Count > 0 Then
                           Return Me.ChildTable.Screens(0)
                       End If
                   End If
               End If
               Return Nothing
           End Get
       End Property

       Public ReadOnly Property ParentTableDisplayField() As Field
           Get
               Return Me._ParentTableDisplayField
           End Get
       End Property

       Public Sub SetParentTableDisplayField(ByVal value As Field)
           Me._ParentTableDisplayField = value
       End Sub
	''' <summary>
	''' Reads through ParentTableDisplayField, so it needs a display field set by a constructor, by
	''' Deserialize or by SetParentTableDisplayField.
	''' </summary>
	Public ReadOnly Property DisplayField() As String
           Get
               Return Me.ParentTableDisplayField.DisplayName
           End Get
       End Property

       ''' <summary>
       ''' Uses one of two search paths. With a child field, it filters the child table's rows to
       ''' those whose field equals ParentTableID, sorted by CREATE_DATE ascending. Without one, it
       ''' finds the parent record by indexing ParentTable with the ID and fetches that record's
       ''' linked sub-entities from the child table's manager with the same sort.
       ''' </summary>
       Public Function GetChildRecords(ByVal ParentTableID As String) As CustomEntityList(Of CustomSubEntity)
           Dim ct As CustomTable = Me.MetadataManager.CTM(Me.ChildTableName)
           If ct IsNot Nothing AndAlso Me.ChildTableField IsNot Nothing Then
               Dim cf As Field = ct.GetField("CREATE_DATE")
               Dim cfc As New ComparisonFilterCriteria(Me.ChildTableField.FieldDescriptor.FieldDescriptor, ComparisonFilterCriteria.Operation.Equals, ParentTableID)
               Return ct.GetRows(New Act.Shared.Collections.SortCriteria() {New SortCriteria(cf.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending)}, New IFilterCriteria() {cfc})
           ElseIf ct IsNot Nothing Then
               Dim cf As Field = ct.GetField("CREATE_DATE")
               Try
                   ' Any exception in this link-based path is swallowed, so the method ends by
                   ' returning Nothing.
                   Return ct.Manager.GetCustomSubEntities(Me.ParentTable(ParentTableID), New SortCriteria() {New SortCriteria(cf.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending)})
               Catch ex As Exception

               End Try
           End If

           ' Also reached when the child table name does not resolve through CTM.
           Return Nothing

       End Function

       ''' <summary>
       ''' Same two search paths as the single-argument overload, but sorted ascending on the named
       ''' field instead of CREATE_DATE.
       ''' </summary>
       Public Function GetChildRecords(ByVal ParentTableID As String, ByVal SortField As String) As CustomEntityList(Of CustomSubEntity)
           Dim ct As CustomTable = Me.MetadataManager.CTM(Me.ChildTableName)
           If ct IsNot Nothing AndAlso Me.ChildTableField IsNot Nothing Then
               Dim cf As Field = ct.GetField(SortField)
               Dim cfc As New ComparisonFilterCriteria(Me.ChildTableField.FieldDescriptor.FieldDescriptor, ComparisonFilterCriteria.Operation.Equals, ParentTableID)
               Return ct.GetRows(New Act.Shared.Collections.SortCriteria() {New SortCriteria(cf.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending)}, New IFilterCriteria() {cfc})
           ElseIf ct IsNot Nothing Then
               Dim cf As Field = ct.GetField(SortField)
               Try
                   Return ct.Manager.GetCustomSubEntities(Me.ParentTable(ParentTableID), New SortCriteria() {New SortCriteria(cf.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending)})
               Catch ex As Exception

               End Try
           End If

           Return Nothing

	End Function
	''' <summary>
	''' Sorts on SortField first and SortField2 second, both ascending; rows with equal SortField
	''' values are ordered by SortField2.
	''' </summary>
	Public Function GetChildRecords(ByVal ParentTableID As String, ByVal SortField As String, ByVal SortField2 As String) As CustomEntityList(Of CustomSubEntity)
           Dim ct As CustomTable = Me.MetadataManager.CTM(Me.ChildTableName)
           If ct IsNot Nothing AndAlso Me.ChildTableField IsNot Nothing Then
               Dim cf As Field = ct.GetField(SortField)
               Dim cf2 As Field = ct.GetField(SortField2)
               Dim cfc As New ComparisonFilterCriteria(Me.ChildTableField.FieldDescriptor.FieldDescriptor, ComparisonFilterCriteria.Operation.Equals, ParentTableID)
               Return ct.GetRows(New Act.Shared.Collections.SortCriteria() {New SortCriteria(cf.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending), New SortCriteria(cf2.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending)}, New IFilterCriteria() {cfc})
		ElseIf ct IsNot Nothing Then
			Dim cf As Field = ct.GetField(SortField)
               Dim cf2 As Field = ct.GetField(SortField2)
               Try
                   Return ct.Manager.GetCustomSubEntities(Me.ParentTable(ParentTableID), New SortCriteria() {New SortCriteria(cf.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending), New SortCriteria(cf2.FieldDescriptor.FieldDescriptor, ComponentModel.ListSortDirection.Ascending)})
               Catch ex As Exception

               End Try
		End If

		Return Nothing
	End Function

       ''' <summary>
       ''' Treats the parent as a custom table and returns its rows linked to the given contact, or
       ''' Nothing when that table does not allow contact links. The Company and Group overloads
       ''' follow the same rule with their own link flags.
       ''' </summary>
       Public Function GetPotentialParentList(ByVal Contact As Contact) As CustomEntityList(Of CustomSubEntity)
           Dim ct As CustomTable = Me.MetadataManager.CTM(Me.ParentTableName)
           If ct.AllowedLinkToContact Then
               Return ct.GetRows(Contact, Nothing)
           Else
               Return Nothing
           End If
       End Function
       Public Function GetPotentialParentList(ByVal Company As Company) As CustomEntityList(Of CustomSubEntity)
           Dim ct As CustomTable = Me.MetadataManager.CTM(Me.ParentTableName)
           If ct.AllowedLinkToCompany Then
               Return ct.GetRows(Company, Nothing)
           Else
               Return Nothing
           End If
       End Function

       Public Function GetPotentialParentList(ByVal Group As Group) As CustomEntityList(Of CustomSubEntity)
           Dim ct As CustomTable = Me.MetadataManager.CTM(Me.ParentTableName)
           If ct.AllowedLinkToGroup Then
               Return ct.GetRows(Group, Nothing)
           Else
               Return Nothing
           End If
       End Function

       ''' <summary>
       ''' Works in the reverse direction of GetChildRecords: it finds the parent of one child
       ''' record, by framework links when there is no child field and by the stored ID otherwise.
       ''' </summary>
       Public Function GetParentRecord(ByVal component As CustomSubEntity) As Object
		Try

               If Me.ChildTableField Is Nothing Then
                   ' Only the first linked contact, company or group is returned, and an
                   ' Opportunity parent has no branch here. When nothing is returned in this
                   ' block, control continues to the field lookup below; any exception in either
                   ' part is logged by the Catch, and Nothing is returned.
                   Select Case ParentTableName
                       Case "Contact"
                           Dim cons As ContactList = component.GetContacts(Nothing)
                           If cons IsNot Nothing AndAlso cons.Count > 0 Then
                               Return cons(0)
                           End If
                       Case "Company"
                           Dim coms As CompanyList = component.GetCompanies(Nothing)
                           If coms IsNot Nothing AndAlso coms.Count > 0 Then
                               Return coms(0)
                           End If
                       Case "Group"
                           Dim grps As GroupList = component.GetGroups(Nothing)
                           If grps IsNot Nothing AndAlso grps.Count > 0 Then
                               Return grps(0)
                           End If
                       Case "Opportunity"

                   End Select
               End If

               ' The child field's value is the parent ID and is used to index ParentTable; a
               ' Nothing value falls through to returning Nothing.
               Dim cvalue As String = Me.ChildTableField.FieldDescriptor.GetValue(component)
               If cvalue IsNot Nothing Then
                   Return Me.ParentTable(cvalue)
               End If
           Catch ex As Exception
               Act.Framework.Diagnostics.Log.WriteToLog("There was a problem getting the parent record.", ex, Log.DiagnosticLevel.ErrorLog, 0, False)
           End Try
           Return Nothing

	End Function

       ''' <summary>
       ''' Writes one Relationship element whose attributes Deserialize reads back; fields are saved
       ''' by alias or name, not as objects.
       ''' </summary>
       Friend Sub Serialize(ByRef xw As XmlWriter)

           xw.WriteStartElement("Relationship")
           '<Relationship Name="Broker" ChildTableName="ProductToBroker" ChildTableField="PRODUCT_CODE" 
           'ParentTableName="Contact" ParentTableDisplayField="PRODUCT_NAME" ScreenName="Broker Detail" />
           Try
               xw.WriteAttributeString("Name", Me.RelationshipName)
               ' The Boolean is written in its string form, which Boolean.TryParse in Deserialize
               ' accepts.
               xw.WriteAttributeString("ShowLayoutTab", Me.ShowLayoutTab)
               xw.WriteAttributeString("ParentTableName", Me.ParentTableName)
               xw.WriteAttributeString("ChildTableName", Me.ChildTableName)
               If Me.ChildTableField IsNot Nothing Then
                   ' Saved by FieldAlias and resolved on load with ChildTable.GetField; an absent
                   ' attribute means the relationship has no child field.
                   xw.WriteAttributeString("ChildTableField", Me.ChildTableField.FieldAlias)
               End If
               If Me.ParentTableDisplayField IsNot Nothing Then
                   ' Both name and display name are kept so that Deserialize can fall back to the
                   ' display name when lookup by name fails.
                   xw.WriteAttributeString("ParentTableDisplayField", Me.ParentTableDisplayField.Name)
                   xw.WriteAttributeString("ParentTableDisplayFieldDisplayName", Me.ParentTableDisplayField.DisplayName)
               End If
               xw.WriteAttributeString("ScreenName", Me.ScreenName)
           Catch ex As Exception
               Log.WriteToLog("There was an error saving a relationship.", ex, Log.DiagnosticLevel.ErrorLog)
           End Try

           ' Placed outside the Try so the element is closed even when writing an attribute fails,
           ' keeping the XML balanced.
           xw.WriteEndElement()
       End Sub

       ''' <summary>
       ''' Expects the reader to be positioned on a Relationship element and reads only its
       ''' attributes; any other element leaves every field unset. A missing attribute reads as
       ''' Nothing, which VB string comparison treats as equal to an empty string.
       ''' </summary>
       Friend Sub Deserialize(ByVal reader As XmlReader)

           Dim tmpLayoutTabVal As String


           If reader.LocalName = "Relationship" Then
               Me._Name = reader("Name")
               Me._ParentTableName = reader("ParentTableName")
               Me._ChildTableName = reader("ChildTableName")

               ' Everything beyond the three names depends on the child table resolving. Otherwise
               ' the child field, display field, screen name and layout flag keep their defaults.
               If Me.ChildTable IsNot Nothing Then
                   If reader("ChildTableField") <> "" Then
                       Me._ChildTableField = Me.ChildTable.GetField(reader("ChildTableField"))
                       If Me._ChildTableField IsNot Nothing Then
                           Me._ChildTableField.Relationship = Me
                       End If
                   End If
                   ' First tries the saved field name through the parent's entity manager, then
                   ' the saved display name on ParentTable. Each failure is swallowed, so a
                   ' missing display field leaves Nothing instead of stopping the load.
                   If Me.GetEntityManager(Me.ParentTableName) IsNot Nothing Then
                       Try
                           Me._ParentTableDisplayField = Me.GetEntityManager(Me.ParentTableName).FieldDescriptor(reader("ParentTableDisplayField"))
                       Catch
                       End Try
                       If Me._ParentTableDisplayField Is Nothing Then
                           Try
                               Me._ParentTableDisplayField = Me.ParentTable.GetField(reader("ParentTableDisplayFieldDisplayName"))
                           Catch
                           End Try
                       End If
                   End If

                   ' Stored as read; the ScreenName getter later hides it if the screen no longer
                   ' exists.
                   Me._ScreenName = reader("ScreenName")

                   ' A relationship without a child field shows the layout tab unless the saved
                   ' value parses to something else. For example, an empty or unparseable value
                   ' gives True and "False" gives False. With a child field, any unparseable value
                   ' leaves False, because TryParse writes False back through the property when it
                   ' fails.
                   tmpLayoutTabVal = reader("ShowLayoutTab")
                   If tmpLayoutTabVal = "" AndAlso Me.ChildTableField Is Nothing Then
                       Me.ShowLayoutTab = True
                   Else
                       If Boolean.TryParse(tmpLayoutTabVal, Me.ShowLayoutTab) = False AndAlso Me.ChildTableField Is Nothing Then
                           Me.ShowLayoutTab = True
                       End If
                   End If
               End If

           End If

       End Sub

       ''' <summary>
       ''' The string form is the relationship name alone.
       ''' </summary>
       Public Overrides Function ToString() As String
           Return Me.RelationshipName

       End Function

End Class
