' Wraps one field of an ACT database component so the panels can read its value, label it,
' classify its data type and save or restore it as XML. Each instance holds a field descriptor, a
' component type, an optional table name and display category, plus an optional Tag that
' serialization treats as a relationship. Value resolves the record that owns the field through
' ACTComponentController, reads the field, and reduces RTF text to plain text and dates to
' midnight. Serialize writes a single ACTFieldDescriptor element, and the shared Deserialize reads
' it back by finding the matching field among a component's own Fields rather than building a new
' object.
Imports System.Xml
Imports Act.Framework.Database

Public Class ACTField
    Implements IField

    ''' <summary>
    ''' Field is the kind assumed by the shorter constructors and by Deserialize whenever the Type
    ''' attribute is missing or unrecognised.
    ''' </summary>
    Public Enum Type
        Field
        Dynamic
    End Enum

    ''' <summary>
    ''' Shared by every instance, so the upgrade message in Deserialize appears at most once per
    ''' process.
    ''' </summary>
    Private Shared mmeExceptionShown As Boolean

    ''' <summary>
    ''' The shorter constructors chain to the full one, passing Field as the kind and an empty table
    ''' name when none is given.
    ''' </summary>
    Public Sub New(ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor, ByVal Table As Globals.ComponentTypes)
        Me.New(FieldDescriptor, Table, ACTField.Type.Field, "") 'Default to field type
    End Sub

    Public Sub New(ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor, ByVal Table As Globals.ComponentTypes, ByVal TableName As String)
        Me.New(FieldDescriptor, Table, ACTField.Type.Field, TableName) 'Default to field type
    End Sub

    Public Sub New(ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor, ByVal Table As Globals.ComponentTypes, ByVal Type As ACTField.Type, ByVal TableName As String)
        _FD = FieldDescriptor
        _Table = Table
        _Type = Type
        _TableName = TableName
    End Sub

    ''' <summary>
    ''' Stays Nothing until SetCompareDelegate is called; Compare checks it before invoking.
    ''' </summary>
    Private ReadOnly Property CompareMethod() As IField.dCompare
        Get
            Return _CompareMethod
        End Get
    End Property

    Private _FD As Act.Framework.ComponentModel.DBFieldDescriptor
    ''' <summary>
    ''' Table gives the enum name of this value, while TableID gives its numeric text, which
    ''' Serialize writes and Deserialize converts back.
    ''' </summary>
    Protected _Table As Globals.ComponentTypes
    ''' <summary>
    ''' When non-empty, it overrides the enum name in Table and becomes the label fallback in
    ''' DisplayName and Name if no display category is set.
    ''' </summary>
    Private _TableName As String
    Private _DisplayCategory As String
    Private _Type As ACTField.Type

    ''' <summary>
    ''' Builds the label shown to users: the descriptor's display name plus the category in
    ''' brackets, with DisplayCategory preferred over the table name. For example, a descriptor
    ''' named "Phone" with table name "Contact" gives "Phone (Contact)", and with neither set it
    ''' gives just "Phone".
    ''' </summary>
    Public Overridable ReadOnly Property DisplayName() As String Implements IField.DisplayName
        Get
            If _FD IsNot Nothing Then
                Dim DisplayCat As String
                If String.IsNullOrEmpty(DisplayCategory) Then
                    DisplayCat = _TableName
                Else
                    DisplayCat = DisplayCategory
                End If
                Return _FD.DisplayName & IIf(Not String.IsNullOrEmpty(DisplayCat), " (" & DisplayCat & ")", "")
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same category choice as DisplayName but joins it with "$", so "Contact" and "Phone"
    ''' give "Contact$Phone", and no category gives "$Phone". Serialize and Deserialize take the
    ''' part after the first "$" as the bare field name.
    ''' </summary>
    Public Overridable ReadOnly Property Name() As String Implements IField.Name
        Get
            If _FD IsNot Nothing Then
                Dim DisplayCat As String
                If String.IsNullOrEmpty(DisplayCategory) Then
                    DisplayCat = _TableName
                Else
                    DisplayCat = DisplayCategory
                End If
                Return DisplayCat & "$" & _FD.Name
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' An empty table name falls back to the enum's name, so the result is never blank for a
    ''' defined ComponentTypes value.
    ''' </summary>
    Public ReadOnly Property Table() As String Implements IField.Table
        Get
            If _TableName = "" Then
                Return _Table.ToString
            Else
                Return _TableName
            End If
        End Get
    End Property

    Public ReadOnly Property FieldType() As ACTField.Type
        Get
            Return _Type
        End Get
    End Property

    ''' <summary>
    ''' Returns the enum through implicit conversion, so the text is its number rather than its
    ''' name.
    ''' </summary>
    Public ReadOnly Property TableID() As String
        Get
            Return _Table
        End Get
    End Property

    Public ReadOnly Property FieldDescriptor() As Act.Framework.ComponentModel.DBFieldDescriptor
        Get
            Return _FD
        End Get
    End Property

    Public Property DisplayCategory() As String Implements IField.DisplayCategory
        Get
            Return _DisplayCategory
        End Get
        Set(ByVal value As String)
            _DisplayCategory = value
        End Set
    End Property

    Private _Tag As Object
    Public Property Tag() As Object Implements IField.Tag
        Get
            Return _Tag
        End Get
        Set(ByVal value As Object)
            _Tag = value
        End Set
    End Property

    ''' <summary>
    ''' The Obj argument is passed to ACTComponentController.GetSubComponent together with both
    ''' table forms and the descriptor to locate the object that actually holds this field. If
    ''' nothing is found, or the descriptor rejects the object with an ArgumentException, the
    ''' type-specific empty value from GetNullValue is returned instead.
    ''' </summary>
    Public Overridable ReadOnly Property Value(ByVal Obj As Object) As Object Implements IField.Value
        Get
            If FieldDescriptor IsNot Nothing Then
                Dim Val As Object = ACTComponentController.GetSubComponent(Me, Obj, _Table, Table, FieldDescriptor)
                If Val IsNot Nothing Then
                    Try
                        Dim Data As Object = FieldDescriptor.GetValue(Val)
                        If Data IsNot Nothing AndAlso Not String.IsNullOrEmpty(Data.ToString) Then
                            Try
                                ' Math.Min keeps Substring in range for values shorter than five
                                ' characters, so "ab" is compared whole instead of throwing.
                                If Data.ToString.Substring(0, Math.Min(Data.ToString.Length, 5)) = "{\rtf" Then
                                    ' RTF content is rendered through a RichTextBox and replaced
                                    ' with its plain Text; any failure during conversion is
                                    ' swallowed, leaving the raw value.
                                    Using rtb As New RichTextBox
                                    rtb.Rtf = Data.ToString
                                    Data = rtb.Text
                                    End Using
                                End If
                            Catch
                            End Try
                        End If
                        'strip time from dates
                        If Data IsNot Nothing AndAlso FieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.Date Then
                            ' Drops the time of day from Date fields, so a value at 14:30 comes
                            ' back as the same day at 00:00. DateTime fields are not touched.
                            Dim dt As Date = CDate(Data)
                            Dim Newdt As New Date(dt.Year, dt.Month, dt.Day)
                            Data = Newdt
                        End If

                        Val = Nothing
                        Return Data
                    Catch exp As ArgumentException
                        Return GetNullValue(Me.FieldDescriptor)
                    End Try
                End If
            Else
                Return GetNullValue(Me.FieldDescriptor)
            End If

            Return GetNullValue(Me.FieldDescriptor)
        End Get
    End Property

    ''' <summary>
    ''' Both precision properties read the descriptor's DecimalPrecisionAttribute, defaulting to 0
    ''' digits on the left and 2 on the right when no descriptor or attribute is present.
    ''' </summary>
    Public ReadOnly Property PrecisionLeft() As Integer Implements IField.PrecisionLeft
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                Dim attr As Attribute = Me.FieldDescriptor.Attributes(GetType(Act.Framework.Database.DecimalPrecisionAttribute))
                If attr IsNot Nothing Then
                    Return CType(attr, Act.Framework.Database.DecimalPrecisionAttribute).Left
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property PrecisionRight() As Integer Implements IField.PrecisionRight
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                Dim attr As Attribute = Me.FieldDescriptor.Attributes(GetType(Act.Framework.Database.DecimalPrecisionAttribute))
                If attr IsNot Nothing Then
                    Return CType(attr, Act.Framework.Database.DecimalPrecisionAttribute).Right
                End If
            End If
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Supplies the empty value for a field type: Nothing for Date, DateTime, Unknown and Boolean;
    ''' a Decimal 0 for Money and Real; an Integer 0 for Integer; and an empty string for Text and
    ''' any other type.
    ''' </summary>
    Private Function GetNullValue(ByVal FD As Act.Framework.ComponentModel.DBFieldDescriptor) As Object
        Select Case FD.ACTFieldType
            Case Act.Framework.Database.FieldDataType.Date, Act.Framework.Database.FieldDataType.DateTime, Act.Framework.Database.FieldDataType.Unknown, FieldDataType.Boolean
                Return Nothing
            Case Act.Framework.Database.FieldDataType.Money, FieldDataType.Real
                Dim Val As New Decimal(0)
                Return Val
            Case Act.Framework.Database.FieldDataType.Integer
                Return 0
            Case Act.Framework.Database.FieldDataType.Text
                Return ""
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' The element written here is exactly what the shared Deserialize expects: ComponentType as
    ''' numeric text, Name without its category prefix, Type as the enum name, TableName, and the
    ''' optional DisplayCategory and RelationshipName attributes.
    ''' </summary>
    Public Overridable Sub Serialize(ByVal xw As XmlWriter) Implements IField.Serialize
        xw.WriteStartElement("ACTFieldDescriptor")
        xw.WriteAttributeString("ComponentType", Me.TableID)
        ' IndexOf returns -1 when there is no "$", so Substring(0) keeps the whole name; otherwise
        ' "Contact$Phone" becomes "Phone".
        xw.WriteAttributeString("Name", Me.Name.Substring(Me.Name.IndexOf("$") + 1))
        xw.WriteAttributeString("Type", Me.FieldType.ToString)
        xw.WriteAttributeString("TableName", _TableName)
        If Not String.IsNullOrEmpty(DisplayCategory) Then
            xw.WriteAttributeString("DisplayCategory", Me.DisplayCategory)
        End If
        If Me.Tag IsNot Nothing Then
            ' Tag must be Nothing or a DRARAVAN.Relationship here, or the cast throws.
            xw.WriteAttributeString("RelationshipName", CType(Me.Tag, DRARAVAN.Relationship).RelationshipName)
        End If
        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The instance form passes no component type, so the enum's zero value makes the shared
    ''' overload read ComponentType from the XML.
    ''' </summary>
    Public Overridable Function Deserialize(ByVal reader As XmlReader) As IField Implements IField.Deserialize
        Return Deserialize(reader, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Skips nodes until it reaches an ACTFieldDescriptor element or any end element. Only when it
    ''' stops on that start element does it read the attributes and go on to look up the field.
    ''' </summary>
    Public Shared Function Deserialize(ByVal reader As XmlReader, ByVal ComponentType As Globals.ComponentTypes, ByVal DataComponent As IDataComponent) As IField
        While reader.LocalName <> "ACTFieldDescriptor" AndAlso reader.NodeType <> XmlNodeType.EndElement
            reader.Read()
        End While

        If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "ACTFieldDescriptor" Then
            Dim FT As ACTField.Type
            If reader("Type") = "Field" Then
                FT = ACTField.Type.Field
            ElseIf reader("Type") = "Dynamic" Then
                FT = ACTField.Type.Dynamic
            Else
                FT = ACTField.Type.Field
            End If
            Dim Component As IDataComponent = Nothing
            Dim FieldName As String = reader("Name")
            ' Comparing an enum with Nothing tests it against zero, so a zero argument is replaced
            ' by the attribute value; any non-zero argument takes precedence over the XML.
            If ComponentType = Nothing Then ComponentType = reader("ComponentType")
            Dim TableName As String = ""
            If reader("TableName") <> "" Then TableName = reader("TableName")
            Dim DisplayCategory As String = ""
            If reader("DisplayCategory") <> "" Then DisplayCategory = reader("DisplayCategory")
            ' Creates a fresh info object for the component type, and its Fields are then
            ' searched. Contact and ContactQuery share the same info class, and a type not listed
            ' here leaves Component as Nothing, so no field is found.
            Select Case ComponentType
                Case ComponentTypes.Activity
                    Component = New WelvoVia.ACTPanels.ActivityInfo
                Case ComponentTypes.Company
                    Component = New WelvoVia.ACTPanels.CompanyInfo
                Case ComponentTypes.CompanyQuery
                    Component = New WelvoVia.ACTPanels.CompanyQueryInfo
                Case ComponentTypes.Contact, ComponentTypes.ContactQuery
                    Component = New WelvoVia.ACTPanels.ContactQueryInfo
                Case ComponentTypes.GroupQuery
                    Component = New WelvoVia.ACTPanels.GroupQueryInfo
                Case ComponentTypes.History
                    Component = New WelvoVia.ACTPanels.HistoryInfo
                Case ComponentTypes.Note
                    Component = New WelvoVia.ACTPanels.NoteInfo
                Case ComponentTypes.Opportunity
                    Component = New WelvoVia.ACTPanels.OpportunityInfo
                Case ComponentTypes.Product
                    Component = New WelvoVia.ACTPanels.ProductInfo
                Case ComponentTypes.User
                    Component = New WelvoVia.ACTPanels.UserInfo
                Case ComponentTypes.Sync
                    Component = New WelvoVia.ACTPanels.SyncInfo
                ' A custom sub-entity needs its table name to build the right info object; without
                ' one, the caller's DataComponent is searched instead.
                Case ComponentTypes.CustomSubEntity
                    If TableName <> "" Then
                        Component = New ACTPanels.CustomSubEntityInfo
                        CType(Component, ACTPanels.CustomSubEntityInfo).SubEntityName = TableName
                    Else
                        Component = DataComponent
                    End If

            End Select
            Dim RelationshipName As String = reader("RelationshipName")
            Dim Rel As DRARAVAN.Relationship = Nothing
            ' When a relationship name is present, every relationship is scanned with no early
            ' exit, so the last one with that name is kept. A match also switches the search to
            ' the caller's DataComponent.
            If RelationshipName IsNot Nothing AndAlso RelationshipName.Length > 0 Then
                For Each rel1 As DRARAVAN.Relationship In DRARAVAN.Globals.MetaDataManager.Relationships
                    If rel1.RelationshipName = RelationshipName Then
                        Rel = rel1
                        Component = DataComponent
                    End If
                Next
            End If
            If Component IsNot Nothing Then
                Try
                    ' A field matches when its bare name or its display name equals the saved name
                    ' and its display category equals the saved one. VB string equality treats
                    ' Nothing and "" as equal, so an unset category matches a missing attribute.
                    For Each F As ACTField In Component.Fields
                        If (F.Name.Substring(F.Name.IndexOf("$") + 1) = FieldName OrElse F.DisplayName = FieldName) AndAlso F.DisplayCategory = DisplayCategory Then
                            ' Tag is overwritten on every match, set to the found relationship or
                            ' cleared to Nothing, so a later Serialize writes RelationshipName
                            ' only when a relationship was resolved.
                            F.Tag = Rel
                            Return F
                        End If
                    Next
                Catch mme As MissingMethodException
                    'if its a draravan exception, test to see if it contains DRARAVAN., then show a msgbox if its the first time that we are here...
                    If mme.Message.Contains("DRARAVAN.") Then
                        ' The shared flag limits the message to once per process; a
                        ' MissingMethodException without "DRARAVAN." in its message is swallowed
                        ' and Nothing is returned.
                        If Not mmeExceptionShown Then
                            ' Shown only for a MissingMethodException whose message mentions
                            ' DRARAVAN, and only the first time.
                            MsgBox("Your version of WelvoVia Designer is out of date.  You must upgrade to the latest version for this to work.  http://www.vendor-site.example/products/downloads.htm", MsgBoxStyle.Information)
                            mmeExceptionShown = True
                        End If
                    End If
                End Try
            End If
        End If
        ' Reached when the reader never lands on the element, no component is chosen, no field
        ' matches, or a MissingMethodException was caught.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty string when DisplayName is empty, which happens when there is no
    ''' descriptor; otherwise the result looks like "Contact - Phone (Contact)".
    ''' </summary>
    Public Overrides Function ToString() As String
        If DisplayName <> "" Then
            Return Me.Table & " - " & Me.DisplayName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Unknown is counted as a date here, consistent with DataType mapping it to Date_Month.
    ''' </summary>
    Public Overridable ReadOnly Property IsDate() As Boolean Implements IField.IsDate
        Get
            If Not Me.FieldDescriptor Is Nothing Then
                If Me.FieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.Date OrElse Me.FieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.Unknown OrElse Me.FieldDescriptor.ACTFieldType = FieldDataType.DateTime Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IsNumeric() As Boolean Implements IField.IsNumeric
        Get
            If Not Me.FieldDescriptor Is Nothing Then
                If Me.FieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.Integer OrElse FieldDescriptor.ACTFieldType = FieldDataType.Real OrElse Me.FieldDescriptor.ACTFieldType = Act.Framework.Database.FieldDataType.Money Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The value -1 marks "not overridden", so DataType maps from the descriptor until SetDataType
    ''' stores an explicit type.
    ''' </summary>
    Private _DataType As IField.DataTypes = -1
    Friend Sub SetDataType(ByVal DataType As IField.DataTypes)
        _DataType = DataType
    End Sub
    ''' <summary>
    ''' Maps descriptor types onto the panel's data types: Real to Decimal, Integer to Number,
    ''' Unknown to Date_Month, DateTime to Date_Period, and anything unlisted to Text.
    ''' </summary>
    Public Overridable ReadOnly Property DataType() As IField.DataTypes Implements IField.DataType
        Get
            If _DataType = -1 Then
                Select Case FieldDescriptor.ACTFieldType
                    Case FieldDataType.Real
                        Return IField.DataTypes.Decimal
                    Case FieldDataType.Date
                        Return IField.DataTypes.Date
                    Case FieldDataType.Integer
                        Return IField.DataTypes.Number
                    Case FieldDataType.Money
                        Return IField.DataTypes.Money
                    Case FieldDataType.Unknown
                        Return IField.DataTypes.Date_Month
                    Case FieldDataType.DateTime
                        Return IField.DataTypes.Date_Period
                    Case FieldDataType.Boolean
                        Return IField.DataTypes.Boolean
                    Case FieldDataType.Text
                        Return IField.DataTypes.Text
                    Case Else
                        Return IField.DataTypes.Text
                End Select
            Else
                Return _DataType
            End If
        End Get
    End Property

    ''' <returns>Less than zero if the implied order of first relative to second is less than zero.
    ''' <para>Zero if the implied order of first relative to second is equal to zero.</para>
    ''' <para>Greater than zero if the implied order of first relative to second is greater than zero.
    ''' </para>
    ''' <para>-2 if no comparison method </para>
    ''' </returns>
    Public Function Compare(ByVal Component As IDataComponent, ByVal First As Object, ByVal Second As Object) As Integer Implements IField.Compare
        ' The delegate receives this field as well as the component and both values, so a single
        ' comparer can serve many fields.
        If CompareMethod IsNot Nothing Then
            Return CompareMethod.Invoke(Component, Me, First, Second)
        Else
            Return -2
        End If
    End Function

    Private _CompareMethod As IField.dCompare

    ''' <summary>
    ''' Replaces any earlier delegate; passing Nothing makes Compare return -2 again.
    ''' </summary>
    Public Sub SetCompareDelegate(ByVal CompareMethod As IField.dCompare) Implements IField.SetCompareDelegate
        _CompareMethod = CompareMethod
    End Sub

    ''' <summary>
    ''' The descriptor's own property type takes priority; only without a descriptor is the type
    ''' derived from DataType.
    ''' </summary>
    Public ReadOnly Property PropertyType() As System.Type Implements IField.PropertyType
        Get
            If Me.FieldDescriptor IsNot Nothing Then
                Return Me.FieldDescriptor.PropertyType
            Else
                ' Money, Number, Percent and Decimal all give Decimal; every date variant gives
                ' Date; TimeInPeriod gives Integer; and all other types give String.
                Select Case Me.DataType
                    Case IField.DataTypes.Money, IField.DataTypes.Number, IField.DataTypes.Percent
                        Return GetType(Decimal)
                    Case IField.DataTypes.Date, IField.DataTypes.Date_Month, IField.DataTypes.Date_Period, IField.DataTypes.Date_Year
                        Return GetType(Date)
                    Case IField.DataTypes.Decimal
                        Return GetType(Decimal)
                    Case IField.DataTypes.TimeInPeriod
                        Return GetType(Integer)
                    Case Else
                        Return GetType(String)
                End Select
            End If
        End Get
    End Property
End Class
