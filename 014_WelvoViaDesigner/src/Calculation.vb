' Recomputes a rolled-up value on a parent record from the child rows of a custom table, either by
' summing a numeric child field or by counting the children, and writes that value into a field of
' the parent. Each instance holds one relationship, a result field on the parent, an optional
' child field and the operation. Calculate finds the parent and its child rows, aggregates them,
' and saves the parent only when the value was set. Serialize and Deserialize store the definition
' as a RelationshipCalculation XML element, and Deserialize resolves the names back through the
' metadata manager.
Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports Act.Framework.MutableEntities
Imports System.Xml

Public Class Calculation
    ''' <summary>
    ''' Serialize writes these values as integers and Deserialize casts them back, so changing the
    ''' numbers would change the meaning of saved definitions.
    ''' </summary>
    Public Enum Operations
        Sum = 0
        CountChildRecords = 1
    End Enum

    Private _MetadataManager As MetaDataManager

    Private _Name As String
    Private _Relationship As Relationship

    Private _ResultField As Field

    Private _ChildField As Field

    Private _Operation As Operations

    ''' <summary>
    ''' Used before Deserialize, which needs the metadata manager to resolve the relationship by
    ''' name.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager
    End Sub

    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal Name As String, ByVal Relationship As Relationship, ByVal ResultField As Field, ByVal ChildField As Field, ByVal Operation As Operations)
        _MetadataManager = MetadataManager
        _Name = Name
        _Relationship = Relationship
        _ResultField = ResultField
        _ChildField = ChildField
        _Operation = Operation
    End Sub

    Public ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public ReadOnly Property Relationship() As Relationship
        Get
            Return _Relationship
        End Get
    End Property

    Public ReadOnly Property ResultField() As Field
        Get
            Return _ResultField
        End Get
    End Property

    Public ReadOnly Property ChildField() As Field
        Get
            Return _ChildField
        End Get
    End Property

    Public Property Operation() As Operations
        Get
            Return _Operation
        End Get
        Set(ByVal Value As Operations)
            _Operation = Value
        End Set
    End Property

    ''' <summary>
    ''' Includes ChildRecord itself in the count or sum.
    ''' </summary>
    Public Sub Calculate(ByVal ChildRecord As CustomSubEntity)
        Calculate(ChildRecord, False)
    End Sub

    ''' <summary>
    ''' When ExcludeChildRecord is True, the row whose ID matches ChildRecord is skipped. Errors are
    ''' logged and swallowed, so callers never see a failure.
    ''' </summary>
    Public Sub Calculate(ByVal ChildRecord As CustomSubEntity, ByVal ExcludeChildRecord As Boolean)
        ' Browse users skip the whole recalculation, so no parent is ever written for them.
        If Not Me.MetadataManager.IsBrowseUser Then
            Try
                Dim ParentTable As ACTEntity = Me.Relationship.ParentTable
                Dim ChildTable As CustomTable = Me.Relationship.ChildTable

                Dim ChildRows As CustomEntityList(Of CustomSubEntity) = Nothing
                Dim Result As Double = 0.0
                Dim ChildCount As Integer = 0
                Dim Aborted As Boolean = False
                Dim ExistingResult As String = ""
                Dim Parent As MutableEntity = Nothing

                ' The parent is found in one of two ways: through a child lookup field that holds
                ' the parent's key, or through the relationship's own parent link. Only the lookup
                ' path reads ExistingResult. On the other path the existing value stays empty, so
                ' a value is always written.
                If Me.Relationship.ChildTableField IsNot Nothing Then
                    Dim LookupValue As String = Me.Relationship.ChildTableField.FieldDescriptor.GetValue(ChildRecord)

                    ' An empty lookup value leaves Parent and ChildRows as Nothing, so nothing is
                    ' computed or saved.
                    If Not String.IsNullOrEmpty(LookupValue) Then
                        Parent = ParentTable(LookupValue)
                    End If

                    If Parent IsNot Nothing Then
                        ' Selects every child row whose lookup field equals the same value. That
                        ' is all siblings under this parent, including ChildRecord.
                        Dim LookupFilter As New Act.Framework.ComparisonFilterCriteria(DirectCast(Me.Relationship.ChildTableField.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, Act.Framework.ComparisonFilterCriteria.Operation.Equal, LookupValue)
                        ChildRows = ChildTable.GetRows(Nothing, LookupFilter)
                        ExistingResult = ResultField.GetValue(Parent)
                    End If
                Else
                    Parent = Me.Relationship.GetParentRecord(ChildRecord)
                    ' GetRows needs the parent cast to its concrete type. Any other record type
                    ' matches no case, so ChildRows stays Nothing and nothing happens.
                    Select Case ParentTable.ACTRecordType
                        Case RecordType.Individual
                            ChildRows = Me.Relationship.ChildTable.GetRows(DirectCast(Parent, Act.Framework.Contacts.Contact), Nothing)

                        Case RecordType.Company
                            ChildRows = Me.Relationship.ChildTable.GetRows(DirectCast(Parent, Act.Framework.Companies.Company), Nothing)

                        Case RecordType.Group
                            ChildRows = Me.Relationship.ChildTable.GetRows(DirectCast(Parent, Act.Framework.Groups.Group), Nothing)

                    End Select
                End If

                If ChildRows IsNot Nothing Then
                    For Each SubRecord As CustomSubEntity In ChildRows
                        If ExcludeChildRecord AndAlso SubRecord.ID.ToString = ChildRecord.ID.ToString Then Continue For
                        Select Case Me.Operation
                            Case Operations.CountChildRecords
                                ChildCount += 1

                            Case Operations.Sum
                                ' The value is converted implicitly to Double. An empty or
                                ' non-numeric value throws, and the Catch below then abandons the
                                ' whole calculation.
                                Dim ChildValue As Double = Me.ChildField.FieldDescriptor.GetValue(SubRecord)
                                Result += ChildValue

                        End Select
                    Next

                    Select Case Me.Operation
                        Case Operations.CountChildRecords
                            ' Compares a string with an Integer through implicit numeric
                            ' conversion. For example, an existing "3" and a count of 3 are equal,
                            ' so Aborted is set and the parent is not saved.
                            If String.IsNullOrEmpty(ExistingResult) OrElse ExistingResult <> ChildCount Then
                                ' A result field of any other type gets no value, but Aborted
                                ' stays False, so Update is still called.
                                Select Case ResultField.ACTFieldType
                                    Case MetaDataManager.FieldDataTypes.Number
                                        ResultField.FieldDescriptor.SetValue(Parent, ChildCount)

                                    Case MetaDataManager.FieldDataTypes.Currency
                                        ResultField.FieldDescriptor.SetValue(Parent, ChildCount)

                                    Case MetaDataManager.FieldDataTypes.Decimal

                                        ResultField.FieldDescriptor.SetValue(Parent, ChildCount)
                                End Select
                            Else
                                Aborted = True
                            End If

                        Case Operations.Sum
                            ' The comparison is numeric, so an existing "10.00" and a sum of 10
                            ' count as unchanged.
                            If String.IsNullOrEmpty(ExistingResult) OrElse ExistingResult <> Result Then
                                Select Case ResultField.ACTFieldType
                                    Case MetaDataManager.FieldDataTypes.Number
                                        ' CInt rounds half to even, so a sum of 2.5 is stored as 2
                                        ' and 3.5 as 4.
                                        ResultField.FieldDescriptor.SetValue(Parent, CInt(Result))

                                    Case MetaDataManager.FieldDataTypes.Currency
                                        ResultField.FieldDescriptor.SetValue(Parent, CDec(Result))

                                    Case MetaDataManager.FieldDataTypes.Decimal

                                        ResultField.FieldDescriptor.SetValue(Parent, CDec(Result))
                                End Select
                            Else
                                Aborted = True
                            End If

                    End Select

                    ' Saves the parent only when a value was set or the type fell through.
                    ' Unchanged results skip the database write.
                    If Not Aborted Then
                        Parent.Update()
                    End If

                End If
            Catch ex As Exception
                Log.WriteToLog("Unable to run calculation.", ex, Log.DiagnosticLevel.ErrorLog, 1, False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes nothing without a relationship. WriteEndElement sits outside the Try, so the element
    ''' is closed even if writing an attribute fails.
    ''' </summary>
    Friend Sub Serialize(ByRef xw As XmlWriter)
        If Relationship IsNot Nothing Then
            xw.WriteStartElement("RelationshipCalculation")
            Try
                xw.WriteAttributeString("Name", Name)
                If Relationship IsNot Nothing Then
                    xw.WriteAttributeString("Relationship", Relationship.RelationshipName)
                End If
                If ResultField IsNot Nothing Then
                    xw.WriteAttributeString("ResultField", ResultField.FieldAlias)
                End If
                If ChildField IsNot Nothing Then
                    xw.WriteAttributeString("ChildField", ChildField.FieldAlias)
                Else

                End If

                ' The operation is written as its integer value, which Deserialize reads back with
                ' CInt.
                xw.WriteAttributeString("Operation", CInt(Operation))
            Catch ex As Exception
                Log.WriteToLog("There was an error saving a calculation.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
            xw.WriteEndElement()
        End If
    End Sub

    ''' <summary>
    ''' Expects the reader to be positioned on the element, because the attributes are read by name
    ''' from the current node.
    ''' </summary>
    Friend Sub Deserialize(ByVal reader As XmlReader)
        If reader.LocalName = "RelationshipCalculation" Then
            _Name = reader("Name")
            _Relationship = MetadataManager.GetRelationship(reader("Relationship"))
            ' If the relationship name does not resolve, the fields and operation stay unset.
            If Relationship IsNot Nothing Then
                _ResultField = Relationship.ParentTable.GetField(reader("ResultField"))
                ' The ChildField attribute is optional because only Sum reads ChildField in
                ' Calculate. When the attribute is absent, the field stays Nothing.
                If reader("ChildField") IsNot Nothing Then _ChildField = Relationship.ChildTable.GetField(reader("ChildField"))
                Operation = CInt(reader("Operation"))
            End If
        End If
    End Sub
End Class
