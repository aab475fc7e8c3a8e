''' <summary>
''' A source of records for a panel, supplied by a plug-in: its fields, data, actions and KPIs.
''' </summary>
Public Interface IDataComponent
    Inherits IPrintable

    ''' <summary>
    ''' These two events share the plain (sender, EventArgs) signature, so one handler method can
    ''' listen to both the begin and the complete notice.
    ''' </summary>
    Event RetrieveDataBegin(ByVal sender As Object, ByVal e As EventArgs)
    Event RetrieveDataComplete(ByVal sender As Object, ByVal e As EventArgs)

    ReadOnly Property Name() As String
    ReadOnly Property Description() As String
    ReadOnly Property PropertiesForm() As Form
    ReadOnly Property Fields() As ICollection
    ReadOnly Property GraphShortFieldList() As ICollection
    ReadOnly Property DefaultFields() As ICollection
    ''' <summary>
    ''' The three default graph fields are typed IField, while Fields, GraphShortFieldList and
    ''' DefaultFields are untyped ICollection whose items need a cast.
    ''' </summary>
    ReadOnly Property DefaultGraphCategoryField() As IField
    ReadOnly Property DefaultGraphGroupField() As IField
    ReadOnly Property DefaultGraphValueField() As IField
    ReadOnly Property IsAllowed() As Boolean
    Sub DoubleClickAction(ByVal Component As Object)
    ReadOnly Property RightClickActions(ByVal SampleData As ICollection) As List(Of RightClickAction)
    ReadOnly Property KPIs() As List(Of KPI)
    ''' <summary>
    ''' xw is passed ByRef, so an implementation may replace the caller's writer; Deserialize and
    ''' DeserializeField take their reader ByVal.
    ''' </summary>
    Sub Serialize(ByRef xw As System.Xml.XmlWriter)
    Sub Deserialize(ByVal reader As System.Xml.XmlReader)
    Property Components() As ICollection
    ''' <summary>
    ''' Clone returns the interface type, so callers get a copy without knowing the implementing
    ''' class.
    ''' </summary>
    Function Clone() As IDataComponent
    Function DeserializeField(ByVal reader As System.Xml.XmlReader) As Object
    ReadOnly Property ShowSelectUserButton() As Boolean
    ReadOnly Property ShowSelectGroupButton() As Boolean
    ReadOnly Property PanelType() As String
    ReadOnly Property DefaultListControl() As System.Type
    ReadOnly Property MultiNames() As List(Of NameDescriptionPair)
    Property SelectedMultiName() As NameDescriptionPair
    Property ParentPanel() As BasePanel
    ReadOnly Property IsDepricated() As Boolean
    ReadOnly Property DisplayGroup() As String

End Interface
