Option Explicit On
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.UI
Imports Act.UI.PickList
Imports Act.Framework.CustomEntities
Imports Act.Framework.Activities
Imports Act.Framework.Histories
Imports Act.Framework.Users
Imports Act.Framework.MutableEntities
Imports Act.Framework.Database

''' <summary>
''' Base class for custom record form scripts. It implements the IScript hooks as empty
''' overridables and provides helpers that all reach the current record through
''' SubEntityForm.SubEntity, so SubEntityForm has to be set before any helper runs.
''' </summary>
Public Class CustomEntityScriptBaseClass
    Implements IScript
    Public ACTFwk As Act.Framework.ActFramework = Nothing 'Contains the reference to the Act Framework
    Public ACTUI As Act.UI.ActApplication = Nothing 'Contains a reference to the Act UI
    Public MetadataManager As MetaDataManager = Nothing
    Public SubEntityForm As SubEntityForm = Nothing
    Private _Version As String = "1.0" 'This is the version of this script


    ''' <summary>
    ''' The references are stored as given, with no checks. If any argument is Nothing, the
    ''' failure only surfaces later, as a NullReferenceException in the first helper that uses
    ''' it.
    ''' </summary>
    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal SubEntityForm As SubEntityForm, ByVal MetadataManager As MetaDataManager)
        Me.ACTFwk = ACTFwk
        Me.ACTUI = ACTUI
        Me.SubEntityForm = SubEntityForm
        Me.MetadataManager = MetadataManager
    End Sub

    '========================================================================================================
    'This function can be called within the script for debugging purposes.
    'Simply place a call to this function at the location you would like to attach to and it will launch the 
    'visual studio debugger from that point.
    '========================================================================================================
    <DebuggerStepThrough()> _
    Public Sub LaunchDebugger()
        ' Launch is only called when no debugger is attached, so calling this again during a
        ' session that is already being debugged does nothing.
        If Not System.Diagnostics.Debugger.IsAttached Then
            System.Diagnostics.Debugger.Launch()
        End If
    End Sub

    ''' <summary>
    ''' The three IScript hooks do nothing here, so a derived script only needs to override the
    ''' events it cares about.
    ''' </summary>
    Public Overridable Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs) Implements IScript.OnBeforeClose
    End Sub

    Public Overridable Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs) Implements IScript.OnFieldChange
    End Sub

    Public Overridable Sub OnLoad(ByVal e As ScriptOnLoadEventArgs) Implements IScript.OnLoad
    End Sub

    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property

#Region "Properties"
    '========================================================================================================
    'Property to reference a Script to the current record of the current entity form.
    '========================================================================================================
    Overridable ReadOnly Property Record() As CustomSubEntity
        Get
            ' The form is read on every access rather than kept in a field, so this always
            ' returns the record the form is showing at that moment.
            Return Me.SubEntityForm.SubEntity
        End Get
    End Property
#End Region

