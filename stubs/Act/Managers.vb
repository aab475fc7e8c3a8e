' Stand-in for ACT!'s entity managers and the types they hand out. Each manager stands for one entity:
' its row in TBL_SYSENTITY (reporting view, table, key) and its fields in TBL_SYSFIELD, which become
' DBFieldDescriptors (Name = TABLE.COLUMN). Types, pick lists and users are read from their tables.
Imports System.ComponentModel
Imports Act.Framework.ComponentModel

Namespace Act.Framework.MutableEntities

    Public MustInherit Class MutableEntityManager
        Friend ReadOnly Framework As ActFramework
        Friend ReadOnly EntityName As String

        Friend Sub New(ByVal Framework As ActFramework, ByVal EntityName As String)
            Me.Framework = Framework
            Me.EntityName = EntityName
        End Sub

        Public Function GetFieldDescriptors() As DBFieldDescriptor()
            Dim result As New List(Of DBFieldDescriptor)
            For Each row As DataRow In Framework.Query("SELECT * FROM TBL_SYSFIELD WHERE ENTITYNAME = @p0 ORDER BY FIELDID", EntityName).Rows
                result.Add(NewFieldDescriptor(row))
            Next
            Return result.ToArray
        End Function

        ''' <summary>The entity's own kind of descriptor of a field (ContactFieldDescriptor...), as ACT! hands out.</summary>
        Friend Overridable Function NewFieldDescriptor(ByVal row As DataRow) As DBFieldDescriptor
            Return New DBFieldDescriptor(row)
        End Function
    End Class

End Namespace

Namespace Act.Framework.ComponentModel

    ''' <summary>One field (column) of an entity, named TABLE.COLUMN as in the database.</summary>
    Public Class DBFieldDescriptor
        Inherits PropertyDescriptor

        Public ReadOnly TableName As String
        Public ReadOnly ColumnName As String
        Friend ReadOnly ActDataType As String
        Friend ReadOnly PhysicalDataType As String
        Friend ReadOnly PickListID As String
        Private ReadOnly _DisplayName As String

        Friend Sub New(ByVal row As DataRow)
            MyBase.New(CStr(row("TABLENAME")) & "." & CStr(row("COLUMNNAME")), New Attribute() {})
            TableName = CStr(row("TABLENAME"))
            ColumnName = CStr(row("COLUMNNAME"))
            _DisplayName = CStr(row("DISPLAYNAME"))
            ActDataType = CStr(row("ACTDATATYPE"))
            PhysicalDataType = CStr(row("PHYDATATYPE"))
            PickListID = If(row.IsNull("PICKLISTID"), Nothing, CStr(row("PICKLISTID")))
        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return _DisplayName
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _DisplayName
        End Function

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Select Case PhysicalDataType
                    Case "DATETIME", "SMALLDATETIME" : Return GetType(Date)
                    Case "INT" : Return GetType(Integer)
                    Case "DECIMAL" : Return GetType(Decimal)
                    Case "BIT" : Return GetType(Boolean)
                    Case "UNIQUEIDENTIFIER" : Return GetType(Guid)
                    Case Else : Return GetType(String)
                End Select
            End Get
        End Property

        ' Values are read and written through the entities, not through the descriptor alone.
        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(Object)
            End Get
        End Property

        ''' <summary>A record's key (and the keys it refers to) is the database's own; every other field may be written.</summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return ActDataType = "KeyID"
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If TypeOf component Is EntityRecord Then Return CType(component, EntityRecord).GetValue(Me)
            Throw New NotSupportedException("No entity type of this stand-in holds " & Name & " yet.")
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' As ACT! does, a value set is announced to the record's listeners.
            If TypeOf component Is EntityRecord Then CType(component, EntityRecord).SetValue(Me, value) : CType(component, EntityRecord).Fields.OnFieldChanged(Name) : Return
            Throw New NotSupportedException("No entity type of this stand-in holds " & Name & " yet.")
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Namespace

Namespace Act.Framework.Contacts
    Public Class ContactManager
        Inherits MutableEntities.MutableEntityManager
        Friend Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework, "CONTACT")
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Companies
    Public Class CompanyManager
        Inherits MutableEntities.MutableEntityManager
        Friend Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework, "COMPANY")
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Groups
    Public Class GroupManager
        Inherits MutableEntities.MutableEntityManager
        Friend Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework, "GROUP")
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Opportunities
    Public Class OpportunityManager
        Inherits MutableEntities.MutableEntityManager
        Friend Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework, "OPPORTUNITY")
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Notes
    Public Class NoteManager
        Inherits MutableEntities.MutableEntityManager
        Friend Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework, "NOTE")
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Activities
    Public Class ActivityManager
        Inherits MutableEntities.MutableEntityManager
        Friend Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework, "ACTIVITY")
        End Sub

        Public Function GetActivityTypes() As ActivityType()
            Dim result As New List(Of ActivityType)
            For Each row As DataRow In Framework.Query("SELECT * FROM TBL_ACTIVITYTYPE ORDER BY ACTIVITYTYPEID").Rows
                result.Add(New ActivityType With {.Name = CStr(row("NAME")), .ActivityTypeId = CInt(row("ACTIVITYTYPEID")), .IsActive = CBool(row("ISACTIVE"))})
            Next
            Return result.ToArray
        End Function
    End Class

    Public Class ActivityType
        Public Property Name As String
    End Class
End Namespace

Namespace Act.Framework.Histories
    Public Class HistoryManager
        Inherits MutableEntities.MutableEntityManager
        Friend Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework, "HISTORY")
        End Sub

        Public Function GetHistoryTypes() As HistoryType()
            Dim result As New List(Of HistoryType)
            For Each row As DataRow In Framework.Query("SELECT * FROM TBL_HISTORYTYPE ORDER BY HISTORYTYPEID").Rows
                result.Add(New HistoryType With {.Name = CStr(row("NAME"))})
            Next
            Return result.ToArray
        End Function
    End Class

    Public Class HistoryType
        Public Property Name As String
    End Class
End Namespace

Namespace Act.Framework.PickLists
    Public Class PickListManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        ''' <summary>The field's pick list, or Nothing when the field has none.</summary>
        Public Function GetPickList(ByVal Field As DBFieldDescriptor) As PickList
            If Field.PickListID Is Nothing Then Return Nothing
            Dim list As New PickList
            For Each row As DataRow In Framework.Query("SELECT * FROM TBL_PICKLISTITEM WHERE PICKLISTID = @p0 ORDER BY ORDINAL", Field.PickListID).Rows
                list.Items.Add(New PickListItem With {.Value = CStr(row("VALUE"))})
            Next
            Return list
        End Function
    End Class

    Public Class PickList
        Public ReadOnly Property Items As New PickListItemCollection
    End Class

    Public Class PickListItem
        Public Property Value As String
    End Class
