' Gives scripts attached to a custom-entity form a base class of helpers built on the Act
' framework, UI application, form and metadata manager passed to the constructor. Nearly every
' member works through SubEntityForm: field values are read and written on its SubEntity by
' display name, controls are found by scanning its Table.Controls, and related rows are fetched
' from custom tables obtained through MetadataManager.CTM. Contact, company and group helpers act
' on the first entity linked to the current record, or on an entity the caller passes in.
' Activity, history, pick-list and auto-number helpers compose these lookups. Writes to records
' call Update at once, so each assignment is persisted individually rather than batched.
#Region " Imports "

Imports System
Imports System.Reflection

Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports Act.Framework.Activities
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Histories
Imports Act.Framework.Users

Imports Act.Shared.Collections
Imports Act.UI
#End Region

''' <summary>
''' Implements IScript with empty overridable event handlers, so a derived script overrides only the
''' events it needs and inherits the helpers below; every helper assumes the constructor received a
''' non-null form.
''' </summary>
Public Class CustomEntityScriptBaseClass
    Implements WelvoVia.Designer.IScript


    ''' <summary>
    ''' The four public fields are set only by the constructor and are read directly by the helpers;
    ''' replacing them after construction redirects every later lookup.
    ''' </summary>
    Public ACTFwk As Act.Framework.ActFramework
    Public ACTUI As Act.UI.ActApplication
    Public MetadataManager As MetaDataManager
    Public SubEntityForm As SubEntityForm
    ''' <summary>
    ''' Backing value for the read-only Version property; nothing in this class changes it after
    ''' initialisation.
    ''' </summary>
    Dim _Version As String = "1.0"

#Region " Optional Events "

    ''' <summary>
    ''' Do not remove this basic skeleton for AddField events.  This is here as a guide for other events 
    ''' that will be added in the future.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs) Implements IScript.OnBeforeClose
    End Sub

    ''' <summary>
    ''' Do not remove this basic skeleton for AddField events.  This is here as a guide for other events 
    ''' that will be added in the future.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs) Implements IScript.OnFieldChange
    End Sub

    ''' <summary>
    ''' Do not remove this basic skeleton for AddField events.  This is here as a guide for other events 
    ''' that will be added in the future.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub OnLoad(ByVal e As ScriptOnLoadEventArgs) Implements IScript.OnLoad
    End Sub
#End Region