#Region "Functions"
    '========================================================================================================
    'Function used to return the lookup ID of a field in your list based on the field parameter.  If no value
    'is present you return an empty string.  
    '
    'Use this function when you would like to get the value of a lookup value on your entity form.
    '========================================================================================================
    Overridable Function GetLookupID(ByVal DisplayName As String) As String
        Dim Id As String
        ' GetField returns Nothing when no control matches, so DisplayName must name a field
        ' control on the form or this line throws.
        Id = CStr(GetField(DisplayName).Field.FieldDescriptor.GetValue(Me.SubEntityForm.SubEntity))

        ' Both Nothing and an empty value come back as "", so callers only need to test for
        ' the empty string.
        If String.IsNullOrEmpty(Id) Then
            Return ""
        End If

        Return Id
    End Function

    '========================================================================================================
    'Function used to get a list of child records for the current entity. This function is dependent on the
    'ID being the first Field in the table, since we can't account for individual Foreign Key values here.
    '
    'Use this function when you would like to get the child records of a custom table. You will have to 
    'specify the child's table name and the foreign key field name.
    '========================================================================================================
    Overridable Function GetChildRecords(ByVal ChildTableName As String, ByVal ChildTableFieldDescriptor As String) As CustomEntityList(Of CustomSubEntity)
        ' An unknown child table makes this return Nothing, but a field name that is not found
        ' throws. Callers can therefore tell a missing table from a misspelled field.
        Dim CustomTable As CustomTable = MetadataManager.CTM.CustomTable(ChildTableName)
        If Not CustomTable Is Nothing Then

            Dim FieldDescriptor As ACTFieldDescriptor = GetFieldDescriptor(ChildTableName, ChildTableFieldDescriptor)
            If Not FieldDescriptor Is Nothing Then

                ' Selects the child rows whose foreign key field equals the current record's
                ' ID.
                Dim Guid As New Act.Framework.ComparisonFilterCriteria(FieldDescriptor.FieldDescriptor, ComparisonFilterCriteria.Operation.EqualTo, Me.SubEntityForm.SubEntity.ID)
                Return CustomTable.GetRows(Nothing, Guid)
            Else
                Throw New Exception("Invalid Field Name.  Field names are case-sensative.")
            End If
        End If

        Return Nothing
    End Function

    '========================================================================================================
    'Function used to return a list of Sibling records.  Sibling records are grouped data that came from the
    'same parent.  This function can find the siblings based on the parent table name and the foreign key to 
    'the parent in the record.
    '
    'Use this function when you would like to get the siblings of the current record. You will have to specify
    'the parent's table name and the foreign key field name.
    '========================================================================================================
    Overridable Function GetSiblingRecords(ByVal ParentTableName As String, ByVal ForeignKeyName As String) As CustomEntityList(Of CustomSubEntity)
        ' The siblings are every row in the current table whose foreign key holds the parent's
        ' ID. The current record holds that same value, so it is always part of the result.
        Dim ParentCustomEntity As CustomSubEntity = GetParentRecord(ParentTableName, ForeignKeyName)
        If Not ParentCustomEntity Is Nothing Then

            ' Returns Nothing when no parent record is found or the form has no table.
            Dim SubTable As CustomTable = Me.SubEntityForm.CustomTable
            If Not SubTable Is Nothing Then

                Dim ForeignKeyField As ACTFieldDescriptor = GetFieldDescriptor(SubTable.Name, ForeignKeyName)
                If Not ForeignKeyField Is Nothing Then

                    Dim GuidFilter As New Act.Framework.ComparisonFilterCriteria(ForeignKeyField.FieldDescriptor, ComparisonFilterCriteria.Operation.EqualTo, ParentCustomEntity.ID.ToString)
                    Return SubTable.GetRows(Nothing, GuidFilter)
                Else
                    Throw New Exception("Invalid Field Name.  Field names are case-sensative.")
                End If

            End If
        End If

        Return Nothing
    End Function

    '========================================================================================================
    'Function used to return a FieldDescriptor, given a field in the child table.  Why does WelvoVia have this
    'on an entity form?  Because the FieldDescriptor can be dynamically replaced in Act! resulting in an error 
    'if WelvoVia is still using the old one.  This function makes sure we always have the most refreshed
    'FieldDescriptor.
    '
    'Use this function when you would like to get the field descriptor of a piece of data.
    '========================================================================================================
    Overridable Function GetFieldDescriptor(ByVal TableName As String, ByVal DisplayName As String) As ACTFieldDescriptor
        ' The table's descriptors are looked up again on every call, so a descriptor that has
        ' been replaced is never reused. The first field with a matching display name wins,
        ' and Nothing comes back when none matches.
        For Each Child As Field In MetaDataManager.CTM.CustomTable(TableName).FieldDescriptors
            If Child.DisplayName = DisplayName Then
                Return Child.FieldDescriptor
            End If
        Next

        Return Nothing
    End Function


    '========================================================================================================
    'Function used to get values within the current parent record of type: SubEntity
    'SubEntity = a Field Set on the Parent record.
    '
    'Use this function when you would like to get the value of a field set on the entity form of type: 
    'SubEntity
    '========================================================================================================
    Overridable Function GetValue(ByVal DisplayName As String) As String
        ' Returns "" both when the field does not exist and when it is empty, so a caller
        ' cannot tell the two cases apart.
        For Each child As Field In Me.SubEntityForm.CustomTable.FieldDescriptors
            If child.DisplayName = DisplayName Then
                Return CStr(child.GetValue(Me.SubEntityForm.SubEntity))
            End If
        Next
        Return ""
    End Function

    '========================================================================================================
    'Function used to set values within the current parent record of type: SubEntity
    'SubEntity = a Field Set on the Parent record.
    '
    'Use this function when you would like to set the value of a field set on the entity form of type: 
    'SubEntity
    '========================================================================================================
    Default Overridable WriteOnly Property SetValue(ByVal DisplayName As String) As Object
        Set(ByVal value As Object)
            ' This is the default property, so a script can write Me("Field") = value. Related
            ' entity fields are skipped, so assigning to one changes nothing. Only the first
            ' matching field is written.
            For Each child As Field In Me.SubEntityForm.CustomTable.FieldDescriptors
                If child.DisplayName = DisplayName AndAlso Not child.IsRelatedEntityField Then
                    child.SetValue(Me.SubEntityForm.SubEntity, value)
                    ' Each assignment commits on its own. Setting three fields in a row
                    ' therefore runs Update three times.
                    Me.SubEntityForm.SubEntity.Update()
                    Exit For
                End If
            Next
        End Set
    End Property

    '========================================================================================================
    'Retrieves a field control
    '========================================================================================================
    ReadOnly Property GetField(ByVal DisplayName As String) As ACTFieldControl
        Get
            ' Only controls whose type is exactly ACTFieldControl are considered, not
            ' subclasses, which differs from Visible and Enabled. A control with no
            ' FieldDescriptor is matched on its relationship name instead. Returns Nothing
            ' when nothing matches.
            For Each C As Control In Me.SubEntityForm.Table.Controls
                If C.GetType Is GetType(ACTFieldControl) Then
                    If Not CType(C, ACTFieldControl).FieldDescriptor Is Nothing Then
                        If CType(C, ACTFieldControl).FieldDescriptor.DisplayName = DisplayName Then
                            Return CType(C, ACTFieldControl)
                        End If
                    ElseIf Not CType(C, ACTFieldControl).Relationship Is Nothing Then
                        If CType(C, ACTFieldControl).Relationship.RelationshipName = DisplayName Then
                            Return CType(C, ACTFieldControl)
                        End If
                    End If
                End If
            Next
            Return Nothing
        End Get
    End Property

    '========================================================================================================
    'Allows you to set the visibility of a specific display name
    '========================================================================================================
    Overridable Property Visible(ByVal DisplayName As String) As Boolean
        Get
            ' C is typed Object, so FieldDescriptor and Visible are resolved at run time. When
            ' no control matches, the getter returns False, which looks the same as a hidden
            ' field. WinForms also reports Visible as False while the form itself is not yet
            ' shown.
            For Each C As Object In Me.SubEntityForm.Table.Controls
                If C.GetType() Is GetType(ACTFieldControl) OrElse C.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                        Return CBool(C.Visible)
                    End If
                End If
            Next
            Return False
        End Get

        Set(ByVal value As Boolean)
            For Each C As Object In Me.SubEntityForm.Table.Controls
                If C.GetType() Is GetType(ACTFieldControl) OrElse C.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                        ' Only the first matching control changes. Any later control with the
                        ' same display name keeps its state.
                        C.Visible = value
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property

    '========================================================================================================
    'Allows you to set the enabled state of a specific display name
    '========================================================================================================
    Overridable Property Enabled(ByVal DisplayName As String) As Boolean
        Get
            ' A missing field reads as False, the same as a disabled one.
            For Each C As Object In Me.SubEntityForm.Table.Controls
                If C.GetType() Is GetType(ACTFieldControl) OrElse C.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                        Return CBool(C.Enabled)
                    End If
                End If
            Next
            Return False
        End Get

        Set(ByVal value As Boolean)
            For Each C As Object In Me.SubEntityForm.Table.Controls
                If C.GetType() Is GetType(ACTFieldControl) OrElse C.GetType().IsSubclassOf(GetType(ACTFieldControl)) Then
                    If Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                        ' Only the first matching control is enabled or disabled.
                        C.Enabled = value
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property


    '========================================================================================================
    'Function used to get the contacts linked to the current record.
    '========================================================================================================
    Overridable Function GetParentContacts() As Act.Framework.Contacts.ContactList
        ' All linked contacts are returned. The parameterless contact helpers below only use
        ' the first entry.
        Return Me.SubEntityForm.SubEntity.GetContacts(Nothing)
    End Function

    '========================================================================================================
    'Function used to get the companies linked to the current record.
    '========================================================================================================
    Overridable Function GetParentCompanies() As Act.Framework.Companies.CompanyList
        Return Me.SubEntityForm.SubEntity.GetCompanies(Nothing)
    End Function

    '========================================================================================================
    'Function used to get the groups linked to the current record.
    '========================================================================================================
    Overridable Function GetParentGroups() As Act.Framework.Groups.GroupList
        Return Me.SubEntityForm.SubEntity.GetGroups(Nothing)
    End Function


    '========================================================================================================
    'Function used to get values within the current parent contact record.
    '
    'Use this function when you would like to get the value of a field in the parent contact.  If you call
    'this function with the same name of a custom field, it will return only the custom field value, NOT WelvoVia.
    '========================================================================================================
    Overridable Function GetContactFieldValue(ByVal FieldDisplayName As String) As Object
        ' Indexing entry 0 throws when no contact is linked. The empty Catch turns that, and
        ' any other failure, into Nothing. A field that does not exist returns "" instead.
        Try
            Return GetContactFieldValue(GetParentContacts()(0), FieldDisplayName)
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    '========================================================================================================
    'Function used to get values within the given contact record.
    '
    'Use this function when you would like to get the value of a field in the contact.  If you call
    'this function with the same name of a custom field, it will return only the custom field value, NOT WelvoVia.
    '========================================================================================================
    Overridable Function GetContactFieldValue(ByVal Contact As Contact, ByVal FieldDisplayName As String) As Object
        ' Every contact field descriptor is scanned by display name, and the first match is
        ' returned.
        Dim Cfds() As Act.Framework.Contacts.ContactFieldDescriptor = MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors
        For i As Integer = 0 To Cfds.Length - 1
            Dim Cfd As ContactFieldDescriptor = Cfds(i)
            If CStr(Cfd.DisplayName) = FieldDisplayName Then
                Return Contact.Fields(Cfd.Name, True)
            End If
        Next

        Return ""
    End Function
    '========================================================================================================
    'Function used to set values within the current parent contact record.
    '
    'Use this function when you would like to set the value of a field in the parent contact.  If you call
    'this function with the same name of a custom field, it will set only the custom field, NOT WelvoVia.
    '========================================================================================================
    Overridable Sub SetContactFieldValue(ByVal FieldDisplayName As String, ByVal Value As Object)
        Try
            ' Any failure, including a value that cannot be converted, is passed on to the
            ' caller, so a value that was not written is always reported.
            SetContactFieldValue(GetParentContacts()(0), FieldDisplayName, Value)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '========================================================================================================
    'Function used to set values within the given contact record.
    '
    'Use this function when you would like to set the value of a field in the contact.  If you call
    'this function with the same name of a custom field, it will set only the custom field, NOT WelvoVia.
    '========================================================================================================
    Overridable Sub SetContactFieldValue(ByVal Contact As Contact, ByVal FieldDisplayName As String, ByVal Value As Object)
        ' The loop does not stop at the first match. If two descriptors share a display name,
        ' both are written and Update runs for each.
        Dim Cfds() As Act.Framework.Contacts.ContactFieldDescriptor = MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors
        For i As Integer = 0 To Cfds.Length - 1
            Dim Cfd As ContactFieldDescriptor = Cfds(i)
            If CStr(Cfd.DisplayName) = FieldDisplayName Then
                ' The conversion is chosen by the numeric field type code. CDec, CInt and
                ' CBool throw InvalidCastException on text they cannot parse, such as "abc".
                ' CInt rounds halves to even, so "2.5" becomes 2 and "3.5" becomes 4.
                Select Case Cfd.ACTFieldType
                    Case CType(8, FieldDataType), CType(9, FieldDataType)
                        Contact.Fields(Cfd.Name, True) = CDec(Value)
                    Case CType(10, FieldDataType), CType(11, FieldDataType), CType(12, FieldDataType)
                        Dim DateValue As Date
                        ' TryParse uses the current culture. When parsing fails, the field
                        ' keeps its old value, but Update below still runs.
                        If Date.TryParse(CStr(Value), DateValue) = True Then
                            Contact.Fields(Cfd.Name, True) = DateValue
                        End If
                    Case CType(7, FieldDataType)
                        Contact.Fields(Cfd.Name, True) = CInt(Value)
                    Case CType(0, FieldDataType)
                        Contact.Fields(Cfd.Name, True) = CBool(Value)
                    Case Else
                        Contact.Fields(Cfd.Name, True) = CStr(Value)
                End Select

                ' The change is committed right away, once for each matching field.
                Contact.Update()
            End If
        Next
    End Sub

    '========================================================================================================
    'Function used to get values within the current parent company record.
    '
    'Use this function when you would like to get the value of a field in the parent company.  If you call
    'this function with the same name of a custom field, it will return only the custom field value, NOT WelvoVia.
    '========================================================================================================
    Overridable Function GetCompanyFieldValue(ByVal FieldDisplayName As String) As Object
        ' Returns Nothing when no company is linked or any error occurs, but "" when the field
        ' name is unknown.
        Try
            Return GetCompanyFieldValue(GetParentCompanies()(0), FieldDisplayName)
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    '========================================================================================================
    'Function used to get values within the given company record.
    '
    'Use this function when you would like to get the value of a field in the company.  If you call
    'this function with the same name of a custom field, it will return only the custom field value, NOT WelvoVia.
    '========================================================================================================
    Overridable Function GetCompanyFieldValue(ByVal Company As Company, ByVal FieldDisplayName As String) As Object
        ' The first company field with a matching display name is returned.
        Dim Cfds() As Act.Framework.Companies.CompanyFieldDescriptor = MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors
        For i As Integer = 0 To Cfds.Length - 1
            Dim Cfd As CompanyFieldDescriptor = Cfds(i)
            If CStr(Cfd.DisplayName) = FieldDisplayName Then
                Return Company.Fields(Cfd.Name, True)
            End If
        Next

        Return ""
    End Function
    '========================================================================================================
    'Function used to set values within the current parent company record.
    '
    'Use this function when you would like to set the value of a field in the parent company.  If you call
    'this function with the same name of a custom field, it will set only the custom field, NOT WelvoVia.
    '========================================================================================================
    Overridable Sub SetCompanyFieldValue(ByVal FieldDisplayName As String, ByVal Value As Object)
        Try
            ' Errors are passed on here, exactly as in the contact version.
            SetCompanyFieldValue(GetParentCompanies()(0), FieldDisplayName, Value)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '========================================================================================================
    'Function used to set values within the given company record.
    '
    'Use this function when you would like to set the value of a field in the company.  If you call
    'this function with the same name of a custom field, it will set only the custom field, NOT WelvoVia.
    '========================================================================================================
    Overridable Sub SetCompanyFieldValue(ByVal Company As Company, ByVal FieldDisplayName As String, ByVal Value As Object)
        ' Same conversion rules as SetContactFieldValue. Every descriptor with this display
        ' name is written and committed.
        Dim Cfds() As Act.Framework.Companies.CompanyFieldDescriptor = MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors
        For i As Integer = 0 To Cfds.Length - 1
            Dim Cfd As CompanyFieldDescriptor = Cfds(i)
            If CStr(Cfd.DisplayName) = FieldDisplayName Then
                Select Case Cfd.ACTFieldType
                    Case CType(8, FieldDataType), CType(9, FieldDataType)
                        Company.Fields(Cfd.Name, True) = CDec(Value)
                    Case CType(10, FieldDataType), CType(11, FieldDataType), CType(12, FieldDataType)
                        Dim DateValue As Date
                        If Date.TryParse(CStr(Value), DateValue) = True Then
                            Company.Fields(Cfd.Name, True) = DateValue
                        End If
                    Case CType(7, FieldDataType)
                        Company.Fields(Cfd.Name, True) = CInt(Value)
                    Case CType(0, FieldDataType)
                        Company.Fields(Cfd.Name, True) = CBool(Value)
                    Case Else
                        Company.Fields(Cfd.Name, True) = CStr(Value)
                End Select

                Company.Update()
            End If
        Next
    End Sub

    '========================================================================================================
    'Function used to get values within the current parent group record.
    '
    'Use this function when you would like to get the value of a field in the parent group.  If you call
    'this function with the same name of a custom field, it will return only the custom field value, NOT WelvoVia.
    '========================================================================================================
    Overridable Function GetGroupFieldValue(ByVal FieldDisplayName As String) As Object
        ' Returns Nothing when no group is linked or any error occurs, but "" when the field
        ' name is unknown.
        Try
            Return GetGroupFieldValue(GetParentGroups()(0), FieldDisplayName)
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    '========================================================================================================
    'Function used to get values within the given group record.
    '
    'Use this function when you would like to get the value of a field in the group.  If you call
    'this function with the same name of a custom field, it will return only the custom field value, NOT WelvoVia.
    '========================================================================================================
    Overridable Function GetGroupFieldValue(ByVal [Group] As [Group], ByVal FieldDisplayName As String) As Object
        ' The first group field with a matching display name is returned.
        Dim Gfds() As Act.Framework.Groups.GroupFieldDescriptor = MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors
        For i As Integer = 0 To Gfds.Length - 1
            Dim Gfd As GroupFieldDescriptor = Gfds(i)
            If CStr(Gfd.DisplayName) = FieldDisplayName Then
                Return [Group].Fields(Gfd.Name, True)
            End If
        Next

        Return ""
    End Function
    '========================================================================================================
    'Function used to set values within the current parent group record.
    '
    'Use this function when you would like to set the value of a field in the parent group.  If you call
    'this function with the same name of a custom field, it will set only the custom field, NOT WelvoVia.
    '========================================================================================================
    Overridable Sub SetGroupFieldValue(ByVal FieldDisplayName As String, ByVal Value As Object)
        Try
            ' Errors are passed on here, exactly as in the contact version.
            SetGroupFieldValue(GetParentGroups()(0), FieldDisplayName, Value)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '========================================================================================================
    'Function used to set values within the given group record.
    '
    'Use this function when you would like to set the value of a field in the group.  If you call
    'this function with the same name of a custom field, it will set only the custom field, NOT WelvoVia.
    '========================================================================================================
    Overridable Sub SetGroupFieldValue(ByVal [Group] As [Group], ByVal FieldDisplayName As String, ByVal Value As Object)
        ' Same conversion rules as SetContactFieldValue. Every descriptor with this display
        ' name is written and committed.
        Dim Gfds() As Act.Framework.Groups.GroupFieldDescriptor = MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors
        For i As Integer = 0 To Gfds.Length - 1
            Dim Gfd As GroupFieldDescriptor = Gfds(i)
            If CStr(Gfd.DisplayName) = FieldDisplayName Then
                Select Case Gfd.ACTFieldType
                    Case CType(8, FieldDataType), CType(9, FieldDataType)
                        [Group].Fields(Gfd.Name, True) = CDec(Value)
                    Case CType(10, FieldDataType), CType(11, FieldDataType), CType(12, FieldDataType)
                        Dim DateValue As Date
                        If Date.TryParse(CStr(Value), DateValue) = True Then
                            [Group].Fields(Gfd.Name, True) = DateValue
                        End If
                    Case CType(7, FieldDataType)
                        [Group].Fields(Gfd.Name, True) = CInt(Value)
                    Case CType(0, FieldDataType)
                        [Group].Fields(Gfd.Name, True) = CBool(Value)
                    Case Else
                        [Group].Fields(Gfd.Name, True) = CStr(Value)
                End Select

                [Group].Update()
            End If
        Next
    End Sub

    '========================================================================================================
    'Function used to get the records of the current table that belong to the first contact linked to the
    'current record.
    '========================================================================================================
    Overridable Function GetContactSiblingRecords() As CustomEntityList(Of CustomSubEntity)
        ' Only the first linked contact is used. Returns Nothing both when no contact is
        ' linked and when any exception occurs.
        Try
            Dim List As ContactList = Me.SubEntityForm.SubEntity.GetContacts(Nothing)
            If List.Count > 0 Then
                Dim cct As CustomEntityList(Of CustomSubEntity) = Me.SubEntityForm.CustomTable.GetRows(List(0), Nothing)
                Return cct
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '========================================================================================================
    'Function used to get the records of the current table that belong to the first company linked to the
    'current record.
    '========================================================================================================
    Function GetCompanySiblingRecords() As CustomEntityList(Of CustomSubEntity)
        ' Unlike the contact variant, this is not Overridable, so a derived script cannot
        ' replace it. Only the first linked company is used.
        Try
            Dim List As CompanyList = Me.SubEntityForm.SubEntity.GetCompanies(Nothing)
            If List.Count > 0 Then
                Dim cct As CustomEntityList(Of CustomSubEntity) = Me.SubEntityForm.CustomTable.GetRows(List(0), Nothing)
                Return cct
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '========================================================================================================
    'Function used to get the records of the current table that belong to the first group linked to the
    'current record.
    '========================================================================================================
    Function GetGroupSiblingRecords() As CustomEntityList(Of CustomSubEntity)
        ' Not Overridable. Only the first linked group is used, and Nothing is returned when
        ' there is none or on any error.
        Try
            Dim List As GroupList = Me.SubEntityForm.SubEntity.GetGroups(Nothing)
            If List.Count > 0 Then
                Dim cct As CustomEntityList(Of CustomSubEntity) = Me.SubEntityForm.CustomTable.GetRows(List(0), Nothing)
                Return cct
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    '========================================================================================================
    'Function used to return the value of a field, given which record of a sibling to look in.
    '
    'Use this function when you would like to get the value of a field for the sibling.
    '========================================================================================================
    Overridable Function GetSubEntityRecordValue(ByVal SiblingRecord As CustomSubEntity, ByVal DisplayName As String) As String
        ' The record's own field lookup is tried first. If it throws, the fallback scans the
        ' descriptors of the form's table, so the fallback only finds fields when
        ' SiblingRecord belongs to the same table as the form.
        Try
            Return CStr(SiblingRecord.Fields(DisplayName, CType(2, FieldNameType)))
        Catch
            For Each child As Field In Me.SubEntityForm.CustomTable.FieldDescriptors
                If child.DisplayName = DisplayName Then
                    Return CStr(child.GetValue(SiblingRecord))
                End If
            Next
        End Try
        Return ""
    End Function

    '========================================================================================================
    'Function used to set the value of a field, given which record of a sibling to look in.
    '
    'Use this function when you would like to set the value of a field for the sibling.
    '========================================================================================================
    Overridable Sub SetSubEntityRecordValue(ByVal SiblingRecord As CustomSubEntity, ByVal DisplayName As String, ByVal Value As Object)
        ' There is no fallback lookup here, so a name the record cannot resolve throws to the
        ' caller. The write is committed at once.
        SiblingRecord.Fields(DisplayName, CType(2, FieldNameType)) = Value
        SiblingRecord.Update()
    End Sub


    '========================================================================================================
    'Adds a pick list item
    '========================================================================================================
    Overridable Sub AddPickListItem(ByVal DisplayName As String, ByVal Value As String)
        ' Controls that are not an ACTFieldControl are skipped. Only the first matching
        ' control gets the item.
        For Each O As Object In Me.SubEntityForm.Table.Controls
            Dim C As ACTFieldControl = TryCast(O, ACTFieldControl)
            If Not C Is Nothing AndAlso Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                C.AddPickListItem(Value)
                Exit For
            End If
        Next
    End Sub

    '========================================================================================================
    'Removes a pick list item
    '========================================================================================================
    Overridable Sub RemovePickListItem(ByVal DisplayName As String, ByVal Value As String)
        ' Only the first control with this display name loses the item.
        For Each O As Object In Me.SubEntityForm.Table.Controls
            Dim C As ACTFieldControl = TryCast(O, ACTFieldControl)
            If Not C Is Nothing AndAlso Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                C.RemovePickListItem(Value)
                Exit For
            End If
        Next
    End Sub

    '========================================================================================================
    'Clears all pick list items from the pick list control
    '========================================================================================================
    Overridable Sub ClearPickListItems(ByVal DisplayName As String)
        ' Only the first control with this display name is cleared.
        For Each O As Object In Me.SubEntityForm.Table.Controls
            Dim C As ACTFieldControl = TryCast(O, ACTFieldControl)
            If Not C Is Nothing AndAlso Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                C.ClearPickListItems()
                Exit For
            End If
        Next
    End Sub

    '========================================================================================================
    'Gets the full picklist for the pick list control.  This will include all items
    'even if they are not visible based on user/security settings.
    '========================================================================================================
    Overridable ReadOnly Property GetFullPickList(ByVal DisplayName As String) As String()
        Get
            ' Controls that are not an ACTFieldControl are skipped.
            For Each O As Object In Me.SubEntityForm.Table.Controls
                Dim C As ACTFieldControl = TryCast(O, ACTFieldControl)
                If Not C Is Nothing AndAlso Not C.FieldDescriptor Is Nothing AndAlso C.FieldDescriptor.DisplayName = DisplayName Then
                    Return C.GetFullPickList
                End If
            Next
            ' An unknown field gives an empty array rather than Nothing, so callers can loop
            ' over the result without checking.
            Return New String() {}
        End Get
    End Property

