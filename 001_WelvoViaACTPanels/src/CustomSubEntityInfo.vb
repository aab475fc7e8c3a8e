' Shows the records of one custom sub-entity table as a configurable panel component. It names the
' table, lists the fields to display and which are shown by default, loads matching records, and
' offers open, delete and navigation actions on them. Setting SubEntityName resolves the entity
' descriptor and manager that the field, loading and action members read, so it has to happen,
' directly or while deserializing, before fields or data are requested. Loading runs a query built
' from an optional date range and a record-manager filter. When a filter field is set, the results
' are then narrowed in memory by the stored operator and value. The table name, date option and
' filter round-trip through the XML that InnerSerialize writes and InnerDeserialize reads back.
Imports System.Xml
Imports Act.Framework.CustomEntities
Imports Act.Framework.Lookups
Imports DRARAVAN
Imports Act.Framework.MutableEntities
Imports Act.Shared.Collections
Imports System.Data.SqlClient
Imports System.Threading
Imports System.ComponentModel
Imports Act.Framework
Imports Act.UI

''' <summary>
''' Holds one sub-entity selection, an optional single-field in-memory filter (Field, Operator,
''' Value) and a date-filter flag. The descriptor and manager are derived from the name and are not
''' set any other way.
''' </summary>
Public Class CustomSubEntityInfo
    Inherits ACTEntityComponent

    ''' <summary>
    ''' Changed through SubEntityName so that the descriptor and manager stay in step with it.
    ''' </summary>
    Private _SubEntityName As String
    ''' <summary>
    ''' Resolved from the name in the SubEntityName setter. It stays Nothing when the name matches
    ''' no sub-entity, which turns off the delete action and every parent-link check.
    ''' </summary>
    Private _SubEntityDescriptor As CustomEntityDescriptor
    ''' <summary>
    ''' Assigned only when a descriptor was found. Queries, deletes, record-manager lookups and
    ''' field lists all go through it.
    ''' </summary>
    Private _SubEntityManager As CustomSubEntityManager(Of CustomSubEntity)
    Private _CustomTable As CustomTable
    Private _Field As ACTField
    Private _Operator As String
    Private _Value As String
    Private _Criteria As Criteria()
    Private _XML As String = ""
    ''' <summary>
    ''' Backs both FilterByDate and UsesDateFields, so turning date filtering on also reports that
    ''' the component uses date fields.
    ''' </summary>
    Dim _AllowFilterByDate As Boolean
    ''' <summary>
    ''' Limits the outdated-designer message to one showing per component instance, since Fields can
    ''' be read many times.
    ''' </summary>
    Private mmeExceptionShown As Boolean


#Region " Core "

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Custom Sub Entity"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Dim SubEntities() As CustomEntityDescriptor
            ' Lists each defined custom sub-entity's display name on its own line after the fixed
            ' intro, so the text follows whatever entities exist at the time of reading.
            Dim StrReturn As String = "Allows you to view data from custom tables." & vbCrLf & vbCrLf & "Entities that can be shown: "

            SubEntities = ACTApp.CustomEntities.GetCustomSubEntities()
            For Each entity As CustomEntityDescriptor In SubEntities
                StrReturn &= vbNewLine & entity.DisplayName
            Next

            Return StrReturn
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Solution"
        End Get
    End Property

    Public Overrides ReadOnly Property ShowSelectGroupButton() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.CustomSubEntity
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            ' Allowed only when the version check passes, an application is present and at least
            ' one custom sub-entity is defined. Any failing condition falls through to False.
            If IsVersionAllowed Then
                If Not ACTApp Is Nothing Then
                    If ACTApp.CustomEntities.GetCustomSubEntities().Length > 0 Then
                        Return True
                    End If
                End If
            End If

            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property UsesDateFields() As Boolean
        Get
            Return _AllowFilterByDate
        End Get
    End Property

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' A new preferences form is built on each read and bound to this component before it
            ' is returned.
            Dim f As New CustomSubEntityPreferences
            f.SetComponent(Me)
            Return f
        End Get
    End Property

    Public ReadOnly Property CustomTable() As CustomTable
        Get
            ' Returns Nothing while no application is connected, so callers must handle a missing
            ' table.
            If (DRARAVAN.Globals.ACTApp Is Nothing) Then Return Nothing

            ' Looked up by SubEntityName on every read rather than cached.
            Return DRARAVAN.Globals.CTM.CustomTable(SubEntityName)
        End Get
    End Property


#End Region

#Region " ACTPanel Specific "

    Public ReadOnly Overrides Property fdRecordManager() As IField
        Get
            ' Returns the first sub-entity field whose name contains MANAGERUSERNAME. If none
            ' matches, the getter ends without a Return, which in VB yields Nothing.
            For Each f As ACTField In ACTComponentController.GetCustomSubEntityFields(SubEntityManager)
                If f.Name.Contains("MANAGERUSERNAME") Then
                    Return f
                End If
            Next f
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            ' Builds the selectable list in order: the sub-entity's own fields, then contact
            ' fields, then company and group fields only when the entity can link to those
            ' parents.
            Dim alReturn As New ArrayList
            alReturn.AddRange(ACTComponentController.GetCustomSubEntityFields(SubEntityManager))
            ' Contact fields are added whatever the entity's parent flags say.
            alReturn.AddRange(ACTComponentController.GetContactFields)

            If Me.AllowedLinkToCompany Then
                alReturn.AddRange(ACTComponentController.GetCompanyFields)
            End If

            If Me.AllowedLinkToGroup Then
                alReturn.AddRange(ACTComponentController.GetGroupFields)
            End If

            Try
                ' Adds the fields of each parent table in a relationship where this table is the
                ' child. Table names are matched case-insensitively, and relationships without a
                ' parent table or child field are skipped.
                If Not Me.CustomTable Is Nothing Then
                    For Each rel As Relationship In Me.CustomTable.Relationships
                        If LCase(rel.ChildTableName) = LCase(Me.SubEntityName) AndAlso Not rel.ParentTable Is Nothing Then
                            If Not rel.ChildTableField Is Nothing Then
                                alReturn.AddRange(ACTComponentController.GetCustomSubEntityFields(rel, rel.ParentTable))
                            End If
                        End If
                    Next
                End If
            Catch ex As MissingMethodException
                ' If a member called in the relationship loop is missing at runtime, the message
                ' is shown once and the fields gathered before the failure are still returned.
                If Not mmeExceptionShown Then
                    MsgBox("Your version of WelvoVia Designer is out of date.  You must upgrade to the latest version for this to work.  http://www.vendor-downloads.example/products/downloads.htm", MsgBoxStyle.Information)
                    mmeExceptionShown = True
                End If
            End Try

            Return alReturn
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim alReturn As New ArrayList
            ' When a record manager field exists, its column always comes first, at width 100.
            Dim r As ACTField = fdRecordManager
            If Not r Is Nothing Then
                alReturn.Add(New ListColumn(fdRecordManager, 100))
            End If

            ' Up to five more sub-entity fields follow, skipping audit and ownership columns
            ' matched by display-name substring. For example, with eight fields of which Create
            ' Date and Edit Date are two, the first five of the remaining six are taken, giving
            ' six columns with the manager.
            Dim i As Integer = 0
            For Each f As ACTField In ACTComponentController.GetCustomSubEntityFields(SubEntityManager)
                If Not (f.DisplayName.Contains("Create Date") _
                        OrElse f.DisplayName.Contains("Record Creator") _
                        OrElse f.DisplayName.Contains("Edit Date") _
                        OrElse f.DisplayName.Contains("Last Edited By") _
                        OrElse f.DisplayName.Contains("Record Manager") _
                        OrElse f.DisplayName.Contains("Private")) Then
                    alReturn.Add(New ListColumn(f, 100))
                    i += 1
                    If i >= 5 Then
                        Exit For
                    End If
                End If
            Next f

            Return alReturn
        End Get
    End Property

    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            ' No short field list is offered for graphs.
            Dim alReturn As New ArrayList

            Return alReturn
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            ' Graph categories default to the record manager field, which is Nothing when no such
            ' field exists.
            Return Me.fdRecordManager
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphValueField() As IField
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Field, Operator and Value make up the optional in-memory filter applied in Components. A
    ''' Nothing Field switches that filter off.
    ''' </summary>
    Public Property Field() As ACTField
        Get
            Return _Field
        End Get
        Set(ByVal Value As ACTField)
            _Field = Value
        End Set
    End Property

    ''' <summary>
    ''' The recognised values are Contains, =, &lt; and &gt;. With Field set, any other text matches
    ''' no records.
    ''' </summary>
    Public Property [Operator]() As String
        Get
            Return _Operator
        End Get
        Set(ByVal Value As String)
            _Operator = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared as text, or parsed as a date, depending on the filter field's data type.
    ''' </summary>
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal Value As String)
            _Value = Value
        End Set
    End Property

#End Region

#Region " DataComponent Implementation "

    ''' <summary>
    ''' Writes a CustomSubEntity element after the base data. It carries the table name and date
    ''' flag as attributes, an optional FilterDateField child, and an optional Filter child with the
    ''' operator, value and field.
    ''' </summary>
    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)

        xw.WriteStartElement("CustomSubEntity")

        xw.WriteAttributeString("SubEntityName", Me.SubEntityName)
        ' The Boolean is written in its string form, which InnerDeserialize reads back with
        ' Boolean.TryParse.
        xw.WriteAttributeString("FilterByDate", Me.FilterByDate)

        ' DateField falls back to the Create Date field when none was chosen, so this element is
        ' written whenever that lookup succeeds.
        If Not Me.DateField Is Nothing Then
            xw.WriteStartElement("FilterDateField")
            Me.DateField.Serialize(xw)
            xw.WriteEndElement()
        End If

        ' Written only when a filter field is set, so a component without a filter reloads with
        ' Field still Nothing.
        If Not Field Is Nothing Then
            xw.WriteStartElement("Filter")

            xw.WriteAttributeString("FilterOperator", Me.Operator)
            xw.WriteAttributeString("FilterValue", Me.Value)
            Me.Field.Serialize(xw)
            xw.WriteEndElement()
        End If

        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads forward until the end tag of CustomSubEntity, or stops at an empty element.
    ''' </summary>
    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
        Dim ElementName As String

        WriteBeginDeserializationLoopToLog()
        Do
            reader.Read()
            WriteReaderToLog(reader)
            If reader.NodeType = XmlNodeType.Element Then
                WriteBeginElementToLog(reader)
                ElementName = reader.LocalName
                If ElementName = "CustomSubEntity" Then
                    ' Setting the name first resolves the descriptor and manager before the nested
                    ' field elements are deserialized against this component.
                    Me.SubEntityName = reader("SubEntityName")
                    ' VB passes the property ByRef by copying the result back through its setter,
                    ' so a missing or invalid attribute leaves FilterByDate False.
                    Boolean.TryParse(reader("FilterByDate"), Me.FilterByDate)

                    ' A self-closing element has no children and no end tag, so the inner loop is
                    ' skipped rather than reading past it.
                    If Not reader.IsEmptyElement Then
                        Do
                            reader.Read()
                            If reader.NodeType = XmlNodeType.Element Then
                                Select Case reader.Name
                                    Case "FilterDateField"
                                        ' Assigns the stored date field directly, so the Create
                                        ' Date fallback in DateField applies only when this
                                        ' element is absent.
                                        Me._DateField = CType(ACTField.Deserialize(reader, Globals.ComponentTypes.CustomSubEntity, Me), ACTField)
                                    Case "Filter"
                                        ' Operator and value are read from attributes while the
                                        ' reader still sits on the Filter element.
                                        Me.Operator = reader("FilterOperator")
                                        Me.Value = reader("FilterValue")
                                        Me._Field = CType(ACTField.Deserialize(reader, Globals.ComponentTypes.CustomSubEntity, Me), ACTField)
                                End Select
                            End If
                        Loop Until (reader.NodeType = XmlNodeType.EndElement AndAlso reader.Name = "CustomSubEntity")
                    End If
                End If
                WriteEndElementToLog(reader)
            End If
        Loop Until reader.IsEmptyElement OrElse (reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "CustomSubEntity")
        WriteEndDeserializationLoopToLog()
    End Sub

#End Region

    Protected Overrides ReadOnly Property DefaultDateFrom() As String
        Get
            ' Date ranges start at Today unless configured otherwise.
            Return "Today"
        End Get
    End Property

    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            ' Without an explicit date field, the sub-entity Create Date field, found by display
            ' name, is used for date filtering and for serialization.
            If _DateField Is Nothing Then
                Return ACTComponentController.GetField(Globals.ComponentTypes.CustomSubEntity, ACTComponentController.FieldNameType.DisplayName, "Create Date")
            End If

            Return _DateField
        End Get
    End Property

    Public Property SubEntityName() As String
        Get
            Return _SubEntityName
        End Get
        Set(ByVal Value As String)
            ' Re-resolves the descriptor and, when one is found, the manager. If the name matches
            ' nothing, an error is logged and the manager keeps its previous value.
            _SubEntityName = Value
            _SubEntityDescriptor = ACTApp.CustomEntities.GetCustomEntityDescriptor(Value)

            If Not _SubEntityDescriptor Is Nothing Then
                _SubEntityManager = ACTApp.CustomEntities.GetSubEntityManager(Of CustomSubEntity)(_SubEntityDescriptor)
            Else
                WriteToLog("Panel could not be loaded because sub-entity (" & Value & ") does not exist.", Logging.DiagnosticLevel.Error)
            End If
        End Set
    End Property

    Public ReadOnly Property SubEntityDescriptor() As CustomEntityDescriptor
        Get
            Return _SubEntityDescriptor
        End Get
    End Property

    Public ReadOnly Property SubEntityManager() As CustomSubEntityManager(Of CustomSubEntity)
        Get
            Return _SubEntityManager
        End Get
    End Property

    Public Property XML() As String
        Get
            Return _XML
        End Get
        Set(ByVal Value As String)
            _XML = Value
        End Set
    End Property

    Public Property Criteria() As Criteria()
        Get
            Return _Criteria
        End Get
        Set(ByVal Value As Criteria())
            _Criteria = Value
        End Set
    End Property

    ''' <summary>
    ''' Shares its backing field with UsesDateFields.
    ''' </summary>
    Public Property FilterByDate() As Boolean
        Get
            Return _AllowFilterByDate
        End Get
        Set(ByVal Value As Boolean)
            _AllowFilterByDate = Value
        End Set
    End Property

