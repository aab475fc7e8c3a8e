' Builds a catalog of ACT tables and their fields for a query engine, reading ACT's metadata views
' through the OLEDB helper when the controller is constructed. The constructor loads Tables first,
' then reads columns and attaches each one to its owning table through GetTable, so tables must
' exist before fields are resolved. HiddenField decides which fields stay out of the catalog.
Imports Act.Framework

Public Class TableController
    ''' <summary>
    ''' Created when the field is initialized, so the helper already exists when the constructor
    ''' hands it the framework.
    ''' </summary>
    Private _OLEDB As New OLEDB
    Private _ActFwk As ActFramework
    Private _Tables As New List(Of Table)
    Private _Fields As New List(Of Field)
    Private _Associations As New List(Of Association)

    Public ReadOnly Property ActFwk() As Framework.ActFramework
        Get
            Return _ActFwk
        End Get
    End Property

    Public ReadOnly Property OLEDB() As OLEDB
        Get
            Return _OLEDB
        End Get
    End Property

    Public ReadOnly Property Tables() As List(Of Table)
        Get
            Return _Tables
        End Get
    End Property

    Public ReadOnly Property Fields() As List(Of Field)
        Get
            Return _Fields
        End Get
    End Property

    Public ReadOnly Property Associations() As List(Of Association)
        Get
            Return _Associations
        End Get
    End Property

    Sub New(ByVal ActFwk As ActFramework)
        Try
            _ActFwk = ActFwk
            ' The helper gets the framework before the first GetData call, because both queries
            ' below run through it.
            Me.OLEDB.ActFwk = ActFwk

            ' The LEFT JOIN keeps tables that have no primary key, where Ordinal is null. The
            ' Ordinal = 1 filter keeps one row per table, taking the first key column when a key
            ' has several columns. Only displayed tables are loaded.
            Dim dtTables As DataTable = Me.OLEDB.GetData("SELECT * FROM ACT_TABLES LEFT JOIN ACT_PRIMARY_KEYS ON ACT_TABLES.Provider_ViewName = ACT_PRIMARY_KEYS.Table_Name WHERE (Ordinal Is Null Or Ordinal = 1) AND ACT_TABLES.IsDisplayed = 'True'")
            If Not dtTables Is Nothing Then
                Try

                    For Each row As DataRow In dtTables.Rows
                        Dim table As New Table

                        With table
                            .DisplayName = Me.OLEDB.GetValue(row, "DisplayName")
                            .Description = Me.OLEDB.GetValue(row, "Description")
                            .ProviderViewName = Me.OLEDB.GetValue(row, "Provider_ViewName")
                            .PrimaryKey = Me.OLEDB.GetValue(row, "Column_Name")

                            If .ProviderViewName = "ACCESSOR" Then 'ACT 5 uses User, ACT 6 uses Accessor
                                .DisplayName = "User"
                            End If
                        End With

                        Tables.Add(table)
                    Next


                    ' The column query also filters on displayed tables, so each column's
                    ' Provider_ViewName should resolve to a table loaded above.
                    Dim dtFields As DataTable = Me.OLEDB.GetData("SELECT ACT_COLUMNS.* FROM ACT_TABLES INNER JOIN ACT_COLUMNS ON ACT_Tables.Provider_ViewName = ACT_Columns.Provider_ViewName WHERE ACT_TABLES.IsDisplayed = 'True'")
                    Try
                        For Each rowField As DataRow In dtFields.Rows
                            ' GetTable matches the column's view name against the loaded tables
                            ' without regard to case.
                            Dim Field As New Field(GetTable(Me.OLEDB.GetValue(rowField, "Provider_ViewName")))
                            With Field
                                .DisplayName = Me.OLEDB.GetValue(rowField, "DisplayName")
                                .ActDataType = Me.OLEDB.GetValue(rowField, "ActDataType")
                                .PhysicalDataType = Me.OLEDB.GetValue(rowField, "PhyDataType")
                                .FunctionColumn = Me.OLEDB.GetValue(rowField, "FunctionColumn")
                                .PhysicalColumn = Me.OLEDB.GetValue(rowField, "Physical_Column")
                                .ViewName = Me.OLEDB.GetValue(rowField, "ViewName")
                            End With

                            If HiddenField(Field) = False Then
                                ' The empty Then branch drops KeyID columns that belong to a
                                ' different view than their table. For example, a KeyID field with
                                ' ViewName "CONTACT" under table "ACTIVITY" is skipped, while the
                                ' table's own KeyID is kept.
                                If Field.ActDataType = "KeyID" AndAlso Field.ViewName.ToUpper <> Field.Table.ProviderViewName.ToUpper Then
                                Else
                                    Field.Table.Fields.Add(Field)
                                End If
                            End If
                        Next
                    Finally
                        ' Disposing in Finally releases the column table even if handling a row
                        ' throws.
                        dtFields.Dispose()
                    End Try

                Finally
                    dtTables.Dispose()
                End Try
            Else
                ' Raised when the table query returns Nothing. The outer Catch passes it on
                ' unchanged.
                Throw New Exception("No data was recieved from ACT!")
            End If
        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
    End Sub

    'ADD STUFF TO THIS TO HIDE OR UNHIDE FIELDS VIEWABLE FROM THE QUERY ENGINE
    Private Function HiddenField(ByVal Field As Field) As Boolean
        ' Returns True to exclude a field. Rules are keyed on the table's view name and match
        ' either the physical column or the display name. Tables with no case here keep all their
        ' fields.
        Select Case Field.Table.ProviderViewName
            Case "ACCESSOR"
                If Field.DisplayName <> "Name" Then Return True 'Grab Name only
            Case "ACTIVITY"
                Select Case Field.PhysicalColumn
                    Case "TBL_ACCESSOR_ACTIVITY.ISACKNOWLEDGED", "TBL_ACCESSOR_ACTIVITY.ACTIVITYPRIORITYID", "TBL_ACTIVITY.ACTIVITYTYPEID", "TBL_ACTIVITY.EXTERNALID"
                        Return True
                End Select
                ' A field that matched none of the physical columns above is checked again by its
                ' display name.
                Select Case Field.DisplayName
                    Case "Isacknowledged", "Isinvitationsent", "Is Invitation Sent", "Isalarmed", "Isbanner", "Isevent", "Istimeless"
                        Return True
                End Select
            Case "OPPORTUNITY"
                Select Case Field.PhysicalColumn
                    Case "TBL_OPPORTUNITY.STATUSNUM"
                        Return True
                End Select
            Case "GROUP"
                Select Case Field.DisplayName
                    Case "Hassubgroup"
                        Return True
                End Select
            Case "HISTORY"
                Select Case Field.DisplayName
                    Case "HISTORYTYPEID"
                        Return True
                End Select

        End Select
        Return False
    End Function


    ''' <summary>
    ''' Scans the tables in load order and returns the first case-insensitive match. Returns Nothing
    ''' when no table matches.
    ''' </summary>
    Public Function GetTable(ByVal PViewName As String) As Table
        For Each t As Table In Tables
            If t.ProviderViewName.ToUpper = PViewName.ToUpper Then
                Return t
            End If
        Next
        Return Nothing
    End Function

End Class