#Region "Activities"
    '========================================================================================================
    ' Creates an activity programatically
    '   Determines the user ID and ActivityType ID from the username and activity type description
    '========================================================================================================
    Overridable Function CreateActivitySilent(ByVal sActivityType As String, _
            ByVal StartTime As Date, ByVal EndTime As Date, _
            ByVal UserName As String, _
            ByVal ScheduleWith As Contact, _
            ByVal Regarding As String, _
            ByVal Details As String) As ActivityTemplate
        'First lets find the User Id that matches the username
        Dim User As User = Nothing
        ' The user is matched on an exact UserLogOn, and the activity type below on an exact
        ' Name. If either is not found, no activity is created and Nothing is returned.
        For Each u As User In MetadataManager.ActFwk.Users.Users
            If u.UserLogOn = UserName Then
                User = u
                Exit For
            End If
        Next
        'Lets find the Activity type requested by the naem
        Dim ActType As Act.Framework.Activities.ActivityType = Nothing
        For Each t As Act.Framework.Activities.ActivityType In MetadataManager.ActFwk.Activities.GetActivityTypes
            If t.Name = sActivityType Then
                ActType = t
                Exit For
            End If
        Next
        'Now lets set up the activity
        If Not User Is Nothing AndAlso Not ActType Is Nothing Then
            ' The activity is saved before it is returned, so the caller gets a record that
            ' already exists.
            Dim NewActivity As ActivityTemplate = MetadataManager.ActFwk.Activities.CreateActivity(ActType, StartTime, EndTime, User.ID)
            NewActivity.ActivityContacts.Add(ScheduleWith)
            NewActivity.Details = Details
            NewActivity.Regarding = Regarding
            NewActivity.Update()

            Return NewActivity
        End If

        Return Nothing
    End Function

    '========================================================================================================
    ' Creates an activity programatically
    '   Determines the user ID and ActivityType ID from the username and activity type description
    ' Displays the activity edit dialog and if the dialog is cancelled
    '   This function deletes the newly created activity
    '========================================================================================================
    Overridable Sub CreateActivityPopup(ByVal sActivityType As String, _
        ByVal StartTime As Date, ByVal EndTime As Date, _
        ByVal UserName As String, _
        ByVal ScheduleWith As Contact, _
        ByVal Regarding As String, _
        ByVal Details As String)
        'First lets find the User Id that matches the username
        Dim User As User = Nothing
        For Each u As User In MetadataManager.ActFwk.Users.Users
            If u.UserLogOn = UserName Then
                User = u
                Exit For
            End If
        Next
        'Lets find the Activity type requested by the naem
        Dim ActType As Act.Framework.Activities.ActivityType = Nothing
        For Each t As Act.Framework.Activities.ActivityType In MetadataManager.ActFwk.Activities.GetActivityTypes
            If t.Name = sActivityType Then
                ActType = t
                Exit For
            End If
        Next
        'Now lets set up the activity
        If Not User Is Nothing AndAlso Not ActType Is Nothing Then
            ' The activity is saved before the dialog opens, because the edit dialog needs a
            ' stored activity instance.
            Dim NewActivity As ActivityTemplate = MetadataManager.ActFwk.Activities.CreateActivity(ActType, StartTime, EndTime, User.ID)
            NewActivity.ActivityContacts.Add(ScheduleWith)
            NewActivity.Details = Details
            NewActivity.Regarding = Regarding
            NewActivity.Update()

            ' EditActivity takes an Activity, not the template, so the stored instance is
            ' fetched by ActivityId. Entry 0 is assumed to exist right after Update.
            Dim activity As Activity = MetadataManager.ActFwk.Activities.GetActivityInstancesByActivityId(New Guid() {NewActivity.ActivityId})(0)
            If MetadataManager.ActUI.UIActivityManager.EditActivity(activity, False) = DialogResult.OK Then
            Else
                ' The activity already exists, so cancelling the dialog must delete it.
                ' Otherwise a cancelled popup would still leave an activity behind.
                MetadataManager.ActUI.UIActivityManager.DeleteActivity(activity, False)
            End If
        End If
    End Sub

