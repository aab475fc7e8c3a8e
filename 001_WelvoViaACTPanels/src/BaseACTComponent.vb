' Default implementation of IACTDataComponent that ACT! panel components inherit. Most members are
' overridable and return an empty, Nothing or False default, so a subclass overrides only what it
' supports. Serialize and Deserialize are empty here. Clone relies on a subclass's pair to copy a
' component: it writes the component to an XML string and reads that string into a new instance of
' the same runtime type. DeserializeField and GetSelectedComponents serve callers that rebuild a
' field from XML or gather the records behind selected list rows.
Imports WelvoVia
Imports System.Windows.Forms
Imports Act.Framework
Imports System.Xml

Public Enum FilterOptions
    None
    [Date]
    User
    Group
End Enum

Public Class BaseACTComponent
    Implements IACTDataComponent

    ''' <summary>
    ''' Held here and exposed unchanged through Components.
    ''' </summary>
    Protected _Components As ICollection
    Private _ParentPanel As BasePanel
    Public Event RetrieveDataBegin(ByVal sender As Object, ByVal e As EventArgs) Implements IDataComponent.RetrieveDataBegin
    Public Event RetrieveDataComplete(ByVal sender As Object, ByVal e As EventArgs) Implements IDataComponent.RetrieveDataComplete

    ''' <summary>
    ''' In VB only the declaring class can raise its events, so subclasses call these helpers to
    ''' fire RetrieveDataBegin and RetrieveDataComplete.
    ''' </summary>
    Protected Sub onRetrieveDataBegin(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent RetrieveDataBegin(sender, e)
    End Sub
    Protected Sub onRetrieveDataComplete(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent RetrieveDataComplete(sender, e)
    End Sub

    Public Overridable ReadOnly Property Name() As String Implements IDataComponent.Name
        Get
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property Description() As String Implements IDataComponent.Description
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Defaults to Opportunity. ACTEntityComponent writes this value as the Type attribute and
    ''' DeserializeField passes it to ACTField.Deserialize, so it affects both the saved XML and how
    ''' fields are rebuilt.
    ''' </summary>
    Public Overridable ReadOnly Property ComponentType() As Globals.ComponentTypes Implements IACTDataComponent.ComponentType
        Get
            Return Globals.ComponentTypes.Opportunity
        End Get
    End Property

    Public Overridable ReadOnly Property PropertiesForm() As Form Implements IDataComponent.PropertiesForm
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property Fields() As ICollection Implements IDataComponent.Fields
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Falls back to Fields, so a subclass that overrides only Fields gets the same list here.
    ''' </summary>
    Public Overridable ReadOnly Property GraphShortFieldList() As ICollection Implements IDataComponent.GraphShortFieldList
        Get
            Return Fields
        End Get
    End Property

    Public Overridable ReadOnly Property DefaultFields() As ICollection Implements IDataComponent.DefaultFields
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property DefaultGraphCategoryField() As IField Implements IDataComponent.DefaultGraphCategoryField
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property DefaultGraphGroupField() As IField Implements IDataComponent.DefaultGraphGroupField
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property DefaultGraphValueField() As IField Implements IDataComponent.DefaultGraphValueField
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property IsAllowed() As Boolean Implements IDataComponent.IsAllowed
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub DoubleClickAction(ByVal Component As Object) Implements IDataComponent.DoubleClickAction

    End Sub

    Public Overridable ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction) Implements IDataComponent.RightClickActions
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns a new empty list on each call, so callers need no null check and changes to the
    ''' returned list are not kept.
    ''' </summary>
    Public Overridable ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI) Implements IDataComponent.KPIs
        Get
            Return New List(Of KPI)
        End Get
    End Property

    Public Overridable Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean Implements IPrintable.Print
        Return False
    End Function

    Public Overridable Sub Serialize(ByRef xw As System.Xml.XmlWriter) Implements IDataComponent.Serialize

    End Sub

    Public Overridable Sub Deserialize(ByVal reader As System.Xml.XmlReader) Implements IDataComponent.Deserialize

    End Sub

    Protected Overridable Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)

    End Sub

    Protected Overridable Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)

    End Sub

    Public Overridable Property Components() As System.Collections.ICollection Implements IDataComponent.Components
        Get
            Return _Components
        End Get
        Set(ByVal value As System.Collections.ICollection)
            _Components = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the component through a serialize and deserialize round trip. Only state that
    ''' Serialize writes and Deserialize reads carries over, and everything else in the clone keeps
    ''' its constructor value.
    ''' </summary>
    Public Overridable Function Clone() As IDataComponent Implements IDataComponent.Clone
        Dim xrs As New Xml.XmlReaderSettings, xws As New Xml.XmlWriterSettings, xr As Xml.XmlReader
        xws.NewLineChars = ControlChars.NewLine
        xws.Indent = True
        xws.IndentChars = ControlChars.Tab
        Dim sb As New System.Text.StringBuilder
        ' Indentation adds whitespace nodes that the reader below returns, since the default
        ' reader settings keep whitespace. The writer settings therefore affect how the reader
        ' must be positioned.
        Dim xw As Xml.XmlWriter = Xml.XmlWriter.Create(sb, xws)
        Serialize(xw)
        ' Flush pushes the buffered output into sb before its text is taken for the reader.
        xw.Flush()
        ' Activator needs a public parameterless constructor on the runtime type; a subclass
        ' without one makes Clone throw.
        Clone = CType(Activator.CreateInstance(Me.GetType), IDataComponent)
        xr = Xml.XmlReader.Create(New System.IO.StringReader(sb.ToString), xrs)
        ' Deserialize acts only when the reader is on the ACTComponent start element. These reads
        ' must therefore step over exactly the nodes the writer put before it, and changing the
        ' writer settings can change that count.
        xr.Read()
        xr.Read()
        xr.Read()
        Clone.Deserialize(xr)
    End Function
    ''' <summary>
    ''' Expects the field element two nodes ahead of the reader's position. Anything other than an
    ''' ACTFieldDescriptor there gives Nothing.
    ''' </summary>
    Public Function DeserializeField(ByVal reader As System.Xml.XmlReader) As Object Implements IDataComponent.DeserializeField
        Dim actFD As ACTField
        reader.Read()
        reader.Read()
        If reader.Name = "ACTFieldDescriptor" Then
            actFD = ACTField.Deserialize(reader, Me.ComponentType, Me)
            Return actFD
        ElseIf reader.Name = "SQLFieldDescriptor" Then
        End If
        Return Nothing
    End Function
    Public Overridable ReadOnly Property fdRecordManager() As IField Implements IACTDataComponent.fdRecordManager
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' True by default, so the user selection button shows unless a subclass overrides this.
    ''' </summary>
    Public Overridable ReadOnly Property ShowSelectUserButton() As Boolean Implements IDataComponent.ShowSelectUserButton
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property ShowSelectGroupButton() As Boolean Implements IDataComponent.ShowSelectGroupButton
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property PanelType() As String Implements IDataComponent.PanelType
        Get
            Return "ACT Panel"
        End Get
    End Property

    Public ReadOnly Property DefaultListControl() As System.Type Implements IDataComponent.DefaultListControl
        Get
            ' Not overridable, so every component built on this class shares this list control
            ' type and the ACT Panel panel type.
            Return GetType(WelvoVia.ACTPanels.ACTUltraListControl)
        End Get
    End Property

    ''' <summary>
    ''' ACTEntityComponent overrides this to True; components that don't inherit from it keep False.
    ''' </summary>
    Public Overridable ReadOnly Property UsesDateFields() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Like KPIs, returns a fresh empty list each call.
    ''' </summary>
    Public Overridable ReadOnly Property MultiNames() As System.Collections.Generic.List(Of NameDescriptionPair) Implements IDataComponent.MultiNames
        Get
            Return New List(Of NameDescriptionPair)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns Nothing and the setter discards its value, so a component without
    ''' multiple names ignores any selection.
    ''' </summary>
    Public Overridable Property SelectedMultiName() As NameDescriptionPair Implements IDataComponent.SelectedMultiName
        Get
            Return Nothing
        End Get
        Set(ByVal value As NameDescriptionPair)

        End Set
    End Property

    Public Property ParentPanel() As BasePanel Implements IDataComponent.ParentPanel
        Get
            Return _ParentPanel
        End Get
        Set(ByVal value As BasePanel)
            _ParentPanel = value
        End Set
    End Property
    Public Overridable ReadOnly Property IsDepricated() As Boolean Implements IDataComponent.IsDepricated
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property DisplayGroup() As String Implements IDataComponent.DisplayGroup
        Get
            Return "None"
        End Get
    End Property

    ''' <summary>
    ''' The records behind the selected items of a right-click action. Every selected object must
    ''' be a ListViewItem whose Tag holds the record; any other element type throws an
    ''' InvalidCastException. Untagged items are skipped.
    ''' </summary>
    Protected Overridable Function GetSelectedComponents(ByVal SelectedObjects As System.Collections.ICollection) As ArrayList
        Dim Selected As New ArrayList
        For Each Item As ListViewItem In SelectedObjects
            If Not Item.Tag Is Nothing Then Selected.Add(Item.Tag)
        Next
        Return Selected
    End Function
End Class
