#Region " Imports "
Imports System.Xml
#End Region

''' <summary>
''' A Windows Forms display style that groups a data component's items into a chart, one series per
''' category value and one element per group value. It also saves and loads its settings as XML and
''' prints the chart. Clicking an element or series opens a pop-up list of the items behind it.
''' </summary>
Public Class GraphControl
    Inherits BaseDisplayStyle

#Region " Declarations "

    Public Enum GraphTypes
        Bar
        Pie
        Donut
        Funnel
        Line

    End Enum

    Public Enum ValueFunctions
        Count
        Sum
        Average

    End Enum

    Public Enum LegendPositions
        TopRight
        Bottom
    End Enum
#End Region

#Region " Properties "

    ''' <summary>
    ''' Two category fields count as equal when both their Table and DisplayName match. Assigning an
    ''' equal field, or Nothing over Nothing, leaves the setter without changing anything.
    ''' </summary>
    Private _CategoryField As IField
    Public Property CategoryField() As IField
        Get
            Return _CategoryField
        End Get
        Set(ByVal Value As IField)
            If (CategoryField Is Nothing And Value Is Nothing) OrElse (Not _CategoryField Is Nothing AndAlso Not Value Is Nothing AndAlso _CategoryField.Table = Value.Table AndAlso _CategoryField.DisplayName = Value.DisplayName) Then
                Exit Property
            End If
            _CategoryField = Value
            If Not ParentPanel Is Nothing AndAlso Not ParentPanel.Component Is Nothing Then
                Dim st As Diagnostics.StackTrace = New System.Diagnostics.StackTrace(True)
                If st.GetFrame(1).GetMethod.Name <> "RefreshDisplay" Then
                End If
            End If
        End Set
    End Property

    Private _GroupField As IField
    Public Property GroupField() As IField
        Get
            Return _GroupField
        End Get
        Set(ByVal Value As IField)
            ' Only the Nothing-over-Nothing case returns early here. Any other assignment,
            ' including one that matches the current field, replaces the stored field.
            If GroupField Is Nothing And Value Is Nothing Then
                Exit Property
            End If
            _GroupField = Value
            If Not ParentPanel Is Nothing AndAlso Not ParentPanel.Component Is Nothing Then
            End If
        End Set
    End Property

    Private _ValueField As IField
    Public Property ValueField() As IField
        Get
            Return _ValueField
        End Get
        Set(ByVal Value As IField)
            ' Unlike the category setter, this only skips assignment when both old and new fields
            ' are set and match on Table and DisplayName. Assigning Nothing always goes through.
            If Not _ValueField Is Nothing AndAlso Not Value Is Nothing AndAlso _ValueField.Table = Value.Table AndAlso _ValueField.DisplayName = Value.DisplayName Then
                Exit Property
            End If
            _ValueField = Value
            If Not ParentPanel Is Nothing AndAlso Not ParentPanel.Component Is Nothing Then
            End If
        End Set
    End Property

    Private _ValueFunction As ValueFunctions
    Public Property ValueFunction() As ValueFunctions
        Get
            Return _ValueFunction
        End Get
        Set(ByVal Value As ValueFunctions)
            ' The stored function changes only when the new value differs. RefreshDisplay reads it
            ' when it computes each element's YValue.
            If _ValueFunction <> Value Then
                _ValueFunction = Value
                If Not ParentPanel Is Nothing AndAlso Not ParentPanel.Component Is Nothing Then
                End If
            End If
        End Set
    End Property

    Private _GraphType As GraphTypes
    Public Property GraphType() As GraphTypes
        Get
            Return _GraphType
        End Get
        Set(ByVal Value As GraphTypes)
            ' Each graph type is mapped onto a chart type of the charting library. Bar and Line
            ' share the Combo chart type and differ only by the default series type.
            _GraphType = Value
            If GraphType = GraphTypes.Bar Then
                Chart1.Type = dotnetCHARTING.WinForms.ChartType.Combo
                Chart1.DefaultSeries.Type = dotnetCHARTING.WinForms.SeriesType.Bar
            ElseIf GraphType = GraphTypes.Pie Then
                ' The plural chart type is used when the first series already has more than one
                ' element. Otherwise the single form is used. RefreshDisplay repeats this choice
                ' after it rebuilds the series.
                If Not Chart1.SeriesCollection Is Nothing AndAlso Chart1.SeriesCollection.Count > 0 AndAlso Chart1.SeriesCollection(0).Elements.Count > 1 Then
                    Chart1.Type = dotnetCHARTING.WinForms.ChartType.Pies
                Else
                    Chart1.Type = dotnetCHARTING.WinForms.ChartType.Pie
                End If
            ElseIf GraphType = GraphTypes.Donut Then
                If Not Chart1.SeriesCollection Is Nothing AndAlso Chart1.SeriesCollection.Count > 0 AndAlso Chart1.SeriesCollection(0).Elements.Count > 1 Then
                    Chart1.Type = dotnetCHARTING.WinForms.ChartType.Donuts
                Else
                    Chart1.Type = dotnetCHARTING.WinForms.ChartType.Donut
                End If
                ' The hole size is set only on the Donut path. Switching to another type does not
                ' reset it.
                Chart1.DonutHoleSize = 50
            ElseIf GraphType = GraphTypes.Funnel Then
                If Not Chart1.SeriesCollection Is Nothing AndAlso Chart1.SeriesCollection.Count > 0 AndAlso Chart1.SeriesCollection(0).Elements.Count > 1 Then
                    Chart1.Type = dotnetCHARTING.WinForms.ChartType.Funnels
                Else
                    Chart1.Type = dotnetCHARTING.WinForms.ChartType.Funnel
                End If
            ElseIf GraphType = GraphTypes.Line Then
                Chart1.Type = dotnetCHARTING.WinForms.ChartType.Combo
                Chart1.DefaultSeries.Type = dotnetCHARTING.WinForms.SeriesType.Line
            End If
            ' Redraws at once so the new type shows without waiting for a data refresh.
            Chart1.RefreshChart()

        End Set
    End Property

    Private _UseSmartBreaks As Boolean
    Public Property UseSmartBreaks() As Boolean
        Get
            Return _UseSmartBreaks
        End Get
        Set(ByVal Value As Boolean)
            ' Both the stored flag and the chart's Y axis are updated, so the serialized value and
            ' the displayed chart stay in step.
            _UseSmartBreaks = Value
            Chart1.YAxis.SmartScaleBreak = Value
        End Set
    End Property

    Private _ShowValues As Boolean
    Public Property ShowValues() As Boolean
        Get
            Return _ShowValues
        End Get
        Set(ByVal Value As Boolean)
            _ShowValues = Value
            Chart1.DefaultSeries.DefaultElement.ShowValue = Value
        End Set
    End Property

    Private _Use3D As Boolean
    Public Property Use3D() As Boolean
        Get
            Return _Use3D
        End Get
        Set(ByVal Value As Boolean)
            _Use3D = Value
            Chart1.Use3D = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True. InnerDeserialize keeps this default unless the saved attribute is exactly
    ''' "False".
    ''' </summary>
    Private _UseShortFieldList As Boolean = True
    Public Property UseShortFieldList() As Boolean
        Get
            Return _UseShortFieldList
        End Get
        Set(ByVal Value As Boolean)
            _UseShortFieldList = Value
        End Set
    End Property

    Private _LegendPosition As LegendPositions
    Public Property LegendPosition() As LegendPositions
        Get
            Return _LegendPosition
        End Get
        Set(ByVal value As LegendPositions)
            _LegendPosition = value
            ' Only the two enum members are mapped. Any other integer cast into the enum is stored
            ' but leaves the legend orientation unchanged.
            If value = LegendPositions.Bottom Then
                Chart1.LegendBox.Orientation = dotnetCHARTING.WinForms.Orientation.Bottom
            ElseIf value = LegendPositions.TopRight Then
                Chart1.LegendBox.Orientation = dotnetCHARTING.WinForms.Orientation.TopRight
            End If

        End Set
    End Property

    Private _Target As Long
    Public Property Target() As Long
        Get
            Return _Target
        End Get
        Set(ByVal value As Long)
            ' The marker list is cleared and rebuilt on every assignment, so at most one "Target"
            ' marker exists. A value of zero or less removes it. For example, setting 500 draws a
            ' line at 500 on the Y axis, and then setting 0 removes it.
            _Target = value
            Chart1.YAxis.Markers.Clear()
            If Target > 0 Then
                Chart1.YAxis.Markers.Add(New dotnetCHARTING.WinForms.AxisMarker("Target", TargetColor, Target))
            End If
        End Set
    End Property

    Private _TargetColor As Color = Color.Red
    Public Property TargetColor() As Color
        Get
            Return _TargetColor
        End Get
        Set(ByVal value As Color)
            ' The marker is rebuilt here as well, so Target and TargetColor can be set in either
            ' order and the line ends up with both values.
            _TargetColor = value
            Chart1.YAxis.Markers.Clear()
            If Target > 0 Then
                Chart1.YAxis.Markers.Add(New dotnetCHARTING.WinForms.AxisMarker("Target", TargetColor, Target))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Exposes the underlying chart so callers can change library settings that this class has no
    ''' property for.
    ''' </summary>
    Public ReadOnly Property Chart() As dotnetCHARTING.WinForms.Chart
        Get
            Return Chart1
        End Get
    End Property

#End Region

    Public Overrides ReadOnly Property PropertiesControl() As Control
        Get
            ' A new preferences control is built on each read, bound to this style and the parent
            ' panel's component. It returns Nothing when the style is not yet placed on a panel.
            If Not ParentPanel Is Nothing Then
                Return New GraphPreferencesControl(Me, ParentPanel.Component)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property StyleType() As String
        Get
            Return "Graph"
        End Get
    End Property

    Public Overrides ReadOnly Property StyleName() As String
        Get
            Return "GraphControl"
        End Get
    End Property

#Region " Methods "

    ''' <summary>
    ''' The graph needs a data component to group, so only panels that carry one may use this style.
    ''' </summary>
    Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
        If Not Panel.Component Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Cached list-style display used for drilldown pop-ups. It is shared by every pop-up this
    ''' graph opens.
    ''' </summary>
    Private _DrilldownDisplayStyle As BaseDisplayStyle
    Private ReadOnly Property DrilldownDisplayStyle() As BaseDisplayStyle
        Get
            ' Created on first use from the component's DefaultListControl type. The component is
            ' bound only at creation, so Component must be set before the first read.
            If _DrilldownDisplayStyle Is Nothing Then
                _DrilldownDisplayStyle = DirectCast(Activator.CreateInstance(Component.DefaultListControl), BaseDisplayStyle)
                _DrilldownDisplayStyle.Component = Component
            End If
            Return _DrilldownDisplayStyle
        End Get
    End Property

    ''' <summary>
    ''' Writes one "Graph" element. Enum values are written through implicit string conversion, so
    ''' they appear as their numeric values. Booleans appear as "True" or "False", and the target
    ''' colour as its ARGB integer. InnerDeserialize parses these same forms back.
    ''' </summary>
    Protected Overrides Sub InnerSerialize(ByRef xw As XmlWriter)
        xw.WriteStartElement("Graph")

        xw.WriteAttributeString("GraphType", GraphType)
        xw.WriteAttributeString("UseSmartBreaks", UseSmartBreaks)
        xw.WriteAttributeString("ShowValues", ShowValues)
        xw.WriteAttributeString("Use3D", Use3D)
        xw.WriteAttributeString("UseShortFieldList", UseShortFieldList)
        xw.WriteAttributeString("LegendPosition", LegendPosition)
        xw.WriteAttributeString("Target", Target)
        xw.WriteAttributeString("TargetColor", TargetColor.ToArgb)

        ' Each field element is written only when that field is set. On load, a missing element
        ' leaves the matching property untouched.
        If Not CategoryField Is Nothing Then
            xw.WriteStartElement("CategoryField")
            CategoryField.Serialize(xw)
            xw.WriteEndElement()
        End If

        If Not GroupField Is Nothing Then
            xw.WriteStartElement("GroupField")
            GroupField.Serialize(xw)
            xw.WriteEndElement()
        End If

        If Not ValueField Is Nothing Then
            xw.WriteStartElement("ValueField")
            ValueField.Serialize(xw)
            xw.WriteEndElement()
        End If

        xw.WriteStartElement("ValueFunction")
        xw.WriteAttributeString("FunctionType", ValueFunction)
        xw.WriteEndElement()

        ' Reading DrilldownDisplayStyle here creates the drilldown style if it does not exist yet,
        ' so a serialized graph always contains one.
        xw.WriteStartElement("DrilldownDisplayStyle")
        DrilldownDisplayStyle.Serialize(xw)
        xw.WriteEndElement()

        ' Wraps whatever a derived class writes in InnerInnerSerialize. InnerInnerDeserialize
        ' receives the reader positioned on this element.
        xw.WriteStartElement("InnerGraph")
        InnerInnerSerialize(xw)
        xw.WriteEndElement()

        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Empty in this class. It is an extension point for derived graphs to add their own XML inside
    ''' the InnerGraph element.
    ''' </summary>
    Protected Overridable Sub InnerInnerSerialize(ByRef xw As XmlWriter)

    End Sub

    ''' <summary>
    ''' Reads the attributes of the "Graph" element first and then walks its child elements.
    ''' Property setters run as values are read, so the chart updates while loading. Any other start
    ''' element is ignored apart from the base class handling.
    ''' </summary>
    Protected Overrides Sub InnerDeserialize(ByVal reader As XmlReader)

        MyBase.InnerDeserialize(reader)

        If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "Graph" Then

            ' The attribute string is converted implicitly to the enum, so it must hold the
            ' numeric form that InnerSerialize wrote.
            GraphType = reader("GraphType")

            Dim smartBreaksStr As String
            Dim showValuesStr As String
            Dim use3DStr As String
            Dim shortFieldListStr As String
            Dim legendPos As String

            smartBreaksStr = reader("UseSmartBreaks")
            ' Only the exact text "True" turns the option on. A missing or differently cased value
            ' turns it off.
            If smartBreaksStr = "True" Then
                UseSmartBreaks = True
            Else
                UseSmartBreaks = False
            End If

            showValuesStr = reader("ShowValues")
            If showValuesStr = "True" Then
                ShowValues = True
            Else
                ShowValues = False
            End If

            use3DStr = reader("Use3D")
            If use3DStr = "True" Then
                Use3D = True
            Else
                Use3D = False
            End If

            shortFieldListStr = reader("UseShortFieldList")
            If shortFieldListStr = "False" Then
                UseShortFieldList = False
            Else
                UseShortFieldList = True
            End If

            ' A missing or non-numeric target leaves the current target and its marker as they
            ' are.
            If IsNumeric(reader("Target")) Then
                Target = CType(reader("Target"), Long)
            End If

            ' A missing or unparsable colour is ignored, so the previous colour (red by default)
            ' is kept.
            Try
                TargetColor = Color.FromArgb(CInt(reader("TargetColor")))
            Catch ex As Exception
            End Try

            legendPos = reader("LegendPosition")
            ' Empty or non-numeric text falls back to TopRight. A numeric value such as "1" is
            ' cast straight to the enum, giving Bottom.
            If legendPos = "" Then
                LegendPosition = LegendPositions.TopRight
            ElseIf Not IsNumeric(legendPos) Then
                LegendPosition = LegendPositions.TopRight
            Else
                LegendPosition = CInt(legendPos)
            End If

            ' A self-closing "Graph" element has no children, so reading stops after the
            ' attributes.
            If reader.IsEmptyElement Then
                Exit Sub
            End If

            Logging.WriteBeginDeserializationLoopToLog()

            ' Each pass reads one node. The loop ends at the closing "Graph" tag, or when the
            ' reader reports no current node, which happens once the input is used up.
            Do

                reader.Read()
                Logging.WriteReaderToLog(reader)
                If reader.NodeType = XmlNodeType.Element Then

                    Logging.WriteBeginElementToLog(reader)

                    Select Case reader.LocalName
                        Case "CategoryField"
                            ' Builds each field through the overridable DeserializeField. In this
                            ' class it returns Nothing, so only a derived class restores real
                            ' fields.
                            CategoryField = DeserializeField(reader)
                        Case "GroupField"
                            GroupField = DeserializeField(reader)
                        Case "ValueField"
                            ValueField = DeserializeField(reader)
                        Case "ValueFunction"
                            ' Implicit conversion from the attribute text, which holds the numeric
                            ' enum value.
                            ValueFunction = reader("FunctionType")
                        Case "InnerGraph"
                            InnerInnerDeserialize(reader)
                        Case "DrilldownDisplayStyle"
                            ' The two reads move off the DrilldownDisplayStyle wrapper tag so that
                            ' the drilldown style's own Deserialize starts on the content inside
                            ' it.
                            reader.Read()
                            reader.Read()
                            DrilldownDisplayStyle.Deserialize(reader)
                    End Select

                    Logging.WriteEndElementToLog(reader)

                End If

            Loop While Not ((reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "Graph") OrElse (reader.NodeType = XmlNodeType.None))

            Logging.WriteEndDeserializationLoopToLog()

        End If

    End Sub

    ''' <summary>
    ''' Hook for derived classes that know how to rebuild an IField from XML. The reader is on the
    ''' field's wrapper element when it is called.
    ''' </summary>
    Protected Overridable Function DeserializeField(ByVal reader As XmlReader) As IField
        Return Nothing
    End Function

    Protected Overridable Sub InnerInnerDeserialize(ByVal reader As XmlReader)

    End Sub

    ''' <summary>
    ''' Redraws the chart with its current series and settings without regrouping the data. Use
    ''' RefreshDisplay to rebuild from the components.
    ''' </summary>
    Public Sub RefreshChart()

        Chart1.RefreshChart()

    End Sub

    ''' <summary>
    ''' Draws the chart onto a print page and moves the shared print position down by its height. It
    ''' returns True when the chart does not fit here, so the caller can continue on another page.
    ''' Once drawing finishes, no value is set, so the function yields False.
    ''' </summary>
    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean

        Dim pageWidth As Integer = e.MarginBounds.Width
        Dim pageHeight As Integer

        Select Case pa.PrintOptions.GraphSize

            Case "Full Page"

                ' A full-page graph is printed only when this panel is the first on the page.
                ' Otherwise it asks for another page.
                If pa.PrintOptions.IsFirstPanelOnPage = False Then
                    Return True
                End If

                ' Uses whatever is left below the current print position, less 5. For example, a
                ' margin height of 1000 with a print position of 100 gives a height of 895.
                pageHeight = CInt(e.MarginBounds.Height - pa.PrintPosition - 5)

            Case "One Half Page"
                ' The font size and 5 units are taken off before dividing. For example, a margin
                ' height of 1000 with a 10-point font gives CInt(985 / 2) = 492 after rounding to
                ' even. Any GraphSize text not listed leaves the height at 0.
                pageHeight = CInt((e.MarginBounds.Height - pa.PrintOptions.PrintFont.Size - 5) / 2)

            Case "One Third Page"
                pageHeight = CInt((e.MarginBounds.Height - pa.PrintOptions.PrintFont.Size - 5) / 3)

            Case "One Fourth Page"
                pageHeight = CInt((e.MarginBounds.Height - pa.PrintOptions.PrintFont.Size - 5) / 4)

        End Select

        ' The position is compared with MarginBounds.Bottom, an absolute coordinate, not with the
        ' height. If the chart would reach or pass it, nothing is drawn and True is returned.
        If pa.PrintPosition + pageHeight >= e.MarginBounds.Bottom Then
            Return True
        End If

        ' The chart is hidden while it is resized to page dimensions and rendered to a bitmap, and
        ' it is made visible again after drawing.
        Chart1.ImageFormat = dotnetCHARTING.WinForms.ImageFormat.Bitmap
        Chart1.Visible = False
        Chart1.Width = pageWidth
        Chart1.Height = pageHeight

        Dim bmp As Bitmap = Chart1.GetChartBitmap

        e.Graphics.DrawImage(bmp, e.MarginBounds.Left, pa.PrintPosition, pageWidth, pageHeight)
        ' The bitmap is only needed for this one draw, so it is released immediately.
        bmp.Dispose()

        pa.PrintPosition += pageHeight

        Chart1.Visible = True

    End Function

    ''' <summary>
    ''' Renders the chart to a bitmap sized for a page, without the print-position and font
    ''' adjustments that Print makes. The caller receives the bitmap and is responsible for
    ''' disposing it.
    ''' </summary>
    Public Function GetChartImage(ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal PrintOptions As PrintOptions) As Bitmap

        Dim chartWidth As Integer = PageWidth
        Dim chartHeight As Integer

        Select Case PrintOptions.GraphSize

            Case "Full Page"

                chartHeight = PageHeight

            Case "One Half Page"
                ' The division gives a Double that is converted implicitly with rounding to even.
                ' For example, a height of 701 gives 350. An unlisted GraphSize leaves the height
                ' at 0.
                chartHeight = PageHeight / 2

            Case "One Third Page"
                chartHeight = PageHeight / 3

            Case "One Fourth Page"
                chartHeight = PageHeight / 4

        End Select

        Chart1.ImageFormat = dotnetCHARTING.WinForms.ImageFormat.Bitmap
        Chart1.Visible = False
        Chart1.Width = chartWidth
        Chart1.Height = chartHeight

        Dim bmp As Bitmap = Chart1.GetChartBitmap

        Chart1.Visible = True

        Return bmp

    End Function

