' Stand-in for ACT!'s schema: field definitions (Act.Framework.Database.FieldDescriptor) and the
' custom tables (custom sub-entities). Saving a new field adds a real column to its entity's table
' and a TBL_SYSFIELD row; creating a custom sub-entity creates a real table with a TBL_SYSENTITY row
' and its key and date fields; deleting either drops them. Each change rebuilds the reporting views
' (EXEC PRC_REPORT_MAKE_OLEDBVIEWS). A character field's length is kept in its PHYDATATYPE
' (NVARCHAR(n)); its pick list in PICKLISTID (whether it limits to the list in the list's
' LIMITTOLIST); its access type (field security) in ACCESSTYPE; whether it may be left empty
' (required) in ALLOWEMPTY.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Act.Framework.ComponentModel
Imports Act.Framework.CustomEntities
Imports Act.Framework.Database
Imports Act.Framework.MutableEntities

Namespace Act.Framework.Database

    Public Enum FieldProperty
        PickList = 0
        Values = 0
        DefaultValue = 1
        Length = 2
        DecimalPrecision = 3
    End Enum

    Public Class LengthAttribute
        Inherits Attribute
        Public Sub New(ByVal Length As Integer)
            Me.Length = Length
        End Sub
        Public ReadOnly Property Length As Integer
    End Class

    Public Class StringSizeAttribute
        Inherits Attribute
        Public Sub New(ByVal Size As Integer)
            Me.Size = Size
        End Sub
        Public ReadOnly Property Size As Integer
    End Class

    ''' <summary>The input mask of a text field.</summary>
    Public Class StringFormatAttribute
        Inherits Attribute
        Public Sub New(ByVal Mask As String)
            Me.Mask = Mask
        End Sub
        Public ReadOnly Property Mask As String
    End Class

    Public Class DefaultValueAttribute
        Inherits Attribute
        Public Sub New(ByVal Value As String)
            Me.Value = Value
        End Sub
        Public ReadOnly Property Value As String
    End Class

    Public Class DefaultFieldValueAttribute
        Inherits Attribute
        Public Sub New(ByVal DefaultValue As String)
            Me.DefaultValue = DefaultValue
        End Sub
        Public ReadOnly Property DefaultValue As String
    End Class

    ''' <summary>Digits before and after the decimal point of a number field.</summary>
    Public Class DecimalPrecisionAttribute
        Inherits Attribute
        Public Sub New()
        End Sub
        Public Sub New(ByVal Left As Integer, ByVal Right As Integer)
            Me.Left = Left
            Me.Right = Right
        End Sub
        Public Property Left As Integer
        Public Property Right As Integer
    End Class

    Partial Public Class PickListAttribute
        Public Shared ReadOnly None As New PickListAttribute

        Public Sub New()
        End Sub

        Public Sub New(ByVal PickList As PickLists.PickList, ByVal LimitToList As Boolean, ByVal MultiSelect As Boolean, ByVal TypeAhead As Boolean, ByVal ShowDescription As Boolean)
            Me.PickList = PickList
            IsLimitToList = LimitToList
            Me.MultiSelect = MultiSelect
            Me.TypeAhead = TypeAhead
            Me.ShowDescription = ShowDescription
        End Sub
        Public ReadOnly Property PickList As PickLists.PickList
        Public ReadOnly Property MultiSelect As Boolean
        Public ReadOnly Property TypeAhead As Boolean
        Public ReadOnly Property ShowDescription As Boolean
        Friend ListID As String

        ''' <summary>Whether the field has a pick list.</summary>
        Public ReadOnly Property IsBound As Boolean
            Get
                Return PickList IsNot Nothing OrElse ListID IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property PickListID As Guid
            Get
                Return New Guid(If(PickList Is Nothing, ListID, PickList.ID))
            End Get
        End Property

        Public ReadOnly Property IsMultiSelect As Boolean
            Get
                Return MultiSelect
            End Get
        End Property

        Public ReadOnly Property IsTypeAhead As Boolean
            Get
                Return TypeAhead
            End Get
        End Property
    End Class

    ''' <summary>The definition of one field of an entity, saved through ActFramework.Fields.</summary>
    Public Class FieldDescriptor
        Private ReadOnly Properties As New Dictionary(Of FieldProperty, Attribute)
        Friend ReadOnly EntityName As String
        Friend IsSaved As Boolean
        Friend PickListID As String
        ' The record type the field is shown for (-1: none), which ACT!'s field pages read.
        Private recordType As Integer = -1

        ''' <summary>A new field of a main entity.</summary>
        Public Sub New(ByVal Name As String, ByVal DisplayName As String, ByVal RecordType As RecordType, ByVal DataType As FieldDataType)
            Me.New(Name, DisplayName, RecordType.ToString.ToUpper, DataType)
        End Sub

        ''' <summary>A new field of a custom table.</summary>
        Public Sub New(ByVal Name As String, ByVal [Alias] As String, ByVal Entity As CustomEntityDescriptor, ByVal DataType As FieldDataType)
            Me.New(Name, [Alias], Entity.Name, DataType)
        End Sub

        Private Sub New(ByVal Name As String, ByVal [Alias] As String, ByVal EntityName As String, ByVal DataType As FieldDataType)
            If String.IsNullOrWhiteSpace(Name) OrElse Regex.IsMatch(Name, "[\[\]""'.]") Then Throw New ArgumentException("The field name contains invalid characters.", "Name")
            Me.Name = Name
            Me.Alias = If([Alias], Name)
            Me.EntityName = EntityName
            ACTFieldType = DataType
            ColumnName = "CUST_" & Regex.Replace(Name, "\W", "_").ToUpper
        End Sub

        ''' <summary>A field the database has (a TBL_SYSFIELD row).</summary>
        Friend Sub New(ByVal Row As DataRow)
            Name = CStr(Row("DISPLAYNAME"))
            [Alias] = CStr(Row("FUNCTIONCOLUMN"))
            EntityName = CStr(Row("ENTITYNAME"))
            TableName = CStr(Row("TABLENAME"))
            ColumnName = CStr(Row("COLUMNNAME"))
            IsCustom = CBool(Row("ISCUSTOM"))
            ACTFieldType = New DBFieldDescriptor(Row).ACTFieldType
            Dim size As Match = Regex.Match(CStr(Row("PHYDATATYPE")), "\((\d+)\)")
            If size.Success Then Properties(FieldProperty.Length) = New LengthAttribute(CInt(size.Groups(1).Value))
            PickListID = If(Row.IsNull("PICKLISTID"), Nothing, CStr(Row("PICKLISTID")))
            If PickListID IsNot Nothing Then Properties(FieldProperty.PickList) = New PickListAttribute With {.ListID = PickListID, .IsLimitToList = Not Row.IsNull("LIMITTOLIST") AndAlso CBool(Row("LIMITTOLIST"))}
            AllowEmpty = CBool(Row("ALLOWEMPTY"))
            If Not Row.IsNull("ACCESSTYPE") Then AccessType = CType([Enum].Parse(GetType(MetaData.Column.AccessTypeNum), CStr(Row("ACCESSTYPE"))), MetaData.Column.AccessTypeNum)
            IsSaved = True
        End Sub

        Public Property Name As String
        Public Property [Alias] As String
        Public Property TableName As String
        Public Property ColumnName As String
        Public ReadOnly Property ACTFieldType As FieldDataType
        Public ReadOnly Property IsCustom As Boolean = True
        Public Property IsReadOnly As Boolean
        Public Property IsTracked As Boolean
        Public Property AllowEmpty As Boolean = True
        Public Property AccessType As MetaData.Column.AccessTypeNum = MetaData.Column.AccessTypeNum.Full

        Public Property Attributes(ByVal [Property] As FieldProperty) As Attribute
            Get
                Dim a As Attribute = Nothing
                Properties.TryGetValue([Property], a)
                Return a
            End Get
            Set(ByVal value As Attribute)
                Properties([Property]) = value
            End Set
        End Property

        ''' <summary>Text fields take text pick lists; number fields numeric ones.</summary>
        Public Function CanBindTo(ByVal Type As PickLists.PickListType) As Boolean
            Select Case ACTFieldType
                Case FieldDataType.Character, FieldDataType.InitialCaps, FieldDataType.Lowercase, FieldDataType.Uppercase
                    Return Type <> PickLists.PickListType.SystemNumeric
                Case FieldDataType.Int, FieldDataType.Decimals, FieldDataType.Currency
                    Return Type = PickLists.PickListType.SystemNumeric OrElse Type = PickLists.PickListType.CharacterNumeric
            End Select
            Return False
        End Function

        ''' <summary>The column's SQL type, and the field's ACT! type as TBL_SYSFIELD names it.</summary>
        Friend ReadOnly Property PhysicalType As String
            Get
                Select Case ACTFieldType
                    Case FieldDataType.Yes_No : Return "BIT"
                    Case FieldDataType.Int : Return "INT"
                    Case FieldDataType.Currency, FieldDataType.Decimals : Return "DECIMAL"
                    Case FieldDataType.Date, FieldDataType.DateTime, FieldDataType.Time, FieldDataType.AnnualEvent : Return "DATETIME"
                    Case FieldDataType.Memo : Return "NTEXT"
                    Case FieldDataType.OLEBinary, FieldDataType.Attachment : Return "IMAGE"
                End Select
                Dim length As LengthAttribute = TryCast(Attributes(FieldProperty.Length), LengthAttribute)
                Return If(length Is Nothing, "NVARCHAR", "NVARCHAR(" & length.Length & ")")
            End Get
        End Property

        Friend ReadOnly Property TypeName As String
            Get
                Select Case ACTFieldType
                    Case FieldDataType.Yes_No : Return "Yes/No"
                    Case FieldDataType.Int : Return "Integer"
                    Case FieldDataType.Decimals : Return "Decimal"
                    Case FieldDataType.DateTime : Return "Date Time"
                    Case FieldDataType.Memo : Return "Memo"
                    Case Else : Return ACTFieldType.ToString
                End Select
            End Get
        End Property
    End Class

    ''' <summary>The fields of an entity, by position or by name.</summary>
    Public Class FieldDescriptorCollection
        Inherits List(Of FieldDescriptor)

        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As FieldDescriptor
            Get
                Return Find(Function(f) String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(f.Alias, Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    ''' <summary>Reads, saves and deletes field definitions.</summary>
    Public Class FieldManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public Function GetFields(ByVal Type As RecordType) As FieldDescriptorCollection
            Return GetFieldsOf(Type.ToString.ToUpper)
        End Function

        ''' <summary>The fields of the entity of this name (TBL_SYSFIELD.ENTITYNAME).</summary>
        Friend Function GetFieldsOf(ByVal EntityName As String) As FieldDescriptorCollection
            Dim list As New FieldDescriptorCollection
            For Each row As DataRow In Framework.Query("SELECT F.*, P.LIMITTOLIST FROM TBL_SYSFIELD F LEFT JOIN TBL_PICKLIST P ON P.PICKLISTID = F.PICKLISTID WHERE F.ENTITYNAME = @p0 ORDER BY F.FIELDID", EntityName).Rows
                list.Add(New FieldDescriptor(row))
            Next
            Return list
        End Function

        ''' <summary>Adds a new field's column to its entity's table, or saves a field's definition.</summary>
        Public Sub Save(ByVal Field As FieldDescriptor)
            Dim pickList As PickListAttribute = TryCast(Field.Attributes(FieldProperty.PickList), PickListAttribute)
            If pickList IsNot Nothing Then Field.PickListID = If(pickList.PickList Is Nothing, Nothing, pickList.PickList.ID)
            If pickList IsNot Nothing AndAlso pickList.PickList IsNot Nothing Then Framework.Execute("UPDATE TBL_PICKLIST SET LIMITTOLIST = @p0 WHERE PICKLISTID = @p1", pickList.IsLimitToList, pickList.PickList.ID)
            If Field.IsSaved Then
                Framework.Execute("UPDATE TBL_SYSFIELD SET DISPLAYNAME = @p0, PHYDATATYPE = @p1, PICKLISTID = @p2, ACCESSTYPE = @p5, ALLOWEMPTY = @p6 WHERE TABLENAME = @p3 AND COLUMNNAME = @p4",
                                  Field.Name, Field.PhysicalType, Field.PickListID, Field.TableName, Field.ColumnName, Field.AccessType.ToString, Field.AllowEmpty)
            Else
                Dim entity As DataTable = Framework.Query("SELECT TABLENAME FROM TBL_SYSENTITY WHERE NAME = @p0", Field.EntityName)
                If entity.Rows.Count = 0 Then Throw New ArgumentException("There is no entity named " & Field.EntityName & ".")
                Field.TableName = CStr(entity.Rows(0)("TABLENAME"))
                If Framework.Query("SELECT 1 FROM TBL_SYSFIELD WHERE TABLENAME = @p0 AND COLUMNNAME = @p1", Field.TableName, Field.ColumnName).Rows.Count > 0 Then
                    Throw New ArgumentException("The field " & Field.Name & " already exists.")
                End If
                Framework.Execute(String.Format("ALTER TABLE ""{0}"" ADD COLUMN ""{1}"" {2}", Field.TableName, Field.ColumnName, Field.PhysicalType))
                Framework.Execute("INSERT INTO TBL_SYSFIELD (ENTITYNAME, TABLENAME, COLUMNNAME, FUNCTIONCOLUMN, DISPLAYNAME, ACTDATATYPE, PHYDATATYPE, PICKLISTID, ISCUSTOM, ALLOWEMPTY) VALUES (@p0, @p1, @p2, @p2, @p3, @p4, @p5, @p6, 1, @p7)",
                                  Field.EntityName, Field.TableName, Field.ColumnName, Field.Name, Field.TypeName, Field.PhysicalType, Field.PickListID, Field.AllowEmpty)
                Field.IsSaved = True
            End If
            RefreshSchema()
        End Sub

        ''' <summary>Drops a custom field's column and its definition.</summary>
        Public Sub Delete(ByVal Field As FieldDescriptor)
            If Not Field.IsCustom Then Throw New InvalidOperationException("Only custom fields can be deleted.")
            Framework.Execute(String.Format("ALTER TABLE ""{0}"" DROP COLUMN ""{1}""", Field.TableName, Field.ColumnName))
            Framework.Execute("DELETE FROM TBL_SYSFIELD WHERE TABLENAME = @p0 AND COLUMNNAME = @p1", Field.TableName, Field.ColumnName)
            RefreshSchema()
        End Sub

        ''' <summary>Rebuilds the reporting views from the metadata.</summary>
        Public Sub RefreshSchema(Optional ByVal Notify As Boolean = True)
            Act.Data.ReportingViews.RunProcedure(Framework.ConnectionString, "EXEC PRC_REPORT_MAKE_OLEDBVIEWS")
        End Sub

        Public Sub SuspendSchemaChangeNotification()
        End Sub

        Public Sub ResumeSchemaChangeNotification()
        End Sub
    End Class

    ''' <summary>A phone field's template (country and format), saved through ActFramework.Templates.</summary>
    Public Class PhoneTemplate
        Public Sub New(ByVal FieldName As String, ByVal Type As RecordType)
            Me.FieldName = FieldName
            RecordType = Type
        End Sub
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property RecordType As RecordType
    End Class

End Namespace

Namespace Act.Framework.MetaData

    Partial Public Class Column
        Public Enum AccessTypeNum
            NoAccess = 0
            [ReadOnly] = 1
            AddOnly = 2
            Full = 3
            System = 4
            SystemLookup = 5
            Registry = 6
        End Enum
    End Class

End Namespace

Namespace Act.Framework.ComponentModel

    Partial Public Class DBFieldDescriptor
        ''' <summary>A copy of a field's descriptor, as the managers' typed descriptors are.</summary>
        Friend Sub New(ByVal Field As DBFieldDescriptor)
            MyBase.New(Field.Name, New Attribute() {})
            TableName = Field.TableName
            ColumnName = Field.ColumnName
            _DisplayName = Field.DisplayName
            ActDataType = Field.ActDataType
            PhysicalDataType = Field.PhysicalDataType
            PickListID = Field.PickListID
            Expression = Field.Expression
        End Sub

        ''' <summary>A text field's size (NVARCHAR(n)) shows as its StringSizeAttribute.</summary>
        Public Overrides ReadOnly Property Attributes As AttributeCollection
            Get
                Dim size As Match = Regex.Match(If(PhysicalDataType, ""), "\((\d+)\)")
                If Not size.Success Then Return MyBase.Attributes
                Return AttributeCollection.FromExisting(MyBase.Attributes, New StringSizeAttribute(CInt(size.Groups(1).Value)))
            End Get
        End Property
    End Class

End Namespace

Namespace Act.Framework.CustomEntities

    ''' <summary>The main entities a custom table's records can be linked to.</summary>
    <Flags()> Public Enum ParentEntity
        None = 0
        Contact = 1
        Company = 2
        Group = 4
        Opportunity = 8
    End Enum

    Partial Public Class CustomEntityFieldDescriptor
        ''' <summary>The field's alias; the stand-in's custom fields have none.</summary>
        Public ReadOnly Property [Alias] As String = ""
    End Class

    ''' <summary>The kinds of custom-table fields that reach a linked record rather than a column.</summary>
    Public Class CustomEntityAccessorFieldDescriptor
        Inherits CustomEntityFieldDescriptor
        Friend Sub New(ByVal Row As DataRow)
            MyBase.New(Row)
        End Sub
    End Class

    Public Class CustomEntityContactFieldDescriptor
        Inherits CustomEntityAccessorFieldDescriptor
        Friend Sub New(ByVal Row As DataRow)
            MyBase.New(Row)
        End Sub
    End Class

    Public Class CustomEntityCompanyFieldDescriptor
        Inherits CustomEntityAccessorFieldDescriptor
        Friend Sub New(ByVal Row As DataRow)
            MyBase.New(Row)
        End Sub
    End Class

    Public Class CustomEntityGroupFieldDescriptor
        Inherits CustomEntityAccessorFieldDescriptor
        Friend Sub New(ByVal Row As DataRow)
            MyBase.New(Row)
        End Sub
    End Class

    Partial Public Class CustomEntityManager
        ''' <summary>Creates a custom table: its table, its entity row and its key, record manager and date fields (as ACT!'s custom tables have).</summary>
        Public Sub CreateCustomSubEntity(ByVal Name As String, ByVal DisplayName As String, ByVal Parents As ParentEntity, ByVal RefreshSchema As Boolean)
            If String.IsNullOrWhiteSpace(Name) Then Throw New ArgumentException("A table needs a name.", "Name")
            If GetCustomEntityDescriptor(Name) IsNot Nothing Then Throw New ArgumentException("A table named " & Name & " already exists.", "Name")
            Dim table As String = "TBL_CUST_" & Regex.Replace(Name, "\W", "_").ToUpper
            Framework.Execute(String.Format("CREATE TABLE ""{0}"" (ID TEXT PRIMARY KEY, MANAGERUSERNAME TEXT COLLATE NOCASE, CREATEDATE DATETIME, EDITDATE DATETIME)", table))
            Framework.Execute("INSERT INTO TBL_SYSENTITY (NAME, DISPLAYNAME, DESCRIPTION, TABLENAME, KEYCOLUMN, ISCUSTOM, PARENTENTITY) VALUES (@p0, @p1, @p1, @p2, 'ID', 1, @p3)",
                              Name, DisplayName, table, Parents.ToString)
            Framework.Execute("INSERT INTO TBL_SYSFIELD (ENTITYNAME, TABLENAME, COLUMNNAME, FUNCTIONCOLUMN, DISPLAYNAME, ACTDATATYPE, PHYDATATYPE) VALUES " &
                              "(@p0, @p1, 'ID', 'ID', 'Record ID', 'KeyID', 'UNIQUEIDENTIFIER'), (@p0, @p1, 'MANAGERUSERNAME', 'MANAGERUSERNAME', 'Record Manager', 'Character', 'NVARCHAR'), (@p0, @p1, 'CREATEDATE', 'CREATE_DATE', 'Create Date', 'Date Time', 'DATETIME'), " &
                              "(@p0, @p1, 'EDITDATE', 'EDITDATE', 'Edit Date', 'Date Time', 'DATETIME')", Name, table)
            If RefreshSchema Then Framework.Fields.RefreshSchema()
        End Sub

        ''' <summary>Drops a custom table, its records' links and its definition.</summary>
        Public Sub DeleteCustomEntity(ByVal Descriptor As CustomEntityDescriptor)
            Dim table As String = GetSubEntityManager(Of CustomSubEntity)(Descriptor).NewQuery.Table
            Framework.Execute("DROP TABLE """ & table & """")
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = @p0 OR LINKEDENTITY = @p0", Descriptor.Name)
            Framework.Execute("DELETE FROM TBL_SYSFIELD WHERE ENTITYNAME = @p0", Descriptor.Name)
            Framework.Execute("DELETE FROM TBL_SYSENTITY WHERE NAME = @p0", Descriptor.Name)
            Framework.Execute("DROP VIEW IF EXISTS """ & Descriptor.Name & """")
        End Sub
    End Class

    Partial Public Class CustomEntityManager(Of T As CustomSubEntity)
        Public Function GetCustomEntitiesByID(ByVal Sort As SortCriteria(), ByVal IDs As Array) As CustomEntityList(Of T)
            Return GetCustomEntitiesByID(Sort, IDs.Cast(Of Guid).ToArray)
        End Function

        Public Function GetCustomEntities(ByVal Sort() As Act.Shared.Collections.SortCriteria, Optional ByVal Filter() As IFilterCriteria = Nothing) As CustomEntityList(Of T)
            Dim list As New CustomEntityList(Of T)
            For Each r As CustomSubEntity In Find(Of CustomSubEntity)(Nothing, Sort, Filter)
                r.EntityName = EntityName
                list.Add(CType(CObj(r), T))
            Next
            Return list
        End Function

        ''' <summary>A new record of the current user's, written by its first Update.</summary>
        Public Function CreateCustomEntity() As T
            Dim record As New CustomSubEntity With {.EntityName = EntityName}
            record.LoadNew(Me)
            record.Fields("CREATEDATE", True) = Now
            record.Fields("MANAGERUSERNAME", True) = Framework.CurrentUser.DisplayName
            Return CType(CObj(record), T)
        End Function
    End Class

    ''' <summary>A record of a custom table, linked to contacts, companies and groups.</summary>
    Partial Public Class CustomSubEntity

        Public Sub SetContacts(ByVal List As Contacts.ContactList)
            SetLinks("CONTACT", List)
        End Sub
        Public Sub SetCompanies(ByVal List As Companies.CompanyList)
            SetLinks("COMPANY", List)
        End Sub
        Public Sub SetGroups(ByVal List As Groups.GroupList)
            SetLinks("GROUP", List)
        End Sub

        Public Sub ClearContacts()
            SetLinks("CONTACT", Nothing)
        End Sub
        Public Sub ClearCompanies()
            SetLinks("COMPANY", Nothing)
        End Sub
        Public Sub ClearGroups()
            SetLinks("GROUP", Nothing)
        End Sub

        Public Overrides Sub Update()
            Fields("EDITDATE", True) = Now
            MyBase.Update()
        End Sub
    End Class


End Namespace