#Region " General Members "

    ''' <summary>
    ''' Stores the four collaborators without validation, so a Nothing argument surfaces later as a
    ''' failure inside whichever helper first uses it.
    ''' </summary>
    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, _
                   ByVal ACTUI As Act.UI.ActApplication, _
                   ByVal SubEntityForm As SubEntityForm, _
                   ByVal MetadataManager As MetaDataManager)

        Me.ACTFwk = ACTFwk
        Me.ACTUI = ACTUI
        Me.SubEntityForm = SubEntityForm
        Me.MetadataManager = MetadataManager
    End Sub

    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property

    ''' <summary>
    ''' DebuggerStepThrough keeps the debugger from stepping into this helper; Launch is called only
    ''' when no debugger is already attached, so repeated calls do not prompt again.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub LaunchDebugger()
        If System.Diagnostics.Debugger.IsAttached = False Then
            System.Diagnostics.Debugger.Launch()
        End If
    End Sub

#End Region

#Region " Custom Entity Related "

    ''' <summary>
    ''' The record currently shown on the form; the value helpers read and update this same object
    ''' through SubEntityForm.SubEntity.
    ''' </summary>
    Public Overridable ReadOnly Property Record() As CustomSubEntity
        Get
            Return Me.SubEntityForm.SubEntity
        End Get
    End Property

    ''' <summary>
    ''' Finds the form control through GetField and reads the current record's value via that
    ''' control's field descriptor, so DisplayName must name a control on the form or GetField
    ''' returns Nothing and the call fails. A null or empty stored value is normalised to "".
    ''' </summary>
    Public Overridable Function GetLookupID(ByVal DisplayName As String) As String
        Dim LookupResult As String = Me.GetField(DisplayName).Field.FieldDescriptor.GetValue(Me.SubEntityForm.SubEntity)

        If String.IsNullOrEmpty(LookupResult) Then
            Return ""
        Else
            Return LookupResult
        End If
    End Function

    ''' <summary>
    ''' Returns the rows of ChildTableName whose ChildTableFieldDescriptor field equals the current
    ''' record's Id, i.e. children pointing at this record. An unknown table yields Nothing; an
    ''' unknown field name throws, since display-name matching is exact.
    ''' </summary>
    Public Overridable Function GetChildRecords(ByVal ChildTableName As String, ByVal ChildTableFieldDescriptor As String) As CustomEntityList(Of CustomSubEntity)
        Dim ChildTable As CustomTable = Me.MetadataManager.CTM.CustomTable(ChildTableName)

        If Not ChildTable Is Nothing Then
            Dim FieldDesc As ACTFieldDescriptor = Me.GetFieldDescriptor(ChildTableName, ChildTableFieldDescriptor)
            If Not FieldDesc Is Nothing Then
                Dim fc As New ComparisonFilterCriteria(FieldDesc.FieldDescriptor, ComparisonFilterCriteria.Operation.Equals, Me.SubEntityForm.SubEntity.Id)
                Return ChildTable.GetRows(Nothing, fc)
            Else
                Throw New System.Exception("Invalid Field Name.  Field names are case-sensative.")
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Resolves the parent through the foreign key, then returns every row of this form's own table
    ''' whose foreign key holds the same parent Id, which includes the current record itself. No
    ''' parent yields Nothing; an unknown key field throws. If the form has no CustomTable the
    ''' function reaches its end and returns Nothing.
    ''' </summary>
    Public Overridable Function GetSiblingRecords(ByVal ParentTableName As String, ByVal ForeignKeyName As String) As CustomEntityList(Of CustomSubEntity)
        Dim ParentRecord As CustomSubEntity = Me.GetParentRecord(ParentTableName, ForeignKeyName)

        If Not ParentRecord Is Nothing Then
            Dim ChildTable As CustomTable = Me.SubEntityForm.CustomTable
            If Not ChildTable Is Nothing Then
                Dim FieldDesc As ACTFieldDescriptor = Me.GetFieldDescriptor(ChildTable.Name, ForeignKeyName)
                If Not FieldDesc Is Nothing Then
                    Dim fc As New ComparisonFilterCriteria(FieldDesc.FieldDescriptor, ComparisonFilterCriteria.Operation.Equals, ParentRecord.Id.ToString())
                    Return ChildTable.GetRows(Nothing, fc)
                Else
                    Throw New System.Exception("Invalid Field Name.  Field names are case-sensative.")
                End If
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Linear scan of the named table's fields by exact display name; the first match wins and no
    ''' match returns Nothing. The table is not checked for Nothing before its fields are
    ''' enumerated.
    ''' </summary>
    Public Overridable Function GetFieldDescriptor(ByVal TableName As String, ByVal DisplayName As String) As ACTFieldDescriptor
        Dim ParentTable As CustomTable = Me.MetadataManager.CTM.CustomTable(TableName)
        For Each Field As Field In ParentTable.FieldDescriptors
            If Field.DisplayName = DisplayName Then
                Return Field.FieldDescriptor
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads from the current record the first field of the form's table whose display name
    ''' matches, returning "" when none does, so a missing field and an empty value look alike to
    ''' the caller.
    ''' </summary>
    Public Overridable Function GetValue(ByVal DisplayName As String) As String
        For Each Field As Field In Me.SubEntityForm.CustomTable.FieldDescriptors
            If Field.DisplayName = DisplayName Then
                Return Field.GetValue(Me.SubEntityForm.SubEntity)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Default property, so a script can write Me("Field") = value, as
    ''' PopulateFieldFromAnotherTable does. Related-entity fields are skipped, the first writable
    ''' match is set, and the record is updated immediately; an unmatched name is ignored silently.
    ''' </summary>
    Default Public Overridable WriteOnly Property SetValue(ByVal DisplayName As String) As Object
        Set(ByVal value As Object)
            For Each Field As Field In Me.SubEntityForm.CustomTable.FieldDescriptors
                If (Field.DisplayName = DisplayName) AndAlso (Not Field.IsRelatedEntityField) Then
                    Field.SetValue(Me.SubEntityForm.SubEntity, value)
                    Me.SubEntityForm.SubEntity.Update()
                    Exit For
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Only controls whose exact runtime type is ACTFieldControl are considered, unlike Visible and
    ''' Enabled which also accept subclasses. A control with a field descriptor matches on its
    ''' display name; one without a descriptor but with a relationship matches on the relationship
    ''' name. No match returns Nothing.
    ''' </summary>
    Public ReadOnly Property GetField(ByVal DisplayName As String) As ACTFieldControl
        Get
            For Each ctrl As System.Windows.Forms.Control In Me.SubEntityForm.Table.Controls
                If ctrl.GetType() Is GetType(ACTFieldControl) Then
                    If Not CType(ctrl, ACTFieldControl).FieldDescriptor Is Nothing Then
                        If CType(ctrl, ACTFieldControl).FieldDescriptor.DisplayName = DisplayName Then
                            Return ctrl
                        End If
                    ElseIf Not CType(ctrl, ACTFieldControl).Relationship Is Nothing Then
                        If CType(ctrl, ACTFieldControl).Relationship.RelationshipName = DisplayName Then
                            Return CType(ctrl, ACTFieldControl)
                        End If
                    End If
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' ctrl is typed Object here, so FieldDescriptor, Visible and Enabled are resolved late-bound
    ''' at run time. The getter returns Nothing when no control matches, which converts to False;
    ''' the setter changes only the first matching control.
    ''' </summary>
    Public Overridable Property Visible(ByVal DisplayName As String) As Boolean
        Get
            For Each ctrl In Me.SubEntityForm.Table.Controls
                If ctrl.GetType() Is GetType(ACTFieldControl) OrElse ctrl.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If ctrl.FieldDescriptor IsNot Nothing AndAlso ctrl.FieldDescriptor.DisplayName = DisplayName Then
                        Return ctrl.Visible
                    End If
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As Boolean)
            For Each ctrl In Me.SubEntityForm.Table.Controls
                If ctrl.GetType() Is GetType(ACTFieldControl) OrElse ctrl.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If ctrl.FieldDescriptor IsNot Nothing AndAlso ctrl.FieldDescriptor.DisplayName = DisplayName Then
                        ctrl.Visible = value
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Same search as Visible: exact type or subclass of ACTFieldControl with a matching descriptor
    ''' display name, returning False when absent and changing only the first match on set.
    ''' </summary>
    Public Overridable Property Enabled(ByVal DisplayName As String) As Boolean
        Get
            For Each ctrl In Me.SubEntityForm.Table.Controls
                If ctrl.GetType() Is GetType(ACTFieldControl) OrElse ctrl.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If ctrl.FieldDescriptor IsNot Nothing AndAlso ctrl.FieldDescriptor.DisplayName = DisplayName Then
                        Return ctrl.Enabled
                    End If
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As Boolean)
            For Each ctrl In Me.SubEntityForm.Table.Controls
                If ctrl.GetType() Is GetType(ACTFieldControl) OrElse ctrl.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If ctrl.FieldDescriptor IsNot Nothing AndAlso ctrl.FieldDescriptor.DisplayName = DisplayName Then
                        ctrl.Enabled = value
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property


#End Region

#Region " Parent Related "

    ''' <summary>
    ''' The three parent getters return every contact, company or group linked to the current
    ''' record; the single-argument field helpers below index element 0, so they act on the first
    ''' link only.
    ''' </summary>
    Public Overridable Function GetParentContacts() As Act.Framework.Contacts.ContactList
        Return Me.SubEntityForm.SubEntity.GetContacts(Nothing)
    End Function

    Public Overridable Function GetParentCompanies() As Act.Framework.Companies.CompanyList
        Return Me.SubEntityForm.SubEntity.GetCompanies(Nothing)
    End Function

    Public Overridable Function GetParentGroups() As Act.Framework.Groups.GroupList
        Return Me.SubEntityForm.SubEntity.GetGroups(Nothing)
    End Function

    'Contacts
    Public Overridable Function GetContactFieldValue(ByVal FieldDisplayName As String) As Object
        ' An empty contact list makes index 0 throw; that and any read failure are caught and
        ' turned into Nothing, whereas a found contact lacking the field yields "", so callers can
        ' tell the two apart.
        Try
            Return Me.GetContactFieldValue(Me.GetParentContacts(0), FieldDisplayName)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Matches the display name against all contact field descriptors, then reads the value by the
    ''' descriptor's internal Name. Returns "" when no descriptor has that display name.
    ''' </summary>
    Public Overridable Function GetContactFieldValue(ByVal Contact As Act.Framework.Contacts.Contact, ByVal FieldDisplayName As String) As Object
        Dim ContactFieldDescs() As Act.Framework.Contacts.ContactFieldDescriptor = MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors
        For i As Integer = 0 To ContactFieldDescs.Length - 1
            Dim FieldDesc As Act.Framework.ComponentModel.DBFieldDescriptor = CType(ContactFieldDescs(i), Act.Framework.ComponentModel.DBFieldDescriptor)
            If FieldDesc.DisplayName = FieldDisplayName Then
                Return Contact.Fields.Item(FieldDesc.Name, True)
            End If
        Next
        Return ""
    End Function

    Public Overridable Sub SetContactFieldValue(ByVal FieldDisplayName As String, ByVal Value As Object)
        Try
            ' Writes to the first linked contact. Any exception, including having no linked
            ' contact or a failed conversion, is passed on to the caller.
            Me.SetContactFieldValue(Me.GetParentContacts(0), FieldDisplayName, Value)
        Catch ex As System.Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The loop does not stop at the first match, so every descriptor sharing the display name is
    ''' written and Update runs once per match. An unparsable date leaves the field unchanged while
    ''' Update is still called; a display name with no descriptor does nothing.
    ''' </summary>
    Public Overridable Sub SetContactFieldValue(ByVal Contact As Act.Framework.Contacts.Contact, ByVal FieldDisplayName As String, ByVal Value As Object)
        Dim ContactFieldDescs() As Act.Framework.Contacts.ContactFieldDescriptor = MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors
        For i As Integer = 0 To ContactFieldDescs.Length - 1
            Dim FieldDesc As Act.Framework.ComponentModel.DBFieldDescriptor = CType(ContactFieldDescs(i), Act.Framework.ComponentModel.DBFieldDescriptor)
            If FieldDesc.DisplayName = FieldDisplayName Then

                Select Case FieldDesc.ACTFieldType
                    Case Act.Framework.Database.FieldDataType.Decimals, Act.Framework.Database.FieldDataType.Currency
                        ' Decimal, Integer and Boolean values are converted with CType, which
                        ' throws if the value cannot be converted. The wrapper overload
                        ' passes that exception on to its caller.
                        Contact.Fields.Item(FieldDesc.Name, True) = CType(Value, Decimal)
                    Case Act.Framework.Database.FieldDataType.Date, Act.Framework.Database.FieldDataType.DateTime, Act.Framework.Database.FieldDataType.Time
                        Dim d As DateTime
                        If Date.TryParse(Value, d) Then
                            Contact.Fields.Item(FieldDesc.Name, True) = d
                        End If
                    Case Act.Framework.Database.FieldDataType.Int
                        Contact.Fields.Item(FieldDesc.Name, True) = CType(Value, Integer)
                    Case Act.Framework.Database.FieldDataType.Yes_No
                        Contact.Fields.Item(FieldDesc.Name, True) = CType(Value, Boolean)
                    Case Else
                        Contact.Fields.Item(FieldDesc.Name, True) = CType(Value, String)
                End Select
                Contact.Update()
            End If
        Next
    End Sub

    'Companies
    Public Overridable Function GetCompanyFieldValue(ByVal FieldDisplayName As String) As Object
        ' Mirrors GetContactFieldValue for the first linked company: no company or any failure
        ' yields Nothing, an unknown field yields "".
        Try
            Return Me.GetCompanyFieldValue(Me.GetParentCompanies(0), FieldDisplayName)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Display name is translated to the descriptor's internal Name before reading; the first
    ''' descriptor with that display name decides the result.
    ''' </summary>
    Public Overridable Function GetCompanyFieldValue(ByVal Company As Act.Framework.Companies.Company, ByVal FieldDisplayName As String) As Object
        Dim CompanyFieldDescs() As Act.Framework.Companies.CompanyFieldDescriptor = MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors
        For i As Integer = 0 To CompanyFieldDescs.Length - 1
            Dim FieldDesc As Act.Framework.ComponentModel.DBFieldDescriptor = CType(CompanyFieldDescs(i), Act.Framework.ComponentModel.DBFieldDescriptor)
            If FieldDesc.DisplayName = FieldDisplayName Then
                Return Company.Fields.Item(FieldDesc.Name, True)
            End If
        Next
        Return ""
    End Function

    Public Overridable Sub SetCompanyFieldValue(ByVal FieldDisplayName As String, ByVal Value As Object)
        Try
            ' Writes to the first linked company. Every exception is passed on to the caller.
            Me.SetCompanyFieldValue(Me.GetParentCompanies(0), FieldDisplayName, Value)
        Catch ex As System.Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same type-driven conversion as the contact version: decimals and currency through Decimal,
    ''' dates through TryParse, integers, yes/no through Boolean, everything else as a string. Every
    ''' matching descriptor is written and followed by Update.
    ''' </summary>
    Public Overridable Sub SetCompanyFieldValue(ByVal Company As Act.Framework.Companies.Company, ByVal FieldDisplayName As String, ByVal Value As Object)
        Dim CompanyFieldDescs() As Act.Framework.Companies.CompanyFieldDescriptor = MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors
        For i As Integer = 0 To CompanyFieldDescs.Length - 1
            Dim FieldDesc As Act.Framework.ComponentModel.DBFieldDescriptor = CType(CompanyFieldDescs(i), Act.Framework.ComponentModel.DBFieldDescriptor)
            If FieldDesc.DisplayName = FieldDisplayName Then

                Select Case FieldDesc.ACTFieldType
                    Case Act.Framework.Database.FieldDataType.Decimals, Act.Framework.Database.FieldDataType.Currency
                        Company.Fields.Item(FieldDesc.Name, True) = CType(Value, Decimal)
                    Case Act.Framework.Database.FieldDataType.Date, Act.Framework.Database.FieldDataType.DateTime, Act.Framework.Database.FieldDataType.Time
                        Dim d As DateTime
                        If Date.TryParse(Value, d) Then
                            Company.Fields.Item(FieldDesc.Name, True) = d
                        End If
                    Case Act.Framework.Database.FieldDataType.Int
                        Company.Fields.Item(FieldDesc.Name, True) = CType(Value, Integer)
                    Case Act.Framework.Database.FieldDataType.Yes_No
                        Company.Fields.Item(FieldDesc.Name, True) = CType(Value, Boolean)
                    Case Else
                        Company.Fields.Item(FieldDesc.Name, True) = CType(Value, String)
                End Select
                Company.Update()
            End If
        Next
    End Sub

    'Groups 
    Public Overridable Function GetGroupFieldValue(ByVal FieldDisplayName As String) As Object
        ' Mirrors the contact and company readers for the first linked group, collapsing a missing
        ' group or any exception into Nothing.
        Try
            Return Me.GetGroupFieldValue(Me.GetParentGroups(0), FieldDisplayName)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns "" when no group field descriptor has the display name; otherwise reads by internal
    ''' Name.
    ''' </summary>
    Public Overridable Function GetGroupFieldValue(ByVal Group As Act.Framework.Groups.Group, ByVal FieldDisplayName As String) As Object
        Dim GroupFieldDescs() As Act.Framework.Groups.GroupFieldDescriptor = MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors
        For i As Integer = 0 To GroupFieldDescs.Length - 1
            Dim FieldDesc As Act.Framework.ComponentModel.DBFieldDescriptor = CType(GroupFieldDescs(i), Act.Framework.ComponentModel.DBFieldDescriptor)
            If FieldDesc.DisplayName = FieldDisplayName Then
                Return Group.Fields.Item(FieldDesc.Name, True)
            End If
        Next
        Return ""
    End Function

    Public Overridable Sub SetGroupFieldValue(ByVal FieldDisplayName As String, ByVal Value As Object)
        Try
            ' Writes to the first linked group. Every exception is passed on to the caller.
            Me.SetGroupFieldValue(Me.GetParentGroups(0), FieldDisplayName, Value)
        Catch ex As System.Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same conversion table as the contact and company setters and updates the group
    ''' after each matching descriptor; CType failures propagate to the caller.
    ''' </summary>
    Public Overridable Sub SetGroupFieldValue(ByVal Group As Act.Framework.Groups.Group, ByVal FieldDisplayName As String, ByVal Value As Object)
        Dim GroupFieldDescs() As Act.Framework.Groups.GroupFieldDescriptor = MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors
        For i As Integer = 0 To GroupFieldDescs.Length - 1
            Dim FieldDesc As Act.Framework.ComponentModel.DBFieldDescriptor = CType(GroupFieldDescs(i), Act.Framework.ComponentModel.DBFieldDescriptor)
            If FieldDesc.DisplayName = FieldDisplayName Then

                Select Case FieldDesc.ACTFieldType
                    Case Act.Framework.Database.FieldDataType.Decimals, Act.Framework.Database.FieldDataType.Currency
                        Group.Fields.Item(FieldDesc.Name, True) = CType(Value, Decimal)
                    Case Act.Framework.Database.FieldDataType.Date, Act.Framework.Database.FieldDataType.DateTime, Act.Framework.Database.FieldDataType.Time
                        Dim d As DateTime
                        If Date.TryParse(Value, d) Then
                            Group.Fields.Item(FieldDesc.Name, True) = d
                        End If
                    Case Act.Framework.Database.FieldDataType.Int
                        Group.Fields.Item(FieldDesc.Name, True) = CType(Value, Integer)
                    Case Act.Framework.Database.FieldDataType.Yes_No
                        Group.Fields.Item(FieldDesc.Name, True) = CType(Value, Boolean)
                    Case Else
                        Group.Fields.Item(FieldDesc.Name, True) = CType(Value, String)
                End Select
                Group.Update()
            End If
        Next
    End Sub
