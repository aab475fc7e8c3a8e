' Stand-in for the dotnetCHARTING data classes: series, their elements, axes with their markers,
' the legend box and the hit-test answer. The Chart control draws from these.

Namespace dotnetCHARTING.WinForms

    Public Class Element
        Public Property Name As String
        Public Property YValue As Double
        Public Property XDateTime As Date
        ''' <summary>
        ''' The Chart stub ignores this flag on individual elements and reads only the one on
        ''' DefaultSeries.DefaultElement.
        ''' </summary>
        Public Property ShowValue As Boolean
        Public Property CustomAttributes As New Hashtable
        Public Property DefaultSubValue As SubValue
        Public Property Hotspot As Hotspot
        Public Property LegendEntry As LegendEntry
        Public Property SmartLabel As SmartLabel
        Public Property XAxisTick As AxisTick
        Public Property YAxisTick As AxisTick
    End Class

    Public Class Series
        Public Property Name As String
        ''' <summary>
        ''' The Chart stub never reads this, while dotnetCHARTING draws each series by its own Type.
        ''' </summary>
        Public Property Type As SeriesType
        Public Property Elements As New List(Of Element)
        Public Property DefaultElement As New Element
    End Class

    Public Class SeriesCollection
        Inherits List(Of Series)

        Public Overloads Sub Add(ByVal Series As SeriesCollection)
            AddRange(Series)
        End Sub
    End Class

    Public Class HitTestInfo
        Public ReadOnly Property [Object] As Object

        Public Sub New(ByVal Found As Object)
            [Object] = Found
        End Sub
    End Class

    ''' <summary>A line across the chart at a value of the axis, such as a target.</summary>
    Public Class AxisMarker
        Public Property Name As String
        Public Property Color As Color
        Public Property Value As Double

        Public Sub New(ByVal Name As String, ByVal Color As Color, ByVal Value As Double)
            Me.Name = Name
            Me.Color = Color
            Me.Value = Value
        End Sub
    End Class

    Public Class Axis
        Public Property Markers As New List(Of AxisMarker)
        Public Property Scale As Scale
        Public Property TimeInterval As TimeInterval
        Public Property SmartScaleBreak As Boolean
        Public Property DefaultTick As AxisTick
        Public Property ZeroTick As AxisTick
        Public Property LabelMarker As Object
        Public Property MinorTimeIntervalAdvanced As TimeIntervalAdvanced
        Public Property TimeIntervalAdvanced As TimeIntervalAdvanced
        Public Property ScaleRange As ScaleRange
        Public Property TickLabelSeparatorLine As Line
    End Class

    Public Class LegendBox
        Public Property Orientation As Orientation = Orientation.TopRight
        Public Property Visible As Boolean = True
        Public Property DefaultEntry As New LegendEntry
        Public Property HeaderEntry As LegendEntry
        Public Property Background As Background
        Public Property CornerBottomRight As BoxCorner
        Public Property InteriorLine As Line
        Public Property LabelStyle As Label
        Public Property Line As Line
        Public Property Padding As Integer
        Public Property Position As LegendBoxPosition
        Public Property Shadow As Shadow
    End Class

    ''' <summary>Name and Value are templates; %Name and %Value stand for the entry's own.</summary>
    Public Class LegendEntry
        Public Property Name As String
        Public Property Value As String
        Public Property Visible As Boolean = True
        Public Property SortOrder As Integer
        Public Property Background As Background
        Public Property DividerLine As Line
        Public Property Hotspot As Hotspot
        Public Property LabelStyle As Label
    End Class

    Public Class ChartArea
        Public Property XAxis As New Axis
        Public Property YAxis As New Axis
        Public Property LegendBox As New LegendBox
        Public Property Background As Background
        Public Property DefaultElement As Element
        Public Property InteriorLine As Line
        Public Property Label As Label
        Public Property Line As Line
        Public Property Shadow As Shadow
        Public Property StartDateOfYear As Date
        Public Property TitleBox As Box
    End Class

End Namespace