#Region " Load Entity Components "

    Public Overrides ReadOnly Property FilterCriteria() As Act.Framework.IFilterCriteria()
        Get
            ' Rebuilt on every read, so changes to the date range or the user list take effect on
            ' the next load.
            _FilterCriteria = New ArrayList
            ' With date filtering on, records are limited to DateFrom through DateTo, both
            ' inclusive, on the date field.
            If FilterByDate Then
                If Not Me.DateField Is Nothing Then
                    Dim dtFrom As New Act.Framework.ComparisonFilterCriteria(Me.DateField.FieldDescriptor, Act.Framework.ComparisonFilterCriteria.Operation.GreaterThanOrEqual, Me.DateFrom)
                    Dim dtTo As New Act.Framework.ComparisonFilterCriteria(Me.DateField.FieldDescriptor, Act.Framework.ComparisonFilterCriteria.Operation.LessThanOrEqual, Me.DateTo)

                    _FilterCriteria.Add(dtFrom)
                    _FilterCriteria.Add(dtTo)
                End If
            End If

            ' Always restricts records to those whose record manager is among UserNames, whether
            ' or not the date filter is on.
            Dim rmFilter As New Act.Framework.InFilterCriteria(Me.SubEntityManager.GetRecordManagerFieldDescriptor, UserNames)

            _FilterCriteria.Add(rmFilter)


            ' Converted to a typed array because the manager's query call takes IFilterCriteria().
            Return CType(_FilterCriteria.ToArray(GetType(Act.Framework.IFilterCriteria)), Act.Framework.IFilterCriteria())
        End Get
    End Property

    Public Overrides Property Components() As System.Collections.ICollection
        Get
            ' A collection already assigned through the setter is returned as is, without
            ' querying.
            If Not MyBase.Components Is Nothing Then Return MyBase.Components

            onRetrieveDataBegin(Me, New EventArgs)
            Dim clsList As CustomEntityList(Of CustomSubEntity) = Nothing
            Dim alReturn As New ArrayList
            ' Data is queried only when no group is set. With a group, the result is Nothing when
            ' Field is unset, or an empty list otherwise.
            If Me.Group Is Nothing Then
                Try
                    ' The query applies the date and record-manager criteria. The single-field
                    ' filter below then runs client-side over the returned list.
                    clsList = Me.SubEntityManager.GetCustomEntities(Nothing, Me.FilterCriteria)
                    If Not Me.Field Is Nothing Then
                        For Each clsSubEntity As CustomSubEntity In clsList
                            Dim objValue As Object = Me.Field.FieldDescriptor.GetValue(clsSubEntity)

                            ' Records whose field value is Nothing never match, whatever the
                            ' operator.
                            If Not objValue Is Nothing Then
                                Select Case Me.Operator
                                    Case "Contains"
                                        ' Contains is a case-insensitive substring test on the
                                        ' value's text.
                                        If LCase(objValue.ToString).Contains(LCase(Me.Value)) Then
                                            alReturn.Add(clsSubEntity)
                                        End If
                                    Case "="
                                        ' For =, the test depends on the field's data type. Text,
                                        ' numeric and bit types compare lowercased text, so Value
                                        ' must be written the way the stored value prints.
                                        Select Case CType(Me.Field.FieldDescriptor.ACTFieldType, Act.Framework.Database.FieldDataType)
                                            Case Act.Framework.Database.FieldDataType.String, Act.Framework.Database.FieldDataType.Currency, Act.Framework.Database.FieldDataType.DoubleWord, Act.Framework.Database.FieldDataType.Numeric, Act.Framework.Database.FieldDataType.QuadWord, Act.Framework.Database.FieldDataType.Word, Act.Framework.Database.FieldDataType.Bit
                                                If LCase(objValue.ToString) = LCase(Value) Then
                                                    alReturn.Add(clsSubEntity)
                                                End If
                                            Case Act.Framework.Database.FieldDataType.DateTime
                                                Dim dtValue As Date
                                                If Date.TryParse(Me.Value, dtValue) Then
                                                    ' DateTime equality compares short date strings, so
                                                    ' the time of day is ignored. An unparsable Value
                                                    ' matches nothing.
                                                    If CType(objValue, Date).ToShortDateString = dtValue.ToShortDateString Then
                                                        alReturn.Add(clsSubEntity)
                                                    End If
                                                End If
                                            Case Act.Framework.Database.FieldDataType.SmallDateTime, Act.Framework.Database.FieldDataType.DateOnly, Act.Framework.Database.FieldDataType.TimeOnly
                                                ' Exact, case-sensitive comparison of the stored
                                                ' value's text with Value, or of the stored date
                                                ' with Value parsed as a date.
                                                Dim dtValue As Date
                                                If objValue.ToString = Value OrElse (TypeOf objValue Is Date AndAlso Date.TryParse(Me.Value, dtValue) AndAlso CType(objValue, Date) = dtValue) Then
                                                    alReturn.Add(clsSubEntity)
                                                End If
                                            Case Act.Framework.Database.FieldDataType.BirthDay
                                                Dim dtValue As Date
                                                If Date.TryParse(Me.Value, dtValue) Then
                                                    ' The parsed date is moved into the stored
                                                    ' birthday's year, so only month and day must agree.
                                                    ' A Value of 29 February keeps its own year when the
                                                    ' stored year is not a leap year, since that day
                                                    ' does not exist there, and then it cannot match.
                                                    If Date.IsLeapYear(CType(objValue, Date).Year) OrElse dtValue.Month <> 2 OrElse dtValue.Day <> 29 Then dtValue = New Date(CType(objValue, Date).Year, dtValue.Month, dtValue.Day)
                                                    If dtValue.ToShortDateString = CType(objValue, Date).ToShortDateString Then
                                                        alReturn.Add(clsSubEntity)
                                                    End If
                                                End If
                                            Case Act.Framework.Database.FieldDataType.Character
                                                ' Character fields compare case-insensitively, as
                                                ' text does.
                                                If LCase(objValue.ToString) = LCase(Me.Value) Then
                                                    alReturn.Add(clsSubEntity)
                                                End If
                                        End Select
                                    Case "<"
                                        Select Case CType(Me.Field.FieldDescriptor.ACTFieldType, Act.Framework.Database.FieldDataType)
                                            Case Act.Framework.Database.FieldDataType.SmallDateTime, Act.Framework.Database.FieldDataType.DateOnly, Act.Framework.Database.FieldDataType.TimeOnly
                                                ' For these types, the stored object is compared
                                                ' with the Value string through late binding, so the
                                                ' result follows VB Object comparison rules rather
                                                ' than an explicit date parse.
                                                If objValue < Me.Value Then
                                                    alReturn.Add(clsSubEntity)
                                                End If
                                            Case Act.Framework.Database.FieldDataType.DateTime
                                                Dim dtValue As Date
                                                If Date.TryParse(Me.Value, dtValue) Then
                                                    ' DateTime ordering uses the full parsed date and
                                                    ' time. An unparsable Value matches nothing.
                                                    If CType(objValue, Date) < dtValue Then
                                                        alReturn.Add(clsSubEntity)
                                                    End If
                                                End If
                                            Case Act.Framework.Database.FieldDataType.BirthDay
                                                Dim dtValue As Date
                                                If Date.TryParse(Me.Value, dtValue) Then
                                                    ' Places the Value's month and day in the stored
                                                    ' birthday's year by adding days to the first of the
                                                    ' month, so 29 February in a non-leap year becomes 1
                                                    ' March. The record matches when its birthday falls
                                                    ' earlier in its own year than that day.
                                                    dtValue = New Date(CType(objValue, Date).Year, dtValue.Month, 1).AddDays(dtValue.Day - 1)
                                                    If dtValue > CType(objValue, Date) Then
                                                        alReturn.Add(clsSubEntity)
                                                    End If
                                                End If
                                        End Select
                                    Case ">"
                                        Select Case CType(Me.Field.FieldDescriptor.ACTFieldType, Act.Framework.Database.FieldDataType)
                                            Case Act.Framework.Database.FieldDataType.SmallDateTime, Act.Framework.Database.FieldDataType.DateOnly, Act.Framework.Database.FieldDataType.TimeOnly
                                                If objValue > Me.Value Then
                                                    alReturn.Add(clsSubEntity)
                                                End If
                                            Case Act.Framework.Database.FieldDataType.DateTime
                                                Dim dtValue As Date
                                                If Date.TryParse(Me.Value, dtValue) Then
                                                    If CType(objValue, Date) > dtValue Then
                                                        alReturn.Add(clsSubEntity)
                                                    End If
                                                End If
                                            Case Act.Framework.Database.FieldDataType.BirthDay
                                                Dim dtValue As Date
                                                If Date.TryParse(Me.Value, dtValue) Then
                                                    ' Here the day is clamped to the month's length
                                                    ' instead, so 29 February becomes 28 February in a
                                                    ' non-leap year. The record matches when its
                                                    ' birthday falls later than that day.
                                                    dtValue = New Date(CType(objValue, Date).Year, dtValue.Month, Math.Min(dtValue.Day, Date.DaysInMonth(CType(objValue, Date).Year, dtValue.Month)))
                                                    If dtValue < CType(objValue, Date) Then
                                                        alReturn.Add(clsSubEntity)
                                                    End If
                                                End If
                                        End Select
                                End Select
                            End If
                        Next
                    End If
                Catch ex As SqlException
                    ' SQL errors are reported through the timeout handler with a no-group label.
                    ' The getter then carries on and returns whatever was gathered.
                    ShowTimeoutError(ex, "CustomSubEntityInfo - No Group")
                Catch ex As Exception
                    ' Unrecognised errors are only logged. A known error waits one second and
                    ' rereads the property, rerunning the whole query and returning that result
                    ' directly.
                    If Not IsKnownError(ex) Then
                        WriteToLog(ex.ToString, Logging.DiagnosticLevel.Warning)
                    Else
                        Thread.Sleep(1000)
                        Return Components
                    End If
                End Try
            End If
            onRetrieveDataComplete(Me, New EventArgs)

            ' Without a filter field, the framework list is returned as is, which is Nothing if
            ' the query failed. With one, the filtered ArrayList is returned.
            If Field Is Nothing Then
                Return clsList
            Else
                Return alReturn
            End If
        End Get
        Set(ByVal Value As System.Collections.ICollection)
            ' Assigning a collection makes later reads return it without querying.
            MyBase.Components = Value
        End Set
    End Property

    Private Function IsKnownError(ByVal ex As Exception) As Boolean
        ' Only the duplicate-key dictionary message counts as known. For anything else the
        ' function ends without a Return and so yields False.
        If ex.Message.Contains("Item has already been added. Key in dictionary:") Then
            Return True
        End If
    End Function