#End Region

#Region " Sibling Related "

    ''' <summary>
    ''' Returns the rows of this form's custom table that are attached to the first contact linked
    ''' to the current record. No linked contact, or any exception, gives Nothing rather than an
    ''' empty list, so callers must check before iterating.
    ''' </summary>
    Public Overridable Function GetContactSiblingRecords() As CustomEntityList(Of CustomSubEntity)
        Try
            Dim ParentContacts As Act.Framework.Contacts.ContactList = Me.SubEntityForm.SubEntity.GetContacts(Nothing)
            If ParentContacts.Count > 0 Then
                Return Me.SubEntityForm.CustomTable.GetRows(ParentContacts(0), Nothing)
            End If
            Return Nothing
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Company counterpart of GetContactSiblingRecords: rows of this form's table linked to the
    ''' first linked company, with Nothing for no company or any failure.
    ''' </summary>
    Public Function GetCompanySiblingRecords() As CustomEntityList(Of CustomSubEntity)
        Try
            Dim ParentCompanies As Act.Framework.Companies.CompanyList = Me.SubEntityForm.SubEntity.GetCompanies(Nothing)
            If ParentCompanies.Count > 0 Then
                Return Me.SubEntityForm.CustomTable.GetRows(ParentCompanies(0), Nothing)
            End If
            Return Nothing
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Group counterpart: rows of this form's table linked to the first linked group; Nothing when
    ''' there is none or the query fails.
    ''' </summary>
    Public Function GetGroupSiblingRecords() As CustomEntityList(Of CustomSubEntity)
        Try
            Dim ParentGroups As Act.Framework.Groups.GroupList = Me.SubEntityForm.SubEntity.GetGroups(Nothing)
            If ParentGroups.Count > 0 Then
                Return Me.SubEntityForm.CustomTable.GetRows(ParentGroups(0), Nothing)
            End If
            Return Nothing
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' First tries a direct lookup by DisplayName with FieldNameType value 2; if that throws, it
    ''' scans the form's own table descriptors and reads through the matching Field. The fallback
    ''' therefore only works for records sharing the form's table layout, and an unmatched name
    ''' gives "".
    ''' </summary>
    Public Overridable Function GetSubEntityRecordValue(ByVal SiblingRecord As CustomSubEntity, ByVal DisplayName As String) As String
        Try
            Return CStr(SiblingRecord.Fields.Item(DisplayName, CType(2, Act.Framework.MutableEntities.FieldNameType)))
        Catch ex As System.Exception
            For Each Field As Field In Me.SubEntityForm.CustomTable.FieldDescriptors
                If Field.DisplayName = DisplayName Then
                    Return CStr(Field.GetValue(SiblingRecord))
                End If
            Next
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Writes by the same FieldNameType value 2 lookup with no fallback and no type conversion,
    ''' then updates at once, so a bad name or incompatible value throws to the caller.
    ''' </summary>
    Public Overridable Sub SetSubEntityRecordValue(ByVal SiblingRecord As CustomSubEntity, ByVal DisplayName As String, ByVal Value As Object)
        SiblingRecord.Fields.Item(DisplayName, CType(2, Act.Framework.MutableEntities.FieldNameType)) = Value
        SiblingRecord.Update()
    End Sub

#End Region

#Region " Pick List Related "

    Public Overridable Sub AddPickListItem(ByVal DisplayName As String, ByVal Value As String)
        ' Controls in the table that are not ACTFieldControl are skipped. Only the first
        ' control with a matching display name is changed.
        For Each c As System.Windows.Forms.Control In Me.SubEntityForm.Table.Controls
            Dim ctrl As ACTFieldControl = TryCast(c, ACTFieldControl)
            If (ctrl IsNot Nothing) AndAlso (ctrl.FieldDescriptor IsNot Nothing) AndAlso (ctrl.FieldDescriptor.DisplayName = DisplayName) Then
                ctrl.AddPickListItem(Value)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same search as AddPickListItem; only the first matching control loses the value.
    ''' </summary>
    Public Overridable Sub RemovePickListItem(ByVal DisplayName As String, ByVal Value As String)
        For Each c As System.Windows.Forms.Control In Me.SubEntityForm.Table.Controls
            Dim ctrl As ACTFieldControl = TryCast(c, ACTFieldControl)
            If (ctrl IsNot Nothing) AndAlso (ctrl.FieldDescriptor IsNot Nothing) AndAlso (ctrl.FieldDescriptor.DisplayName = DisplayName) Then
                ctrl.RemovePickListItem(Value)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears the list of the first matching field control only; other controls sharing the display
    ''' name keep their items.
    ''' </summary>
    Public Overridable Sub ClearPickListItems(ByVal DisplayName As String)
        For Each c As System.Windows.Forms.Control In Me.SubEntityForm.Table.Controls
            Dim ctrl As ACTFieldControl = TryCast(c, ACTFieldControl)
            If (ctrl IsNot Nothing) AndAlso (ctrl.FieldDescriptor IsNot Nothing) AndAlso (ctrl.FieldDescriptor.DisplayName = DisplayName) Then
                ctrl.ClearPickListItems()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the first matching control's full pick list, or an empty array when no control
    ''' matches, so callers can iterate without a null check.
    ''' </summary>
    Public Overridable ReadOnly Property GetFullPickList(ByVal DisplayName As String) As String()
        Get
            For Each c As System.Windows.Forms.Control In Me.SubEntityForm.Table.Controls
                Dim ctrl As ACTFieldControl = TryCast(c, ACTFieldControl)
                If (ctrl IsNot Nothing) AndAlso (ctrl.FieldDescriptor IsNot Nothing) AndAlso (ctrl.FieldDescriptor.DisplayName = DisplayName) Then
                    Return ctrl.GetFullPickList
                End If
            Next
            Return New String() {}
        End Get
    End Property

