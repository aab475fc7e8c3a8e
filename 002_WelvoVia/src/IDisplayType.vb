''' <summary>
''' A way of showing a component's records in a panel (list, graph, KPI table...).
''' </summary>
Public Interface IDisplayType
    ReadOnly Property StyleName() As String
    ReadOnly Property StyleType() As String
    ReadOnly Property PropertiesControl() As Control
    Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
    Property Component() As IDataComponent
    Sub RefreshDisplay(ByVal Components As ICollection)
    Sub Serialize(ByRef xw As System.Xml.XmlWriter)
    Sub Deserialize(ByVal reader As System.Xml.XmlReader)
    Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
    Sub Close()
    Function SerializeToString() As String
    Sub DeserializeFromString(ByVal XML As String)
    Function Clone() As IDisplayType
End Interface