#End Region

#Region " Display Data Properly "

    Public Overrides Sub DoubleClickAction(ByVal Component As Object)
        If Not ACTUI Is Nothing Then
            ' Opens the entity form of the table's first screen. With no UI, no table or no
            ' screens, nothing happens.
            Dim tblEntity As CustomTable = DRARAVAN.Globals.CTM.CustomTable(Me.SubEntityName)

            If Not tblEntity Is Nothing Then
                Dim entityForm As SubEntityForm = Nothing
                If Not tblEntity Is Nothing Then
                    If tblEntity.Screens.Count > 0 Then
                        entityForm = tblEntity.Screens(0).EntityForm
                    End If
                End If

                If Not entityForm Is Nothing Then
                    ' The clicked record is fetched again by ID so the form receives a freshly
                    ' loaded list. The entry whose ID text equals the clicked record's becomes the
                    ' form's current record.
                    Dim clsSubEntityList As CustomEntityList(Of CustomSubEntity) = Me.SubEntityManager.GetCustomEntitiesByID(Nothing, New System.Guid() {CType(Component, CustomSubEntity).ID})
                    entityForm.SubEntityList = clsSubEntityList

                    For Each s As CustomSubEntity In clsSubEntityList
                        If CType(Component, CustomSubEntity).ID.ToString = s.ID.ToString Then
                            entityForm.SubEntity = s
                        End If
                    Next

                    ' The form is shown only when it has a current record.
                    If Not entityForm.SubEntity Is Nothing Then
                        entityForm.Show()
                    End If
                End If
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim action As RightClickAction
            Dim alReturn As New List(Of RightClickAction)

            ' Delete is offered whenever the descriptor resolved, even without a UI. Each
            ' navigation action needs a UI and the matching parent link.
            If Not SubEntityDescriptor Is Nothing Then alReturn.Add(New RightClickAction("Delete " & SubEntityDescriptor.DisplayName, AddressOf DeleteCustomSubEntity))

            If Not ACTUI Is Nothing Then
                If Me.AllowedLinkToContact Then
                    action = New RightClickAction("Go to Contact", AddressOf GoToContact)

                    alReturn.Add(action)
                End If

                If Me.AllowedLinkToCompany Then
                    action = New RightClickAction("Go to Company", AddressOf GoToCompany)
                    alReturn.Add(action)
                End If

                If Me.AllowedLinkToGroup Then
                    action = New RightClickAction("Go to Groups", AddressOf GoToGroup)
                    alReturn.Add(action)
                End If
            End If

            Return alReturn
        End Get
    End Property

    Public ReadOnly Property AllowedLinkToContact() As Boolean
        Get
            ' ParentEntity is treated as bit flags: it is masked with the Contact flag and passes
            ' only if all of that flag's bits are set, so an entity with several parent types
            ' passes each matching check. With no descriptor or no match, the getter falls through
            ' and returns False.
            If Not Me.SubEntityDescriptor Is Nothing AndAlso (CInt(Me.SubEntityDescriptor.ParentEntity) And CType(Globals.ACTComponentTypes.Contact, Integer)) = CType(Globals.ACTComponentTypes.Contact, Integer) Then
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property AllowedLinkToCompany() As Boolean
        Get
            ' Same mask test as AllowedLinkToContact, using the Company flag.
            If Not Me.SubEntityDescriptor Is Nothing AndAlso (CInt(Me.SubEntityDescriptor.ParentEntity) And CType(Globals.ACTComponentTypes.Company, Integer)) = CType(Globals.ACTComponentTypes.Company, Integer) Then
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property AllowedLinkToGroup() As Boolean
        Get
            ' Same mask test, using the Group flag.
            If Not Me.SubEntityDescriptor Is Nothing AndAlso (CInt(Me.SubEntityDescriptor.ParentEntity) And CType(Globals.ACTComponentTypes.Group, Integer)) = CType(Globals.ACTComponentTypes.Group, Integer) Then
                Return True
            End If
        End Get
    End Property

    Private Sub UpdateFields(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
    End Sub

    Private Sub DeleteCustomSubEntity(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        ' Asks once for the whole selection, then deletes items one at a time. A failure on one
        ' item is reported and the rest are still attempted.
        If GetSelectedComponents(e.SelectedObjects).Count > 0 Then
            If MsgBox("Warning: This will delete all selected " & SubEntityDescriptor.DisplayName & ".  Are you sure that you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each clsSubEntity As CustomSubEntity In GetSelectedComponents(e.SelectedObjects)
                    If Not clsSubEntity Is Nothing Then
                        Try
                            Me.SubEntityManager.DeleteCustomEntity(clsSubEntity)
                        Catch ex As Exception
                            ErrorController.HandleError(ex, "Could not delete item")
                        End Try
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub GoToContact(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If GetSelectedComponents(e.SelectedObjects).Count > 0 Then
            ' Gathers the IDs of every contact linked to each selected record. A contact linked to
            ' several records is added once per link.
            Dim alIDList As New ArrayList
            Dim clsContacts As Act.Framework.Contacts.ContactList

            For Each clsSubEntity As CustomSubEntity In GetSelectedComponents(e.SelectedObjects)
                If Not clsSubEntity Is Nothing Then
                    clsContacts = clsSubEntity.GetContacts(Nothing)
                    If Not clsContacts Is Nothing Then
                        For Each ctct As Act.Framework.Contacts.Contact In clsSubEntity.GetContacts(Nothing)
                            alIDList.Add(ctct.ID)
                        Next
                    End If
                End If
            Next

            ' The current contact list is replaced even when no IDs were found. The list view
            ' opens for more than one ID and the detail view for exactly one.
            ACTUI.ApplicationState.SetCurrentContactList(ACTApp.Contacts.GetContactsByID(Nothing, CType(alIDList.ToArray(GetType(Guid)), Guid())), Nothing)
            If alIDList.Count > 1 Then
                ACTUI.UIContactManager.ShowListView()
            ElseIf alIDList.Count = 1 Then
                ACTUI.UIContactManager.ShowDetailView()
            End If
        End If
    End Sub

    Private Sub GoToCompany(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If GetSelectedComponents(e.SelectedObjects).Count > 0 Then
            Dim alIDList As New ArrayList
            Dim clsCompanies As Act.Framework.Companies.CompanyList
            Dim clsCompanyList As Act.Framework.Companies.CompanyList

            For Each clsSubEntity As CustomSubEntity In GetSelectedComponents(e.SelectedObjects)
                If Not clsSubEntity Is Nothing Then
                    clsCompanies = clsSubEntity.GetCompanies(Nothing)
                    If Not clsCompanies Is Nothing Then
                        For Each cmp As Act.Framework.Companies.Company In clsSubEntity.GetCompanies(Nothing)
                            alIDList.Add(cmp.ID)
                        Next
                    End If
                End If
            Next

            ' With no IDs nothing changes. With more than one, the found companies become the
            ' current list; with exactly one, that company is shown in the detail view.
            clsCompanyList = ACTApp.Companies.GetCompaniesByID(Nothing, CType(alIDList.ToArray(GetType(Guid)), Guid()))

            If alIDList.Count = 0 Then

            ElseIf alIDList.Count > 1 Then
                ACTUI.ApplicationState.CurrentCompanyList = clsCompanyList
                ACTUI.UICompanyManager.ShowListView()
            ElseIf alIDList.Count = 1 Then
                ACTUI.UICompanyManager.ShowCompany(clsCompanyList(0))
                ACTUI.UICompanyManager.ShowDetailView()
            End If
        End If
    End Sub

    Private Sub GoToGroup(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If GetSelectedComponents(e.SelectedObjects).Count > 0 Then
            Dim alIDList As New ArrayList
            Dim clsGroups As Act.Framework.Groups.GroupList
            Dim clsGroupList As Act.Framework.Groups.GroupList

            For Each clsSubEntity As CustomSubEntity In GetSelectedComponents(e.SelectedObjects)
                If Not clsSubEntity Is Nothing Then
                    clsGroups = clsSubEntity.GetGroups(Nothing)
                    If Not clsGroups Is Nothing Then
                        For Each g As Act.Framework.Groups.Group In clsSubEntity.GetGroups(Nothing)
                            alIDList.Add(g.ID)
                        Next
                    End If
                End If
            Next

            ' Follows the same pattern for groups, where zero IDs fall through both branches and
            ' leave the view unchanged.
            clsGroupList = ACTApp.Groups.GetGroupsByID(Nothing, CType(alIDList.ToArray(GetType(Guid)), Guid()))

            If alIDList.Count > 1 Then
                ACTUI.ApplicationState.CurrentGroupList = clsGroupList
                ACTUI.UIGroupManager.ShowListView()
            ElseIf alIDList.Count = 1 Then
                ACTUI.UIGroupManager.ShowGroup(clsGroupList(0))
                ACTUI.UIGroupManager.ShowDetailView()
            End If
        End If
    End Sub

#End Region

#Region " KPIs "

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            ' No KPIs are defined for this component.
            Dim alReturn As New List(Of KPI)

            Return alReturn
        End Get
    End Property

#End Region

    Public Overrides ReadOnly Property IsDepricated() As Boolean
        Get
            ' Reports the component as current rather than deprecated.
            Return False
        End Get
    End Property
End Class