End Namespace

Namespace Act.Framework.CustomEntities
    ''' <summary>The custom tables: entities with ISCUSTOM = 1, each with its own table and fields.</summary>
    Public Class CustomEntityManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public Function GetSubEntityManager(Of T As CustomSubEntity)(ByVal Name As String) As CustomSubEntityManager(Of T)
            Dim entity As DataTable = Framework.Query("SELECT NAME FROM TBL_SYSENTITY WHERE ISCUSTOM = 1 AND (NAME = @p0 OR DISPLAYNAME = @p0)", Name)
            If entity.Rows.Count = 0 Then Throw New ArgumentException("There is no custom table named " & Name & ".", "Name")
            Return New CustomSubEntityManager(Of T)(Framework, CStr(entity.Rows(0)("NAME")))
        End Function
    End Class

    Public Class CustomSubEntityManager(Of T As CustomSubEntity)
        Inherits CustomEntityManager(Of T)
        Friend Sub New(ByVal Framework As ActFramework, ByVal EntityName As String)
            MyBase.New(Framework, EntityName)
        End Sub
    End Class

    ''' <summary>A record of a custom table.</summary>
    Public Class CustomSubEntity
    End Class
End Namespace

Namespace Act.Framework.Users
    Public Class User
        Friend Sub New(ByVal row As DataRow)
            ID = New Guid(CStr(row("USERID")))
            UserLogOn = CStr(row("LOGONNAME"))
            DisplayName = CStr(row("DISPLAYNAME"))
            Role = New Role With {.Name = CStr(row("ROLE"))}
        End Sub

        Public ReadOnly Property ID As Guid
        Public ReadOnly Property UserLogOn As String
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Role As Role
    End Class

    Public Class Role
        Public Property Name As String
    End Class
End Namespace