#End Region

#Region " Silent Activity "

    ''' <summary>
    ''' User is found by exact logon name and type by exact name, first match each. If either is
    ''' missing, Nothing is returned and nothing is created. Otherwise the activity is created for
    ''' that user, ScheduleWith is attached, text fields are set and Update persists it before
    ''' returning.
    ''' </summary>
    Public Overridable Function CreateActivitySilent(ByVal sActivityType As String, ByVal StartTime As DateTime, ByVal EndTime As DateTime, ByVal UserName As String, ByVal ScheduleWith As Contact, ByVal Regarding As String, ByVal Details As String) As ActivityTemplate
        Dim User As User = Nothing
        For Each loopUser As User In MetadataManager.ActFwk.Users.Users
            If loopUser.UserLogOn = UserName Then
                User = loopUser
                Exit For
            End If
        Next

        Dim ActType As ActivityType = Nothing
        For Each loopType As ActivityType In MetadataManager.ActFwk.Activities.GetActivityTypes
            If loopType.Name = sActivityType Then
                ActType = loopType
                Exit For
            End If
        Next

        If User IsNot Nothing AndAlso ActType IsNot Nothing Then
            Dim NewActivity As ActivityTemplate = MetadataManager.ActFwk.Activities.CreateActivity(ActType, StartTime, EndTime, User.Id)

            NewActivity.ActivityContacts.Add(ScheduleWith)
            NewActivity.Details = Details
            NewActivity.Regarding = Regarding
            NewActivity.Update()
            Return NewActivity
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region " Activity "

    ''' <summary>
    ''' Builds and saves the activity exactly as CreateActivitySilent does, then loads its first
    ''' instance by ActivityId and opens it in the UI editor. Any result other than OK deletes the
    ''' saved activity, so a cancelled dialog leaves nothing behind.
    ''' </summary>
    Public Overridable Sub CreateActivityPopup(ByVal sActivityType As String, ByVal StartTime As DateTime, ByVal EndTime As DateTime, ByVal UserName As String, ByVal ScheduleWith As Contact, ByVal Regarding As String, ByVal Details As String)

        Dim User As User = Nothing
        For Each loopUser As User In MetadataManager.ActFwk.Users.Users
            If loopUser.UserLogOn = UserName Then
                User = loopUser
                Exit For
            End If
        Next

        Dim ActType As ActivityType = Nothing
        For Each loopType As ActivityType In MetadataManager.ActFwk.Activities.GetActivityTypes
            If loopType.Name = sActivityType Then
                ActType = loopType
                Exit For
            End If
        Next

        If User IsNot Nothing AndAlso ActType IsNot Nothing Then
            Dim NewActivity As ActivityTemplate = MetadataManager.ActFwk.Activities.CreateActivity(ActType, StartTime, EndTime, User.Id)

            NewActivity.ActivityContacts.Add(ScheduleWith)
            NewActivity.Details = Details
            NewActivity.Regarding = Regarding
            NewActivity.Update()

            Dim Activity As Activity = MetadataManager.ActFwk.Activities.GetActivityInstancesByActivityId(New Guid() {NewActivity.ActivityId})(0)

            'popup the actual activity, not just the template
            If MetadataManager.ActUI.UIActivityManager.EditActivity(Activity, False) <> System.Windows.Forms.DialogResult.OK Then
                'Delete the activity if the user cancels out of the activity form
                MetadataManager.ActUI.UIActivityManager.DeleteActivity(Activity, False)

            End If
        End If

    End Sub

#End Region

#Region " History "

    ''' <summary>
    ''' Finds the history type by scanning all types for an exact name; an unknown name creates
    ''' nothing. Start and end are both HistoryDate, and the created history is not returned.
    ''' </summary>
    Public Overridable Sub CreateHistory(ByVal Contact As Act.Framework.Contacts.Contact, ByVal sHistoryType As String, ByVal HistoryDate As DateTime, ByVal Regarding As String, ByVal Details As String)

        Dim ActHistoryType As Act.Framework.Histories.HistoryType = Nothing
        For Each HType As Act.Framework.Histories.HistoryType In MetadataManager.ActFwk.Histories.GetHistoryTypes
            If HType.Name = sHistoryType Then
                ActHistoryType = HType
                Exit For
            End If
        Next
        If Not ActHistoryType Is Nothing Then
            Dim ActHistory As Act.Framework.Histories.History = MetadataManager.ActFwk.Histories.CreateHistory(Contact, _
                                                                                                                Nothing, _
                                                                                                                ActHistoryType, _
                                                                                                                False, _
                                                                                                                HistoryDate, _
                                                                                                                HistoryDate, _
                                                                                                                Regarding, _
                                                                                                          Details)
        End If

    End Sub

    ''' <summary>
    ''' Records the history against the first contact linked to the current record, resolving the
    ''' type through GetHistoryType instead of a scan. With no linked contact, or an unknown type,
    ''' nothing is created. GetParentContacts is called twice, once for the count and once for the
    ''' item.
    ''' </summary>
    Public Overridable Sub CreateHistory(ByVal sHistoryType As String, ByVal HistoryDate As DateTime, ByVal Regarding As String, ByVal Details As String)

        If GetParentContacts.Count > 0 Then
            Dim c As Act.Framework.Contacts.Contact = GetParentContacts(0)
            Dim ActHistoryType As Act.Framework.Histories.HistoryType = Nothing
            ActHistoryType = MetadataManager.ActFwk.Histories.GetHistoryType(sHistoryType)
            If Not ActHistoryType Is Nothing Then
                Dim ActHistory As Act.Framework.Histories.History = MetadataManager.ActFwk.Histories.CreateHistory(c, _
                                                                                                                    Nothing, _
                                                                                                                    ActHistoryType, _
                                                                                                                    False, _
                                                                                                                    HistoryDate, _
                                                                                                                    HistoryDate, _
                                                                                                                    Regarding, _
                                                                                                                     Details)
            End If
        End If

    End Sub

#End Region

#Region " Email via Outlook "

    ''' <summary>
    ''' Thin wrapper that passes the three values plus a fixed 0 to Globals.SendEmailViaOutlook and
    ''' returns its Boolean result unchanged.
    ''' </summary>
    Public Overridable Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String) As Boolean
        Return Globals.SendEmailViaOutlook(ToEmail, Subject, Message, 0)

    End Function
#End Region

#Region " Parent Table Related "

    ''' <summary>
    ''' Reads the foreign-key field of the current record as text and parses it into a Guid. An
    ''' empty or missing value leaves ParentRecordID at Guid.Empty, which ends in Nothing. Text that
    ''' is not a valid Guid throws, wrapped as "Could not get parent record ID". A valid Id is then
    ''' fetched from the parent table, returning the first hit or Nothing.
    ''' </summary>
    Public Overridable Function GetParentRecord(ByVal ParentTableName As String, ByVal ForeignKeyFieldName As String) As CustomSubEntity

        Dim FieldDesc As ACTFieldDescriptor = Me.GetFieldDescriptor(Me.SubEntityForm.CustomTable.Name, ForeignKeyFieldName)
        If Not FieldDesc Is Nothing Then
            Dim ParentRecordID As Guid
            Try
                Dim ID As String = CType(FieldDesc.FieldDescriptor.GetValue(Me.SubEntityForm.SubEntity), String)

                If Not ID Is Nothing AndAlso ID.Length > 0 Then
                    ParentRecordID = New Guid(ID)
                End If
            Catch ex As System.Exception
                Throw New System.Exception("Could not get parent record ID", ex)
            End Try
            If ParentRecordID.ToString <> Guid.Empty.ToString Then
                Dim ParentTable As CustomTable = MetadataManager.CTM.CustomTable(ParentTableName)
                If Not ParentTable Is Nothing Then
                    Dim ParentEntityList As CustomEntityList(Of CustomSubEntity) = ParentTable.Manager.GetCustomEntitiesByID(Nothing, New Guid() {ParentRecordID})
                    If ParentEntityList.Count > 0 Then
                        Return ParentEntityList(0)
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function

#End Region

#Region " Dropdown Related "

    ''' <summary>
    ''' Total starts at zero, since Nothing converts to 0 for Decimal. Non-numeric values are
    ''' skipped. For child values "2.5", "abc" and "3" the total is 5.5. Each value goes through
    ''' Double before being added to the Decimal total. GetChildRecords must return a list, because
    ''' an unknown child table returns Nothing and the loop then fails.
    ''' </summary>
    Public Overridable Function GetChildTableTotal(ByVal ChildTableName As String, ByVal ForeignKey As String, ByVal FieldToTotal As String) As Decimal
        Dim Total As Decimal = Nothing
        For Each ChildRecord As CustomSubEntity In Me.GetChildRecords(ChildTableName, ForeignKey)
            Dim FieldValue As String = Me.GetSubEntityRecordValue(ChildRecord, FieldToTotal)
            If IsNumeric(FieldValue) Then
                Total += CDbl(FieldValue)
            End If
        Next
        Return Total

    End Function

    ''' <summary>
    ''' First empties the dropdown by removing each item of its current full list. It then keeps
    ''' rows where, for every index i, the row's DataSourceMatchField(i) value equals MatchValue(i)
    ''' as text. MatchValue must be at least as long as DataSourceMatchField, and empty arrays match
    ''' every row. Return values are de-duplicated in first-seen order: with match {"State"}={"WA"}
    ''' and rows Seattle/WA, Tacoma/WA, Seattle/WA, Boise/ID, the list becomes Seattle, Tacoma.
    ''' </summary>
    Public Overridable Sub PopulateDropdown(ByVal DropdownFieldName As String, ByVal DataSourceTable As String, ByVal DataSourceMatchField() As String, ByVal MatchValue() As String, ByVal DataSourceReturnField As String)
        Dim DataSourceCustomTable As CustomTable = MetadataManager.CTM.CustomTable(DataSourceTable)
        Dim DropdownField As ACTFieldControl = Me.GetField(DropdownFieldName)

        For Each item As String In DropdownField.GetFullPickList
            DropdownField.RemovePickListItem(item)
        Next

        Dim ArrList As New System.Collections.ArrayList

        'Populate the ValueList according to the filters
        For Each sourceRecord As CustomSubEntity In DataSourceCustomTable.GetRows(Nothing)

            'See if the record is a match.  If so, add to the ValueList
            Dim isAMatch As Boolean = True

            For i As Integer = 0 To DataSourceMatchField.Length - 1
                If Me.GetSubEntityRecordValue(sourceRecord, DataSourceMatchField(i)) <> MatchValue(i) Then
                    isAMatch = False
                    Exit For
                End If
            Next

            'This is a match...add to the list
            If isAMatch Then
                Dim itm As String = Me.GetSubEntityRecordValue(sourceRecord, DataSourceReturnField)
                If Not ArrList.Contains(itm) Then
                    ArrList.Add(itm)
                End If
            End If

        Next

        For Each s As String In ArrList
            DropdownField.AddPickListItem(s)
        Next

    End Sub

    ''' <summary>
    ''' Uses the same matching rule as PopulateDropdown, but stops at the first matching row and
    ''' writes its return field through the default SetValue property, which updates the record. If
    ''' no row matches, the field is left unchanged.
    ''' </summary>
    Public Overridable Sub PopulateFieldFromAnotherTable(ByVal FieldName As String, ByVal DataSourceTable As String, ByVal DataSourceMatchField() As String, ByVal MatchValue() As String, ByVal DataSourceReturnField As String)
        Dim DataSourceCustomTable As CustomTable = MetadataManager.CTM.CustomTable(DataSourceTable)

        'Populate the ValueList according to the filters
        For Each sourceRecord As CustomSubEntity In DataSourceCustomTable.GetRows(Nothing)

            'See if the record is a match.  If so, add to the ValueList
            Dim IsAMatch As Boolean = True

            For i As Integer = 0 To DataSourceMatchField.Length - 1
                If Me.GetSubEntityRecordValue(sourceRecord, DataSourceMatchField(i)) <> MatchValue(i) Then
                    IsAMatch = False
                    Exit For
                End If
            Next

            'This is a match...add to the list
            If IsAMatch Then
                Me(FieldName) = Me.GetSubEntityRecordValue(sourceRecord, DataSourceReturnField)
                Exit For
            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds an ID from a prefix stored on the current user's contact and a counter stored on a
    ''' chosen user's contact. A non-numeric or empty counter starts at 100, and the counter is
    ''' incremented and saved before Format is checked, so it advances even when "" is returned.
    ''' With prefix "AB", counter "100" and Format "{0}-{1}", the result is "AB-100" and the stored
    ''' counter becomes 101.
    ''' </summary>
    Public Overridable Function GetAutoNumberIdValue(ByVal UserPrefixFieldName As String, ByVal UserNextIdFieldName As String, ByVal NextIdUserName As String, ByVal Format As String) As String
        Dim UserPrefix As String = ""

        If Not String.IsNullOrEmpty(UserPrefixFieldName) Then
            UserPrefix = CType(Me.GetContactFieldValue(Me.ACTFwk.CurrentUser.Contact, UserPrefixFieldName), String)
        End If

        Dim UserNextId As String = ""

        Dim User As User = Nothing
        If String.IsNullOrEmpty(NextIdUserName) Then
            User = Me.ACTFwk.CurrentUser
        Else
            ' The loop does not exit on a match, so if several users share the logon name, the
            ' last one enumerated is used.
            For Each u As Act.Framework.Users.User In ACTFwk.Users.Users
                If u.UserLogOn = NextIdUserName Then
                    User = u
                End If
            Next
        End If

        If Not User Is Nothing Then
            UserNextId = CType(Me.GetContactFieldValue(User.Contact, UserNextIdFieldName), String)
            If Not IsNumeric(UserNextId) Then
                UserNextId = 100
            End If

            ' Stores the incremented counter through SetContactFieldValue, which converts it
            ' according to the field's type and updates the contact; the extra Update that follows
            ' saves the contact again.
            Me.SetContactFieldValue(User.Contact, UserNextIdFieldName, CType(UserNextId, Integer) + 1)
            User.Contact.Update()
        Else
            MsgBox("The specified NextIdUserName was not found.  Please add a user called " & NextIdUserName, MsgBoxStyle.Information)
            Return ""
        End If

        If String.IsNullOrEmpty(Format) Then
            MsgBox("You must specify a Format for the AutoId.  If you are unsure what to type, use ""{0}-{1}"".  {0} is translated into the prefix and {1} is translated into the next number.", MsgBoxStyle.Information)
            Return ""
        Else
            Dim NewId As String = String.Format(Format, UserPrefix, UserNextId)
            Return NewId
        End If

    End Function