#Region " Support Functions "

    ''' <summary>
    ''' Reads the field's value for one item through the field's default indexer. It returns "" when
    ''' the field or the value is Nothing, so callers can always split or compare the result.
    ''' </summary>
    Private Function GetValue(ByVal Item As Object, ByVal Field As IField) As String
        Dim value As String = ""
        If Not Field Is Nothing Then
            Dim oValue As Object
            oValue = Field(Item)
            If Not oValue Is Nothing Then
                value = oValue.ToString
            End If
        End If
        Return value
    End Function

#End Region

    ''' <summary>
    ''' Rebuilds the chart from scratch in four stages: group items by category and group values,
    ''' sort both levels, turn them into series and elements, then pick the chart type and axes.
    ''' Application.DoEvents runs between steps so the status text updates and the UI stays
    ''' responsive while large collections are processed.
    ''' </summary>
    Public Overrides Sub RefreshDisplay(ByVal Components As System.Collections.ICollection)

        MyBase.RefreshDisplay(Components)

        Try

            Chart1.Palette = Globals.ColorScheme

            If Not Components Is Nothing Then

                ParentPanel.StatusText = "Generating Graph"
                Application.DoEvents()

                Dim catValue As String
                Dim categoryValues As String()

                Dim grpValue As String
                Dim groupValues As String()

                Dim item As Object

                Dim catField As IField = CategoryField
                Dim valField As IField = ValueField
                Dim grpField As IField = GroupField

                Dim isCatDate As Boolean = False
                Dim isGrpDate As Boolean = False

                ' Component defaults are used only when neither field is set explicitly. Setting
                ' either one disables both defaults.
                If CategoryField Is Nothing AndAlso GroupField Is Nothing AndAlso Not Component.DefaultGraphCategoryField Is Nothing Then
                    catField = Component.DefaultGraphCategoryField
                End If

                If CategoryField Is Nothing AndAlso GroupField Is Nothing AndAlso Not Component.DefaultGraphGroupField Is Nothing Then
                    grpField = Component.DefaultGraphGroupField
                End If

                If Not catField Is Nothing AndAlso catField.IsDate Then isCatDate = True
                If Not grpField Is Nothing AndAlso grpField.IsDate Then isGrpDate = True

                Dim groups As New Dictionary(Of String, Dictionary(Of String, ArrayList))

                ParentPanel.StatusText = "Grouping Data"

                For Each item In Components

                    catValue = GetValue(item, catField)
                    grpValue = GetValue(item, grpField)
                    ' Values are split on semicolons, so an item with several values is counted
                    ' under each combination. For example, category "A;B" and group "X" puts the
                    ' item in both (A, X) and (B, X).
                    categoryValues = catValue.Split(";"c)
                    groupValues = grpValue.Split(";"c)

                    For Each catStr As String In categoryValues
                        For Each grpStr As String In groupValues

                            Dim catStr2 As String = catStr
                            Dim grpStr2 As String = grpStr
                            ' Date categories are reduced to the first day of their month, so all
                            ' dates in one month share a bucket. "None", "Blank" and unparsable
                            ' text become "", and those entries are later left out of the chart.
                            If isCatDate Then
                                If catStr <> "None" AndAlso catStr <> "Blank" Then
                                    Dim date2 As Date
                                    If Date.TryParse(catStr, date2) Then
                                        Dim dateNew As New Date(date2.Year, date2.Month, 1)
                                        ' Assigning the Date to a String uses the current
                                        ' culture's date format. CDate reads the key back later in
                                        ' the same format.
                                        catStr2 = dateNew
                                    Else
                                        catStr2 = ""
                                    End If
                                Else
                                    catStr2 = ""
                                End If
                            End If

                            If isGrpDate Then
                                If grpStr <> "None" AndAlso grpStr <> "Blank" Then
                                    Dim date2 As Date
                                    If Date.TryParse(grpStr, date2) Then
                                        Dim dateNew As New Date(date2.Year, date2.Month, 1)
                                        grpStr2 = dateNew
                                    Else
                                        grpStr2 = ""
                                    End If
                                Else
                                    grpStr2 = ""
                                End If
                            End If

                            ' The nested dictionary maps category, then group, to the list of
                            ' items in that pair. It creates each level the first time a key
                            ' appears.
                            If groups.ContainsKey(catStr2) Then
                                If groups(catStr2).ContainsKey(grpStr2) Then
                                    groups(catStr2)(grpStr2).Add(item)
                                Else
                                    Dim items As New ArrayList
                                    items.Add(item)
                                    groups(catStr2).Add(grpStr2, items)
                                End If
                            Else
                                Dim grp As New Dictionary(Of String, ArrayList)
                                Dim items As New ArrayList
                                items.Add(item)
                                grp.Add(grpStr2, items)
                                groups.Add(catStr2, grp)
                            End If

                        Next
                    Next
                    Application.DoEvents()
                Next

                ParentPanel.StatusText = "Sorting Data"

                Dim sortList As New ArrayList

                For Each category As String In groups.Keys
                    sortList.Add(category)
                    Application.DoEvents()
                Next

                ' Dictionary keys have no guaranteed order, so the categories are sorted
                ' explicitly with GraphSort using the category field's own comparison. The groups
                ' inside each category are sorted the same way with the group field.
                sortList.Sort(New GraphSort(Component, catField, SortOrder.Ascending))

                Dim finalDictionary As New Dictionary(Of String, Dictionary(Of String, ArrayList))

                For Each o As Object In sortList
                    Dim group As String = CStr(o)
                    Dim sortSubList As New ArrayList
                    If groups.ContainsKey(group) Then
                        For Each subKey As String In groups(group).Keys
                            sortSubList.Add(subKey)
                        Next
                        sortSubList.Sort(New GraphSort(Component, grpField, SortOrder.Ascending))
                        Dim subDictionary As New Dictionary(Of String, ArrayList)
                        For Each o2 As Object In sortSubList
                            Dim subKey As String = CStr(o2)
                            subDictionary.Add(subKey, groups(group)(subKey))
                        Next
                        finalDictionary.Add(group, subDictionary)
                    Else
                        ' Keys come from the groups dictionary itself, so this branch is reached
                        ' only if a key were missing. It would then add a single empty "Blank"
                        ' element.
                        Dim items As New Dictionary(Of String, ArrayList)
                        Dim emptyList As New ArrayList
                        items.Add("Blank", emptyList)
                        finalDictionary.Add(group, items)
                    End If

                    Application.DoEvents()
                Next

                ParentPanel.StatusText = "Creating Graph Elements"

                Dim seriesCount As Long = 0

                Dim seriesList As New dotnetCHARTING.WinForms.SeriesCollection

                For Each seriesKey As String In finalDictionary.Keys

                    ' The counter starts at 0 and the test is <=, so up to 101 series are built.
                    ' The next category marks the header as limited and stops the loop. The same
                    ' rule caps elements per series at 101.
                    If seriesCount <= 100 Then

                        ' Date buckets that could not be parsed (key "") are skipped and do not
                        ' count toward the limit.
                        If isCatDate = False OrElse seriesKey <> "" Then

                            Dim subset As Dictionary(Of String, ArrayList) = finalDictionary(seriesKey)

                            Dim s As New dotnetCHARTING.WinForms.Series
                            s.Name = seriesKey
                            Dim items As Long = 0
                            For Each subItem As String In subset.Keys
                                If items <= 100 Then

                                    If isGrpDate = False OrElse subItem <> "" Then

                                        Dim subValues As ArrayList = subset(subItem)
                                        Dim e As New dotnetCHARTING.WinForms.Element
                                        e.Name = subItem
                                        ' These attributes carry the keys and the grouped items,
                                        ' and Chart1_Click reads them back to build the drilldown
                                        ' list.
                                        e.CustomAttributes.Add("Series", seriesKey)
                                        e.CustomAttributes.Add("Element", subItem)
                                        e.CustomAttributes.Add("Values", subValues)
                                        If isCatDate Then
                                            e.XDateTime = CDate(seriesKey)
                                        End If
                                        ' When both fields are dates, the group date is assigned
                                        ' second, so it overrides the category date.
                                        If isGrpDate Then
                                            e.XDateTime = CDate(subItem)
                                        End If
                                        If ValueFunction = ValueFunctions.Count Then
                                            e.YValue = subValues.Count
                                        ElseIf ValueFunction = ValueFunctions.Sum OrElse ValueFunction = ValueFunctions.Average Then
                                            Dim total As Double = 0
                                            For Each val As Object In subValues
                                                Dim itemStr As String = GetValue(val, valField)
                                                ' Empty and non-numeric values are left out of the
                                                ' total.
                                                If itemStr <> "" AndAlso IsNumeric(itemStr) = True Then
                                                    total += CDbl(GetValue(val, valField))
                                                End If
                                            Next
                                            If ValueFunction = ValueFunctions.Sum Then
                                                e.YValue = total
                                            Else
                                                ' The divisor is the full item count, including
                                                ' skipped entries. For example, values "4", "x" and
                                                ' "8" give a total of 12 and an average of 12 / 3 =
                                                ' 4.
                                                e.YValue = total / subValues.Count
                                            End If
                                        End If
                                        s.Elements.Add(e)
                                        items += 1
                                        Application.DoEvents()
                                    End If
                                Else

                                    ' The InStr check appends the marker only once, however many
                                    ' refreshes or limits are hit.
                                    If InStr(ParentPanel.RightHeaderText, " (Graph is Limited)") = 0 Then
                                        ParentPanel.RightHeaderText += " (Graph is Limited)"
                                    End If

                                    Exit For
                                End If
                            Next
                            seriesList.Add(s)

                            seriesCount += 1

                        End If
                    Else

                        If InStr(ParentPanel.RightHeaderText, " (Graph is Limited)") = 0 Then
                            ParentPanel.RightHeaderText += " (Graph is Limited)"
                        End If

                        Exit For
                    End If

                    Application.DoEvents()
                Next

                ParentPanel.StatusText = "Finishing"

                ' The Pie and Donut choices switch to the plural type when any series has more
                ' than one element. Funnel looks only at the first series.
                If GraphType = GraphTypes.Pie Then
                    If seriesList.Count > 0 Then
                        Dim multi As Boolean = False
                        For Each s As dotnetCHARTING.WinForms.Series In seriesList
                            If s.Elements.Count > 1 Then
                                multi = True
                                Exit For
                            End If
                        Next
                        If multi Then
                            Chart1.Type = dotnetCHARTING.WinForms.ChartType.Pies
                        Else
                            Chart1.Type = dotnetCHARTING.WinForms.ChartType.Pie
                        End If
                    Else
                        Chart1.Type = dotnetCHARTING.WinForms.ChartType.Pie
                    End If
                End If

                If GraphType = GraphTypes.Donut Then
                    If seriesList.Count > 0 Then
                        Dim multi As Boolean = False
                        For Each s As dotnetCHARTING.WinForms.Series In seriesList
                            If s.Elements.Count > 1 Then
                                multi = True
                                Exit For
                            End If
                        Next
                        If multi Then
                            Chart1.Type = dotnetCHARTING.WinForms.ChartType.Donuts
                        Else
                            Chart1.Type = dotnetCHARTING.WinForms.ChartType.Donut
                        End If
                    Else
                        Chart1.Type = dotnetCHARTING.WinForms.ChartType.Donut
                    End If
                End If

                If GraphType = GraphTypes.Funnel Then
                    If Not seriesList Is Nothing AndAlso seriesList.Count > 0 AndAlso seriesList(0).Elements.Count > 1 Then
                        Chart1.Type = dotnetCHARTING.WinForms.ChartType.Funnels
                    Else
                        Chart1.Type = dotnetCHARTING.WinForms.ChartType.Funnel
                    End If
                End If

                If GraphType = GraphTypes.Line Then
                    Chart1.Type = dotnetCHARTING.WinForms.ChartType.Combo
                    Chart1.DefaultSeries.Type = dotnetCHARTING.WinForms.SeriesType.Line
                End If

                ' A date category switches the Y axis to a monthly time scale, and a date group
                ' does the same for the X axis. Otherwise both axes use the normal scale.
                If isCatDate Then
                    Chart1.YAxis.TimeInterval = dotnetCHARTING.WinForms.TimeInterval.Month
                    Chart1.YAxis.Scale = dotnetCHARTING.WinForms.Scale.Time
                Else
                    Chart1.YAxis.Scale = dotnetCHARTING.WinForms.Scale.Normal
                End If

                If isGrpDate Then
                    Chart1.XAxis.TimeInterval = dotnetCHARTING.WinForms.TimeInterval.Month
                    Chart1.XAxis.Scale = dotnetCHARTING.WinForms.Scale.Time
                Else
                    Chart1.XAxis.Scale = dotnetCHARTING.WinForms.Scale.Normal
                End If

                ' Legend entry template in the charting library's token syntax, showing each
                ' entry's name followed by its value.
                Chart1.LegendBox.DefaultEntry.Name = "%Name - (%Value)"
                Chart1.LegendBox.DefaultEntry.Value = ""

                ' The old series are replaced only at the end, so a failure while building leaves
                ' the previous chart on screen.
                Chart1.SeriesCollection.Clear()
                Chart1.SeriesCollection.Add(seriesList)

                ParentPanel.StatusText = ""

            End If

        Catch ex As NullReferenceException

            Logging.WriteToLog(ex.ToString, Logging.DiagnosticLevel.ErrorLog)

            Try
                ParentPanel.StatusText = "Error creating graph."
            Catch
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Shows a hand cursor over the things Chart1_Click can drill into. The types are compared
    ''' exactly, so other hit objects such as axes or the legend keep the default cursor.
    ''' </summary>
    Private Sub Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseMove

        Try

            Dim info As dotnetCHARTING.WinForms.HitTestInfo = Chart1.HitTest()
            If Not info.Object Is Nothing Then
                If info.Object.GetType Is GetType(dotnetCHARTING.WinForms.Element) OrElse info.Object.GetType Is GetType(dotnetCHARTING.WinForms.Series) Then
                    Me.Cursor = Cursors.Hand
                Else
                    Me.Cursor = Cursors.Default
                End If
            Else
                Me.Cursor = Cursors.Default
            End If

        Catch

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub Chart1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.MouseLeave

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' This event fires when an element is clicked.  We want to use it to trigger drilldown information.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Chart1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.Click
        ' Reading the hit test at click time uses the last mouse position over the chart.
        Try
            Dim hitTestInfo As dotnetCHARTING.WinForms.HitTestInfo
            'Find out what HitTestInfo is associated with the current mouse location
            hitTestInfo = Chart1.HitTest()
            'Must be an object from the chart to process.
            If Not hitTestInfo.Object Is Nothing Then
                '======================================
                'Set up the structure to drilldown to.
                '======================================

                'Create a new panel object to hold our new display.
                Dim ap As BasePanel = CType(Activator.CreateInstance(ParentPanel.GetType()), BasePanel)

                'Using the component from the current control to preserve filtering.  We need to get this each time to keep up with changes.
                ap.Component = Component.Clone
                ' These are filled from the custom attributes that RefreshDisplay attached to each
                ' element.
                Dim seriesName As String = ""
                Dim elementName As String = ""
                Dim values As New ArrayList
                Dim elem As dotnetCHARTING.WinForms.Element = Nothing

                'Cursor is over an element.
                If hitTestInfo.Object.GetType Is GetType(dotnetCHARTING.WinForms.Element) Then
                    elem = CType(hitTestInfo.Object, dotnetCHARTING.WinForms.Element)
                    values.AddRange(CType(elem.CustomAttributes("Values"), ICollection))
                    seriesName = CStr(elem.CustomAttributes("Series"))
                    elementName = CStr(elem.CustomAttributes("Element"))
                ElseIf hitTestInfo.Object.GetType Is GetType(dotnetCHARTING.WinForms.Series) Then
                    'The object is a "Series", in which case we need to collect all the elements into the values collection.
                    If Not CType(hitTestInfo.Object, dotnetCHARTING.WinForms.Series).Elements.Count < 1 Then
                        ' For a whole series, the items of every element are combined. The title
                        ' takes the last non-empty series and element names found.
                        For Each elem In CType(hitTestInfo.Object, dotnetCHARTING.WinForms.Series).Elements
                            If Not elem.CustomAttributes("Series") = "" Then seriesName = CStr(elem.CustomAttributes("Series"))
                            If Not elem.CustomAttributes("Element") = "" Then elementName = CStr(elem.CustomAttributes("Element"))
                            If Not elem.CustomAttributes("Values") Is Nothing AndAlso CType(elem.CustomAttributes("Values"), ArrayList).Count > 0 Then
                                values.AddRange(CType(elem.CustomAttributes("Values"), ICollection))
                            End If
                        Next
                    End If
                End If
                ' A click that yields no items opens nothing.
                If values.Count > 0 Then
                    ap.Component.Components = values
                    ' The shared drilldown style is round-tripped through its own XML after being
                    ' assigned to the new panel, so the panel starts with the saved settings.
                    Dim xmlStr As String = DrilldownDisplayStyle.SerializeToString
                    ap.DisplayStyle = DrilldownDisplayStyle
                    ap.DisplayStyle.DeserializeFromString(xmlStr)
                    'assigns the current panel's host to new panel one
                    ap.HostDashboard = ParentPanel.HostDashboard
                    ap.Dock = DockStyle.Fill
                    ' For example, series "East" and element "Q1" give the title "East - Q1". An
                    ' empty element name leaves just "East".
                    ap.Title = seriesName & IIf(elementName = "", "", " - " & elementName)
                    ' DrillDown_Closing finds the panel by this name, so both must stay in step.
                    ap.Name = "ap"
                    Dim frm As New Form
                    frm.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2
                    frm.Height = 400
                    frm.Controls.Add(ap)
                    frm.Text = seriesName & IIf(elementName = "", "", " - " & elementName)
                    AddHandler ap.BeginningRefresh, AddressOf DrillDown_BeginningRefresh
                    frm.Show()
                    ap.BeginRefreshData(True)
                    ap.ComponentPreferencesButtonVisible = False
                    'Must remember to no display the Select User button.
                    ap.RemoveHeaderButton("SelectUser")
                    ap.RemoveHeaderButton("SelectGroup")
                    ' Registered so the handlers and the panel are removed when the pop-up closes.
                    AddHandler frm.Closing, AddressOf DrillDown_Closing
                End If
            End If
        Catch ex As Exception
            ' Any failure while building the pop-up is logged with the chart type, so a bad click
            ' does not reach the user.
            Logging.WriteToLog("There was an error drilling down into a chart: " & CStr(Chart1.Type) & " - " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
        End Try
    End Sub
    ''' <summary>
    ''' This event cleans up the handlers and the controls collection after the drilldown form is closed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DrillDown_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The form is the sender, and the drilldown panel is found by the name "ap" that
        ' Chart1_Click gave it.
        Dim frm As Form = CType(sender, Form)
        Dim drillPanel As Control = frm.Controls.Find("ap", True)(0)
        RemoveHandler CType(drillPanel, BasePanel).BeginningRefresh, AddressOf Me.DrillDown_BeginningRefresh
        RemoveHandler frm.Closing, AddressOf Me.DrillDown_Closing
        CType(sender, Form).Controls.Clear()
        ' The cached drilldown style is shared with later pop-ups. It is detached before the panel
        ' is disposed so that disposing the panel's children does not dispose it.
        If drillPanel.Contains(_DrilldownDisplayStyle) Then _DrilldownDisplayStyle.Parent = Nothing
        drillPanel.Dispose()
    End Sub

    Private Sub DrillDown_BeginningRefresh(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

#Region " GraphSort "

    ''' <summary>
    ''' Orders the string keys used for categories and groups. The field's own comparison is tried
    ''' first, then numbers, then dates written with slashes, and finally plain culture-aware text.
    ''' </summary>
    Class GraphSort
        Implements IComparer

        ''' <summary>
        ''' Holds the SortOrder enum as an integer. Only Ascending returns the raw result; any other
        ''' value flips it.
        ''' </summary>
        Private _SortOrder As Integer
        Private _Field As IField
        Private _Component As IDataComponent

        Sub New(ByVal Component As IDataComponent, ByVal Field As IField, ByVal SortOrder As SortOrder)

            _SortOrder = SortOrder
            _Component = Component
            _Field = Field

        End Sub

        Public ReadOnly Property SortOrder() As SortOrder
            Get
                Return _SortOrder
            End Get
        End Property

        Private ReadOnly Property Component() As IDataComponent
            Get
                Return _Component
            End Get
        End Property

        Private ReadOnly Property Field() As IField
            Get
                Return _Field
            End Get
        End Property

        Public Function Compare(ByVal First As Object, ByVal Second As Object) As Integer Implements System.Collections.IComparer.Compare

            If Not Field Is Nothing Then

                ' A result of -2 means the field did not decide, so the fallbacks run. Any other
                ' result is returned as is, without applying the sort order.
                Dim test As Integer = Field.Compare(Component, First, Second)
                If test <> -2 Then
                    Return test
                End If

            End If

            Dim CompareResult As Integer

            ' Currency signs, thousands separators and percent signs are stripped before the
            ' numeric test. For example, "$1,200" and "950" compare as 1200 and 950 and give 1.
            Dim First2 As String = First.Replace("$", "")
            First2 = First2.Replace(",", "")
            First2 = First2.Replace("%", "")

            Dim Second2 As String = Second.Replace("$", "")
            Second2 = Second2.Replace(",", "")
            Second2 = Second2.Replace("%", "")

            If IsNumeric(First2) And IsNumeric(Second2) Then
                CompareResult = CompareNum(Double.Parse(First2), Double.Parse(Second2))
                If SortOrder = Global.System.Windows.Forms.SortOrder.Ascending Then
                    Return CompareResult
                Else
                    Return Flip(CompareResult)
                End If
            Else

                Try

                    Dim date1 As Date
                    Dim date2 As Date
                    If Not (Date.TryParse(First, date1) AndAlso Date.TryParse(Second, date2)) Then
                        Exit Try
                    End If
                    ' Both values must parse as dates and both must contain a slash. Other text
                    ' falls through to the string comparison.
                    If First.IndexOf("/") = -1 OrElse Second.IndexOf("/") = -1 Then
                        Exit Try
                    End If

                    CompareResult = Date.Compare(Date.Parse(First), Date.Parse(Second))

                    If SortOrder = Global.System.Windows.Forms.SortOrder.Ascending Then
                        Return CompareResult
                    Else
                        Return Flip(CompareResult)
                    End If

                Catch

                End Try

                CompareResult = String.Compare(First, Second)

                If SortOrder = Global.System.Windows.Forms.SortOrder.Ascending Then
                    Return CompareResult
                Else
                    Return Flip(CompareResult)
                End If

            End If

        End Function

        ''' <summary>
        ''' Maps the two doubles onto -1, 0 or 1.
        ''' </summary>
        Private Function CompareNum(ByVal x As Double, ByVal y As Double) As Integer
            If x < y Then Return -1
            If x = y Then Return 0
            If x > y Then Return 1
        End Function

        ''' <summary>
        ''' Swaps 1 and -1 for a descending sort. Zero and any other value pass through unchanged.
        ''' </summary>
        Private Function Flip(ByVal Num As Integer) As Integer

            If Num = 1 Then
                Num = -1
            ElseIf Num = -1 Then
                Num = 1
            End If

            Return Num

        End Function

    End Class

#End Region

End Class
