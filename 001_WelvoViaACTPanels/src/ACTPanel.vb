Imports System.Xml

''' <summary>
''' The panel of the ACT! components (their PanelType "ACT Panel"): it reads the component's records
''' on the refresh thread and shows them in the display style, writes both with their class so that
''' a saved dashboard comes back with the same component and style, and offers header tools for the
''' component's filters: quick date ranges, users and group.
''' </summary>
Public Class ACTPanel
    Inherits BasePanel

    Private Data As ICollection
    ' The header's own text, to which the styles add the row count and their notes on each load.
    Private ReadOnly HeaderText As String = lblRightHeaderText.Text

    Public Shared Shadows ReadOnly Property PanelName() As String
        Get
            Return "ACT Panel"
        End Get
    End Property

    Public Overrides Property Component() As IDataComponent
        Get
            Return MyBase.Component
        End Get
        Set(ByVal Value As IDataComponent)
            MyBase.Component = Value
            SetHeaderButtons()
        End Set
    End Property

    Protected Overrides Sub RefreshData()
        If Component Is Nothing Then Exit Sub
        Dim NewData As ICollection = Component.Components
        ' New records are loaded afresh, so the header starts again from its own text.
        If Not NewData Is Data Then RightHeaderText = HeaderText
        Data = NewData
    End Sub

    Protected Overrides Sub RefreshDisplay()
        If Not DisplayStyle Is Nothing Then DisplayStyle.RefreshDisplay(Data)
    End Sub

#Region " Saved dashboards "

    ''' <summary>
    ''' Several classes share one ComponentTypes number, so the class is written beside the
    ''' component's own element.
    ''' </summary>
    Protected Overrides Sub SerializeComponent(ByVal xw As XmlWriter)
        xw.WriteAttributeString("Class", Component.GetType.FullName)
        Component.Serialize(xw)
    End Sub

    Protected Overrides Sub DeserializeComponent(ByVal reader As XmlReader)
        Dim Comp As IDataComponent = CType(NewPart(reader), IDataComponent)
        Comp.Deserialize(reader)
        Component = Comp
    End Sub

    Protected Overrides Sub SerializeDisplayStyle(ByVal xw As XmlWriter)
        xw.WriteAttributeString("Class", DisplayStyle.GetType.FullName)
        DisplayStyle.Serialize(xw)
    End Sub

    ''' <summary>
    ''' The component is read first (it is written first), so the style's fields resolve against
    ''' it.
    ''' </summary>
    Protected Overrides Sub DeserializeDisplayStyle(ByVal reader As XmlReader)
        Dim Style As BaseDisplayStyle = CType(NewPart(reader), BaseDisplayStyle)
        Style.Component = Component
        Style.Deserialize(reader)
        DisplayStyle = Style
    End Sub

    ''' <summary>
    ''' Creates the class named on the Component or DisplayStyle element and moves the reader to
    ''' that element's first child, where the part's own Deserialize starts.
    ''' </summary>
    Private Function NewPart(ByVal reader As XmlReader) As Object
        Dim Part As Object = Activator.CreateInstance(GetType(ACTPanel).Assembly.GetType(reader("Class"), True))
        If Not reader.IsEmptyElement Then
            Do
                reader.Read()
            Loop Until reader.NodeType = XmlNodeType.Element OrElse reader.NodeType = XmlNodeType.EndElement
        End If
        Return Part
    End Function

#End Region

#Region " Header tools "

    Private Sub SetHeaderButtons()
        RemoveHeaderButton("QuickDate")
        RemoveHeaderButton("SelectUser")
        RemoveHeaderButton("SelectGroup")
        Dim Comp As ACTEntityComponent = TryCast(Component, ACTEntityComponent)
        If Comp Is Nothing Then Exit Sub
        If Comp.UsesDateFields Then AddButtonToHeader("QuickDate", "Choose the date range", My.Resources.QuickDate, AddressOf QuickDate_Click)
        If Comp.ShowSelectUserButton Then AddButtonToHeader("SelectUser", "Choose whose records are shown", My.Resources.SelectUser, AddressOf SelectUser_Click)
        If Comp.ShowSelectGroupButton Then AddButtonToHeader("SelectGroup", "Choose the group whose records are shown", My.Resources.SelectGroup, AddressOf SelectGroup_Click)
    End Sub

    ''' <summary>
    ''' The popup writes the dates into the component and refreshes the panel when it closes.
    ''' </summary>
    Private Sub QuickDate_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Comp As ACTEntityComponent = CType(Component, ACTEntityComponent)
        Dim frm As New QuickDate(Me, Comp.DateFrom(False), Comp.DateTo(False))
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = Cursor.Position
        frm.Show(ParentForm)
    End Sub

    Private Sub SelectUser_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Comp As ACTEntityComponent = CType(Component, ACTEntityComponent)
        Dim frm As New UserPreferences(DisplayStyle, Comp.UserNames)
        If frm.ShowDialog(ParentForm) = DialogResult.OK Then
            Comp.UserNames = frm.Users
            BeginRefreshData(True)
        End If
    End Sub

    Private Sub SelectGroup_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Comp As ACTEntityComponent = CType(Component, ACTEntityComponent)
        Dim frm As New SelectGroup(Comp.GroupID)
        If frm.ShowDialog(ParentForm) = DialogResult.OK Then
            Comp.GroupID = frm.GroupID
            BeginRefreshData(True)
        End If
    End Sub

#End Region

End Class