#End Region

#Region " Error Setting "

    ''' <summary>
    ''' FieldName must name a field control on the form; otherwise GetField returns Nothing and the
    ''' call fails. The error is attached to that control's input control.
    ''' </summary>
    Public Overridable Sub SetError(ByVal FieldName As String, ByVal Message As String)
        Me.GetField(FieldName).FieldControl.SetError(Me.GetField(FieldName).InputControl, Message)
    End Sub

    ''' <summary>
    ''' Clears whatever error the field control is showing; the same GetField precondition as
    ''' SetError applies.
    ''' </summary>
    Public Overridable Sub ClearError(ByVal FieldName As String)
        Me.GetField(FieldName).FieldControl.ClearError()
    End Sub

#End Region
  
#Region " Parent Table Related "

    ''' <summary>
    ''' Composes GetParentRecord with GetSubEntityRecordValue, so the foreign key must resolve to an
    ''' existing parent. DisplayName is looked up on the parent record, with the fallback scan using
    ''' this form's table fields.
    ''' </summary>
    Public Overridable Function GetParentRecordValue(ByVal ParentTableName As String, ByVal ForeignKeyFieldName As String, ByVal DisplayName As String) As Object

        Return Me.GetSubEntityRecordValue(Me.GetParentRecord(ParentTableName, ForeignKeyFieldName), DisplayName)

    End Function


#End Region

End Class
