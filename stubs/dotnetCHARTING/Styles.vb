' Stand-in for the dotnetCHARTING style classes and enums that the chart's designer code sets:
' plain property holders (only Background.Color, Label.Text and the enums the drawing reads matter).

Namespace dotnetCHARTING.WinForms

    Public Enum ChartType
        Combo
        Pie
        Pies
        Donut
        Donuts
        Funnel
        Funnels
    End Enum

    Public Enum SeriesType
        Bar
        Line
    End Enum

    Public Enum Orientation
        TopRight
        Bottom
    End Enum

    Public Enum Scale
        Normal
        Time
    End Enum

    Public Enum TimeInterval
        Years
        Month
    End Enum

    Public Enum ImageFormat
        Bitmap
    End Enum

    Public Enum BoxCorner
        Square
    End Enum

    Public Enum LegendBoxPosition
        TopRight
    End Enum

    Public Enum ShadingEffectMode
        Three
    End Enum

    ''' <summary>
    ''' The nested style objects here, such as Box.Background, Box.Label and Box.Line, start as
    ''' Nothing, so a chained set like Box.Background.Color needs one assigned first, whereas the
    ''' library's classes create these parts themselves.
    ''' </summary>
    Public Class Background
        Public Property Color As Color
    End Class

    Public Class Line
        Public Property Color As Color
        Public Property Length As Integer
    End Class

    Public Class Label
        Public Property Text As String
        Public Property Color As Color
        Public Property Font As Font
        Public Property Hotspot As Hotspot
        Public Property Truncation As Truncation
    End Class

    Public Class SmartLabel
        Public Property Color As Color
        Public Property Hotspot As Hotspot
        Public Property Line As Line
        Public Property Truncation As Truncation
    End Class

    Public Class Box
        Public Property Background As Background
        Public Property InteriorLine As Line
        Public Property Label As Label
        Public Property Line As Line
        Public Property Position As Object
        Public Property Shadow As Shadow
        Public Property Visible As Boolean
    End Class

    Public Class AxisTick
        Public Property GridLine As Line
        Public Property Line As Line
    End Class

    Public Class SubValue
        Public Property Line As Line
    End Class

    Public Class TimeIntervalAdvanced
        Public Property Start As Date
        Public Property TimeSpan As TimeSpan
    End Class

    Public Class Hotspot
    End Class

    Public Class Truncation
    End Class

    Public Class Shadow
    End Class

    Public Class ScaleRange
    End Class

End Namespace
