''' <summary>
''' A field of a data component: its names, type, value read from a record and XML form.
''' </summary>
Public Interface IField

    Enum DataTypes
        None = -1
        Text
        Character
        Number
        DecimalNumber
        Currency
        DOB
        DateOnly
        DateTime
        TimeDuration
        [Boolean]
        AnnualEvent
        [Date]
        Date_Month
        Date_Period
        Date_Year
        [Decimal]
        Money
        Percent
        Time
        TimeInPeriod
    End Enum

    ''' <summary>
    ''' Orders two records by this field; -2 means no opinion.
    ''' </summary>
    Delegate Function dCompare(ByVal Component As IDataComponent, ByVal Field As IField, ByVal First As Object, ByVal Second As Object) As Integer

    Function Deserialize(ByVal reader As System.Xml.XmlReader) As IField
    Sub Serialize(ByVal xw As System.Xml.XmlWriter)
    ReadOnly Property DisplayName() As String
    ReadOnly Property Name() As String
    ReadOnly Property Table() As String
    Default ReadOnly Property Value(ByVal Obj As Object) As Object
    ReadOnly Property DataType() As DataTypes
    ReadOnly Property IsDate() As Boolean
    ReadOnly Property IsNumeric() As Boolean
    Function Compare(ByVal Component As IDataComponent, ByVal First As Object, ByVal Second As Object) As Integer
    Sub SetCompareDelegate(ByVal CompareMethod As dCompare)
    ReadOnly Property PropertyType() As System.Type
    ReadOnly Property PrecisionLeft() As Integer
    ReadOnly Property PrecisionRight() As Integer
    Property DisplayCategory() As String
    Property Tag() As Object

End Interface