#End Region

#Region "Histories"
    '========================================================================================================
    ' Creates a History record against a contact
    ' UserId is the ID of the user (current user) who creates the histor
    '========================================================================================================
    Overridable Sub CreateHistory(ByVal Contact As Contact, ByVal sHistoryType As String, ByVal HistoryDate As Date, ByVal Regarding As String, ByVal Details As String)
        Dim UserId As Guid
        Dim History As Act.Framework.Histories.History
        Dim HistoryType As Act.Framework.Histories.HistoryType = Nothing
        ' The history type is matched on an exact Name. If none matches, nothing is created
        ' and no error is raised.
        For Each t As Act.Framework.Histories.HistoryType In MetadataManager.ActFwk.Histories.GetHistoryTypes
            If t.Name = sHistoryType Then
                HistoryType = t
                Exit For
            End If
        Next
        If Not HistoryType Is Nothing Then
            History = MetadataManager.ActFwk.Histories.CreateHistory(Contact, UserId, HistoryType, False, HistoryDate, HistoryDate, Regarding, Details)
        End If
    End Sub
    ''' <summary>
    ''' Uses the first linked contact. Nothing happens when no contact is linked or
    ''' GetHistoryType returns Nothing. GetParentContacts is queried twice, once for the count
    ''' and once for the entry.
    ''' </summary>
    Overridable Sub CreateHistory(ByVal sHistoryType As String, ByVal HistoryDate As Date, ByVal Regarding As String, ByVal Details As String)
        If GetParentContacts.Count > 0 Then
            Dim Contact As Contact = GetParentContacts()(0)
            Dim HistoryType As Act.Framework.Histories.HistoryType = Nothing
            HistoryType = MetadataManager.ActFwk.Histories.GetHistoryType(sHistoryType)
            If HistoryType IsNot Nothing Then
                Dim Id As Guid
                Dim History As Act.Framework.Histories.History = MetadataManager.ActFwk.Histories.CreateHistory(Contact, Id, HistoryType, False, HistoryDate, HistoryDate, Regarding, Details)
            End If
        End If
    End Sub
#End Region

#Region "Email"
    '========================================================================================================
    ' Sends an email via a hidden outlook window
    '========================================================================================================
    Overridable Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String) As Boolean
        ' The result of Globals.SendEmailViaOutlook is passed back unchanged.
        Return Globals.SendEmailViaOutlook(ToEmail, Subject, Message, 0)
    End Function

#End Region

    '========================================================================================================
    'Function used to get the a parent custom record based on a child ER. The parent record will be obtained
    'based on a the specified foreign key between the two record types.
    '========================================================================================================
    Overridable Function GetParentRecord(ByVal ParentTableName As String, ByVal ForeignKeyFieldName As String) As CustomSubEntity
        ' The foreign key is looked up in the current form's table, not in the parent table.
        Dim ForeignKeyField As ACTFieldDescriptor = GetFieldDescriptor(Me.SubEntityForm.CustomTable.Name, ForeignKeyFieldName)

        If Not ForeignKeyField Is Nothing Then
            Dim ParentId As Guid
            Try
                ' The descriptor is read through PropertyDescriptor.GetValue. An empty or
                ' missing value leaves ParentId at its default, which is treated below as
                ' having no parent. Malformed text makes New Guid throw, and that error is
                ' wrapped so callers get one message.
                Dim pid As String = CStr(CType(ForeignKeyField.FieldDescriptor, System.ComponentModel.PropertyDescriptor).GetValue(Me.SubEntityForm.SubEntity))
                If Not pid Is Nothing AndAlso pid.Length > 0 Then
                    ParentId = New Guid(pid)
                End If
            Catch ex As Exception
                Throw New Exception("Could not get parent record ID", ex)
            End Try
            ' Only a parsed, non-default ID leads to a lookup. Otherwise Nothing is returned.
            If ParentId.ToString <> Guid.Empty.ToString Then
                'ParentId was retrieved
                Dim ParentCustomTable As CustomTable = MetadataManager.CTM.CustomTable(ParentTableName)
                If Not ParentCustomTable Is Nothing Then
                    ' Only the first returned row is used. An unknown parent table or an ID
                    ' with no row both give Nothing.
                    Dim ParentRecords As CustomEntityList(Of CustomSubEntity) = ParentCustomTable.Manager.GetCustomEntitiesByID(Nothing, ParentId)
                    If ParentRecords.Count > 0 Then
                        Return ParentRecords(0)
                    End If
                    Return Nothing
                End If
            End If
        End If

        Return Nothing
    End Function

#End Region

#Region "Form Errors"
    Overridable Sub SetError(ByVal FieldName As String, ByVal Message As String)
        ' FieldName may also be a relationship name, because GetField falls back to those. If
        ' no control matches, GetField returns Nothing and this line throws.
        Me.GetField(FieldName).FieldControl.SetError(Me.GetField(FieldName).InputControl, Message)
    End Sub

    Overridable Sub ClearError(ByVal FieldName As String)
        ' FieldName must match a control on the form, or GetField returns Nothing and this
        ' throws.
        Me.GetField(FieldName).FieldControl.ClearError()
    End Sub
#End Region

#Region "Parent Record's Values"
    Overridable Function GetParentRecordValue(ByVal ParentTableName As String, ByVal ForeignKeyFieldName As String, ByVal DisplayName As String) As Object
        ' When no parent is found, Nothing is passed on as the record to
        ' GetSubEntityRecordValue.
        Return GetSubEntityRecordValue(GetParentRecord(ParentTableName, ForeignKeyFieldName), DisplayName)
    End Function
#End Region

End Class
