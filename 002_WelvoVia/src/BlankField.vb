''' <summary>
''' Implements IField with fixed empty results. The text properties give empty strings, Value and
''' Deserialize give Nothing, both precision properties give zero and PropertyType reports String.
''' Serialize, SetCompareDelegate and the property setters do nothing.
''' </summary>
Public Class BlankField
    Implements IField

    ''' <summary>
    ''' Deserialize, DisplayName, Name, Serialize, Table and Value are Overridable, so a subclass
    ''' can supply real content there; the other members are fixed.
    ''' </summary>
    Public Overridable Function Deserialize(ByVal reader As System.Xml.XmlReader) As IField Implements IField.Deserialize
        Return Nothing
    End Function

    Public Overridable ReadOnly Property DisplayName() As String Implements IField.DisplayName
        Get
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property Name() As String Implements IField.Name
        Get
            Return ""
        End Get
    End Property

    Public Overridable Sub Serialize(ByVal xw As System.Xml.XmlWriter) Implements IField.Serialize

    End Sub

    Public Overridable ReadOnly Property Table() As String Implements IField.Table
        Get
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property Value(ByVal Obj As Object) As Object Implements IField.Value
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property DataType() As IField.DataTypes Implements IField.DataType
        Get
            ' The Integer -1 is converted implicitly to IField.DataTypes.
            Return -1
        End Get
    End Property

    Public ReadOnly Property IsDate() As Boolean Implements IField.IsDate
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsNumeric() As Boolean Implements IField.IsNumeric
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' An empty string makes the field show as blank wherever its ToString text is displayed.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

    Public Function Compare(ByVal Component As IDataComponent, ByVal First As Object, ByVal Second As Object) As Integer Implements IField.Compare
        ' The arguments are ignored and -2 is returned for any input.
        Return -2
    End Function

    Public Sub SetCompareDelegate(ByVal CompareMethod As IField.dCompare) Implements IField.SetCompareDelegate

    End Sub

    Public ReadOnly Property PropertyType() As System.Type Implements IField.PropertyType
        Get
            Return GetType(String)
        End Get
    End Property

    Public ReadOnly Property PrecisionLeft() As Integer Implements IField.PrecisionLeft
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property PrecisionRight() As Integer Implements IField.PrecisionRight
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The setter discards the value, so reading the property after a set still gives the fixed
    ''' default; Tag behaves the same way.
    ''' </summary>
    Public Property DisplayCategory() As String Implements IField.DisplayCategory
        Get
            Return ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Tag() As Object Implements IField.Tag
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

End Class
