' Stand-in for the dotnetCHARTING WinForms chart control: a Control that draws the series of its
' SeriesCollection with GDI+ (bars, lines, pies, donuts, funnels, legend, values, axis markers) and
' tells which element or series lies under the mouse.
Imports System.Drawing.Drawing2D

Namespace dotnetCHARTING.WinForms

    Public Class Chart
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        ' Used until the caller sets its own palette; 48 colours, neighbours well apart.
        Private Const DefaultPaletteNames As String = "SteelBlue,IndianRed,OliveDrab,Goldenrod,MediumPurple,LightSeaGreen,Chocolate,RoyalBlue," &
            "Crimson,DarkKhaki,Orchid,CadetBlue,SandyBrown,SlateGray,YellowGreen,Tomato,DarkCyan,Plum,Peru,CornflowerBlue," &
            "MediumSeaGreen,PaleVioletRed,DarkGoldenrod,LightSteelBlue,Sienna,DarkOrchid,Teal,Salmon,DarkOliveGreen,SkyBlue," &
            "Firebrick,Khaki,MediumSlateBlue,DarkSeaGreen,Coral,RosyBrown,DodgerBlue,Olive,HotPink,DarkSlateBlue,Tan,Turquoise," &
            "Maroon,LightCoral,ForestGreen,Thistle,DarkOrange,Navy"

        Public Property Application As String
        Public Property ApplicationDNC As String
        Public Property Background As New Background
        Public Property ChartArea As New ChartArea
        Public Property VolumeArea As ChartArea
        Public Property DataGrid As Object
        Public Property DefaultAxis As Axis
        Public Property DefaultCultureName As String
        Public Property DefaultElement As Element
        Public Property DefaultShadow As Shadow
        Public Property DefaultSeries As New Series
        Public Property SeriesCollection As New SeriesCollection
        Public Property NoDataLabel As New Label With {.Text = "No Data"}
        Public Property Palette As Color() = Array.ConvertAll(DefaultPaletteNames.Split(","c), Function(n) Color.FromName(n))
        Public Property Type As ChartType
        Public Property ImageFormat As ImageFormat
        ''' <summary>
        ''' Use3D is stored but never read by the drawing here, so the chart is always flat, while
        ''' dotnetCHARTING renders a 3D chart when it is set.
        ''' </summary>
        Public Property Use3D As Boolean
        Public Property DonutHoleSize As Integer = 50
        Public Property FunnelNozzleWidthPercentage As Integer = 35
        Public Property ShadingEffectMode As ShadingEffectMode
        Public Property SmartLabelLine As Line
        Public Property SmartPaletteAutoSync As Boolean
        Public Property StartDateOfYear As Date
        Public Property TempDirectory As String
        Public Property ToolTipTemplate As String

        ' What was drawn where at the last paint, topmost last.
        Private Hits As New List(Of KeyValuePair(Of GraphicsPath, Object))

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property XAxis As Axis
            Get
                Return ChartArea.XAxis
            End Get
        End Property

        Public ReadOnly Property YAxis As Axis
            Get
                Return ChartArea.YAxis
            End Get
        End Property

        Public ReadOnly Property LegendBox As LegendBox
            Get
                Return ChartArea.LegendBox
            End Get
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Public Sub RefreshChart()
            Invalidate()
        End Sub

        Public Function GetChartBitmap() As Bitmap
            Dim bmp As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                Render(g, New Rectangle(0, 0, bmp.Width, bmp.Height), New List(Of KeyValuePair(Of GraphicsPath, Object)))
            End Using
            Return bmp
        End Function

        ''' <summary>The element or series drawn under the mouse pointer, as last painted.</summary>
        Public Function HitTest() As HitTestInfo
            Dim p As Point = PointToClient(Control.MousePosition)
            For i As Integer = Hits.Count - 1 To 0 Step -1
                If Hits(i).Key.IsVisible(p) Then Return New HitTestInfo(Hits(i).Value)
            Next
            Return New HitTestInfo(Nothing)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim drawn As New List(Of KeyValuePair(Of GraphicsPath, Object))
            Render(e.Graphics, ClientRectangle, drawn)
            Hits = drawn
            MyBase.OnPaint(e)
        End Sub

#Region " Drawing "

        Private Function PaletteColor(ByVal index As Integer) As Color
            If Palette Is Nothing OrElse Palette.Length = 0 Then Return Color.SteelBlue
            Return Palette(index Mod Palette.Length)
        End Function

        Private Shared Function ColorOr(ByVal b As Background, ByVal fallback As Color) As Color
            If b Is Nothing OrElse b.Color.IsEmpty Then Return fallback
            Return b.Color
        End Function

        Private Shared Function FormatValue(ByVal v As Double) As String
            Return v.ToString("#,##0.##")
        End Function

        ''' <summary>
        ''' Value labels depend only on DefaultSeries.DefaultElement.ShowValue, and an element's own
        ''' ShowValue is ignored in this stub, while in dotnetCHARTING setting ShowValue on a single
        ''' element labels that element.
        ''' </summary>
        Private Function ShowValues() As Boolean
            Return DefaultSeries.DefaultElement IsNot Nothing AndAlso DefaultSeries.DefaultElement.ShowValue
        End Function

        Private Function IsPieKind() As Boolean
            Return Type <> ChartType.Combo
        End Function

        Private Function IsMulti() As Boolean
            Return Type = ChartType.Pies OrElse Type = ChartType.Donuts OrElse Type = ChartType.Funnels
        End Function

        Private Sub Render(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal drawn As List(Of KeyValuePair(Of GraphicsPath, Object)))
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Clear(ColorOr(Background, Color.White))
            If bounds.Width < 20 OrElse bounds.Height < 20 Then Exit Sub

            Dim seriesList As New List(Of Series)
            For Each s As Series In SeriesCollection
                If s.Elements.Count > 0 Then seriesList.Add(s)
            Next
            If seriesList.Count = 0 Then
                Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(If(NoDataLabel.Text, ""), Font, Brushes.Gray, bounds, sf)
                Exit Sub
            End If

            ' Element names in order of first appearance: the categories of a bar or line chart and
            ' the colours of the slices of several pies.
            Dim categories As New List(Of String)
            For Each s As Series In seriesList
                For Each el As Element In s.Elements
                    If Not categories.Contains(el.Name & "") Then categories.Add(el.Name & "")
                Next
            Next

            ' Legend entries: text, colour, and the object a click on them stands for.
            Dim legend As New List(Of Tuple(Of String, Color, Object))
            Dim template As String = Nothing
            If LegendBox IsNot Nothing AndAlso LegendBox.DefaultEntry IsNot Nothing Then template = LegendBox.DefaultEntry.Name
            If String.IsNullOrEmpty(template) Then template = "%Name"
            If Not IsPieKind() Then
                For i As Integer = 0 To seriesList.Count - 1
                    Dim total As Double = 0
                    For Each el As Element In seriesList(i).Elements
                        total += el.YValue
                    Next
                    legend.Add(Tuple.Create(template.Replace("%Name", seriesList(i).Name & "").Replace("%Value", FormatValue(total)), PaletteColor(i), CObj(seriesList(i))))
                Next
            ElseIf IsMulti() Then
                For i As Integer = 0 To categories.Count - 1
                    Dim total As Double = 0
                    For Each s As Series In seriesList
                        For Each el As Element In s.Elements
                            If el.Name & "" = categories(i) Then total += el.YValue
                        Next
                    Next
                    legend.Add(Tuple.Create(template.Replace("%Name", categories(i)).Replace("%Value", FormatValue(total)), PaletteColor(i), CObj(Nothing)))
                Next
            Else
                Dim i As Integer = 0
                For Each s As Series In seriesList
                    For Each el As Element In s.Elements
                        legend.Add(Tuple.Create(template.Replace("%Name", SliceName(s, el)).Replace("%Value", FormatValue(el.YValue)), PaletteColor(i), CObj(el)))
                        i += 1
                    Next
                Next
            End If

            Dim area As Rectangle = DrawLegend(g, bounds, legend, drawn)
            area.Inflate(-8, -8)
            If area.Width < 20 OrElse area.Height < 20 Then Exit Sub

            If Not IsPieKind() Then
                DrawCombo(g, area, seriesList, categories, drawn)
            Else
                ' One pie (or funnel) of all elements, or one per series laid out in a grid.
                Dim groups As New List(Of Series)
                If IsMulti() Then
                    groups.AddRange(seriesList)
                Else
                    Dim all As New Series
                    For Each s As Series In seriesList
                        all.Elements.AddRange(s.Elements)
                    Next
                    groups.Add(all)
                End If
                Dim cols As Integer = CInt(Math.Ceiling(Math.Sqrt(groups.Count)))
                Dim rows As Integer = CInt(Math.Ceiling(groups.Count / cols))
                Dim cellW As Integer = area.Width \ cols, cellH As Integer = area.Height \ rows
                For gi As Integer = 0 To groups.Count - 1
                    Dim cell As New Rectangle(area.Left + (gi Mod cols) * cellW, area.Top + (gi \ cols) * cellH, cellW, cellH)
                    If IsMulti() Then
                        Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
                        g.DrawString(groups(gi).Name & "", Font, Brushes.Black, New RectangleF(cell.Left, cell.Top, cell.Width, Font.Height), sf)
                        cell = New Rectangle(cell.Left, cell.Top + Font.Height + 2, cell.Width, cell.Height - Font.Height - 2)
                    End If
                    cell.Inflate(-4, -4)
                    If cell.Width < 10 OrElse cell.Height < 10 Then Continue For
                    Dim colours As New List(Of Color)
                    For Each el As Element In groups(gi).Elements
                        colours.Add(PaletteColor(If(IsMulti(), categories.IndexOf(el.Name & ""), colours.Count)))
                    Next
                    If Type = ChartType.Funnel OrElse Type = ChartType.Funnels Then
                        DrawFunnel(g, cell, groups(gi).Elements, colours, drawn)
                    Else
                        DrawPie(g, cell, groups(gi).Elements, colours, drawn)
                    End If
                Next
            End If
        End Sub

        Private Shared Function SliceName(ByVal s As Series, ByVal el As Element) As String
            If String.IsNullOrEmpty(el.Name) Then Return s.Name & ""
            If String.IsNullOrEmpty(s.Name) Then Return el.Name
            Return s.Name & " - " & el.Name
        End Function

        ''' <summary>Draws the legend box and returns the room left for the chart.</summary>
        Private Function DrawLegend(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal legend As List(Of Tuple(Of String, Color, Object)), ByVal drawn As List(Of KeyValuePair(Of GraphicsPath, Object))) As Rectangle
            If LegendBox Is Nothing OrElse Not LegendBox.Visible OrElse legend.Count = 0 Then Return bounds
            Dim lineH As Integer = Font.Height + 2
            Dim widths As New List(Of Integer)
            For Each entry In legend
                widths.Add(CInt(g.MeasureString(entry.Item1, Font).Width) + lineH + 6)
            Next
            Dim places As New List(Of Rectangle)
            Dim box As Rectangle
            If LegendBox.Orientation = Orientation.Bottom Then
                ' Entries flow left to right in rows under the chart.
                Dim x As Integer = 0, y As Integer = 0
                For Each w As Integer In widths
                    w = Math.Min(w, bounds.Width - 8)
                    If x > 0 AndAlso x + w > bounds.Width - 8 Then x = 0 : y += lineH
                    places.Add(New Rectangle(x, y, w, lineH))
                    x += w
                Next
                Dim boxH As Integer = Math.Min(y + lineH + 8, bounds.Height \ 2)
                box = New Rectangle(bounds.Left, bounds.Bottom - boxH, bounds.Width, boxH)
            Else
                ' One column at the top right, at most a third of the width.
                Dim boxW As Integer = Math.Min(widths.Max() + 8, bounds.Width \ 3)
                For i As Integer = 0 To legend.Count - 1
                    places.Add(New Rectangle(0, i * lineH, boxW - 8, lineH))
                Next
                box = New Rectangle(bounds.Right - boxW, bounds.Top, boxW, Math.Min(legend.Count * lineH + 8, bounds.Height))
            End If
            box.Inflate(-2, -2)
            Using b As New SolidBrush(ColorOr(LegendBox.Background, Color.White))
                g.FillRectangle(b, box)
            End Using
            g.DrawRectangle(Pens.Gray, box)
            Dim sf As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            Dim clip As Region = g.Clip
            g.SetClip(box)
            For i As Integer = 0 To legend.Count - 1
                Dim r As Rectangle = places(i)
                r.Offset(box.Left + 4, box.Top + 4)
                Using b As New SolidBrush(legend(i).Item2)
                    g.FillRectangle(b, r.Left, r.Top + 2, lineH - 5, lineH - 5)
                End Using
                g.DrawString(legend(i).Item1, Font, Brushes.Black, New RectangleF(r.Left + lineH, r.Top, r.Width - lineH, r.Height), sf)
                If legend(i).Item3 IsNot Nothing Then
                    Dim path As New GraphicsPath
                    path.AddRectangle(Rectangle.Intersect(r, box))
                    drawn.Add(New KeyValuePair(Of GraphicsPath, Object)(path, legend(i).Item3))
                End If
            Next
            g.Clip = clip
            If LegendBox.Orientation = Orientation.Bottom Then
                Return New Rectangle(bounds.Left, bounds.Top, bounds.Width, bounds.Height - box.Height - 4)
            End If
            Return New Rectangle(bounds.Left, bounds.Top, bounds.Width - box.Width - 4, bounds.Height)
        End Function

        ''' <summary>Bars or lines over the categories, with the value axis and its markers.</summary>
        Private Sub DrawCombo(ByVal g As Graphics, ByVal area As Rectangle, ByVal seriesList As List(Of Series), ByVal categories As List(Of String), ByVal drawn As List(Of KeyValuePair(Of GraphicsPath, Object)))
            Dim lo As Double = 0, hi As Double = 0
            For Each s As Series In seriesList
                For Each el As Element In s.Elements
                    lo = Math.Min(lo, el.YValue) : hi = Math.Max(hi, el.YValue)
                Next
            Next
            ' Only YAxis markers are read. Markers added to XAxis are neither drawn nor counted in
            ' this stub, while dotnetCHARTING draws them across the x axis as well.
            For Each m As AxisMarker In YAxis.Markers
                hi = Math.Max(hi, m.Value)
            Next
            If hi = lo Then hi = lo + 1
            ' A round step giving about five grid lines.
            Dim rough As Double = (hi - lo) / 5
            Dim mag As Double = Math.Pow(10, Math.Floor(Math.Log10(rough)))
            Dim [step] As Double = mag * 10
            For Each f As Double In New Double() {1, 2, 2.5, 5, 10}
                If f * mag >= rough Then [step] = f * mag : Exit For
            Next
            hi = Math.Ceiling(hi / [step]) * [step]
            lo = Math.Floor(lo / [step]) * [step]

            Dim labelW As Integer = CInt(Math.Max(g.MeasureString(FormatValue(hi), Font).Width, g.MeasureString(FormatValue(lo), Font).Width)) + 4
            ' Room above the top grid line for its label and for the values over the highest bars.
            Dim headroom As Integer = Font.Height + 2
            Dim plot As New Rectangle(area.Left + labelW, area.Top + headroom, area.Width - labelW, area.Height - Font.Height - 6 - headroom)
            If plot.Width < 10 OrElse plot.Height < 10 Then Exit Sub
            Dim Y = Function(v As Double) CSng(plot.Bottom - (v - lo) / (hi - lo) * plot.Height)

            Using b As New SolidBrush(ColorOr(ChartArea.Background, Color.White))
                g.FillRectangle(b, plot)
            End Using
            Dim right As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
            Dim v2 As Double = lo
            While v2 <= hi + [step] / 2
                g.DrawLine(Pens.LightGray, plot.Left, Y(v2), plot.Right, Y(v2))
                g.DrawString(FormatValue(v2), Font, Brushes.Black, New RectangleF(area.Left, Y(v2) - Font.Height, labelW - 3, Font.Height * 2), right)
                v2 += [step]
            End While
            g.DrawRectangle(Pens.Gray, plot)

            Dim catW As Single = CSng(plot.Width / categories.Count)
            Dim centre As New StringFormat With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            For ci As Integer = 0 To categories.Count - 1
                g.DrawString(categories(ci), Font, Brushes.Black, New RectangleF(plot.Left + ci * catW, plot.Bottom + 3, catW, Font.Height + 2), centre)
            Next

            Dim showValue As Boolean = ShowValues()
            Dim barW As Single = catW * 0.8F / seriesList.Count
            For si As Integer = 0 To seriesList.Count - 1
                Dim colour As Color = PaletteColor(si)
                Dim points As New List(Of PointF)
                For Each el As Element In seriesList(si).Elements
                    Dim ci As Integer = categories.IndexOf(el.Name & "")
                    Dim path As New GraphicsPath
                    Dim top As PointF
                    ' Every series is drawn as a line or as bars according to DefaultSeries.Type
                    ' alone, and each series' own Type is ignored here, while in dotnetCHARTING a
                    ' series' own Type chooses how that series is drawn, so one combo chart can
                    ' mix bars and lines.
                    If DefaultSeries.Type = SeriesType.Line Then
                        top = New PointF(plot.Left + (ci + 0.5F) * catW, Y(el.YValue))
                        points.Add(top)
                        path.AddEllipse(top.X - 5, top.Y - 5, 10, 10)
                    Else
                        Dim x As Single = plot.Left + ci * catW + catW * 0.1F + si * barW
                        Dim y1 As Single = Y(Math.Max(el.YValue, 0)), y2 As Single = Y(Math.Min(el.YValue, 0))
                        Dim bar As New RectangleF(x, y1, Math.Max(barW - 1, 1), Math.Max(y2 - y1, 1))
                        Using b As New SolidBrush(colour)
                            g.FillRectangle(b, bar)
                        End Using
                        g.DrawRectangle(Pens.DimGray, bar.X, bar.Y, bar.Width, bar.Height)
                        top = New PointF(x + barW / 2, y1)
                        path.AddRectangle(bar)
                    End If
                    drawn.Add(New KeyValuePair(Of GraphicsPath, Object)(path, el))
                    If showValue Then
                        Dim text As String = FormatValue(el.YValue)
                        Dim size As SizeF = g.MeasureString(text, Font)
                        g.DrawString(text, Font, Brushes.Black, top.X - size.Width / 2, top.Y - size.Height - 1)
                    End If
                Next
                If points.Count > 0 Then
                    Using p As New Pen(colour, 2)
                        If points.Count > 1 Then g.DrawLines(p, points.ToArray())
                    End Using
                    Using b As New SolidBrush(colour)
                        For Each pt As PointF In points
                            g.FillEllipse(b, pt.X - 3, pt.Y - 3, 6, 6)
                        Next
                    End Using
                End If
            Next

            For Each m As AxisMarker In YAxis.Markers
                Using p As New Pen(m.Color, 2)
                    g.DrawLine(p, plot.Left, Y(m.Value), plot.Right, Y(m.Value))
                End Using
                Using b As New SolidBrush(m.Color)
                    Dim size As SizeF = g.MeasureString(m.Name & "", Font)
                    g.DrawString(m.Name & "", Font, b, plot.Right - size.Width - 2, Y(m.Value) - size.Height)
                End Using
            Next
        End Sub

        Private Sub DrawPie(ByVal g As Graphics, ByVal cell As Rectangle, ByVal elements As List(Of Element), ByVal colours As List(Of Color), ByVal drawn As List(Of KeyValuePair(Of GraphicsPath, Object)))
            Dim d As Integer = Math.Min(cell.Width, cell.Height)
            Dim outer As New Rectangle(cell.Left + (cell.Width - d) \ 2, cell.Top + (cell.Height - d) \ 2, d, d)
            Dim donut As Boolean = (Type = ChartType.Donut OrElse Type = ChartType.Donuts)
            Dim holeD As Integer = If(donut, d * Math.Max(0, Math.Min(DonutHoleSize, 95)) \ 100, 0)
            Dim inner As New Rectangle(outer.Left + (d - holeD) \ 2, outer.Top + (d - holeD) \ 2, Math.Max(holeD, 1), Math.Max(holeD, 1))
            Dim total As Double = 0
            For Each el As Element In elements
                If el.YValue > 0 Then total += el.YValue
            Next
            If total <= 0 Then
                g.DrawEllipse(Pens.Gray, outer)
                Exit Sub
            End If
            Dim start As Single = -90
            For i As Integer = 0 To elements.Count - 1
                Dim el As Element = elements(i)
                If el.YValue <= 0 Then Continue For
                Dim sweep As Single = CSng(el.YValue / total * 360)
                Dim path As New GraphicsPath
                If donut Then
                    path.AddArc(outer, start, sweep)
                    path.AddArc(inner, start + sweep, -sweep)
                    path.CloseFigure()
                Else
                    path.AddPie(outer, start, sweep)
                End If
                Dim mid As Double = (start + sweep / 2) * Math.PI / 180
                Dim r As Double = (d / 2 + holeD / 2) / 2 + If(donut, 0, d / 8)
                DrawSlice(g, path, colours(i), el, drawn, New PointF(CSng(outer.Left + d / 2 + r * Math.Cos(mid)), CSng(outer.Top + d / 2 + r * Math.Sin(mid))))
                start += sweep
            Next
        End Sub

        ''' <summary>Fills a slice or band, keeps it for hit tests and writes its value at LabelAt.</summary>
        Private Sub DrawSlice(ByVal g As Graphics, ByVal path As GraphicsPath, ByVal colour As Color, ByVal el As Element, ByVal drawn As List(Of KeyValuePair(Of GraphicsPath, Object)), ByVal LabelAt As PointF)
            Using b As New SolidBrush(colour)
                g.FillPath(b, path)
            End Using
            g.DrawPath(Pens.White, path)
            drawn.Add(New KeyValuePair(Of GraphicsPath, Object)(path, el))
            If ShowValues() Then
                g.DrawString(FormatValue(el.YValue), Font, Brushes.Black, LabelAt, New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
            End If
        End Sub

        ''' <summary>Bands stacked top to bottom, their heights by value, narrowing to the nozzle.</summary>
        Private Sub DrawFunnel(ByVal g As Graphics, ByVal cell As Rectangle, ByVal elements As List(Of Element), ByVal colours As List(Of Color), ByVal drawn As List(Of KeyValuePair(Of GraphicsPath, Object)))
            Dim total As Double = 0
            For Each el As Element In elements
                total += Math.Max(el.YValue, 0)
            Next
            Dim nozzle As Double = Math.Max(0, Math.Min(FunnelNozzleWidthPercentage, 100)) / 100
            Dim HalfWidth = Function(y As Double) cell.Width / 2 * (1 - (1 - nozzle) * (y - cell.Top) / cell.Height)
            Dim cx As Single = cell.Left + cell.Width / 2.0F
            Dim y0 As Double = cell.Top
            For i As Integer = 0 To elements.Count - 1
                Dim el As Element = elements(i)
                Dim share As Double = If(total > 0, Math.Max(el.YValue, 0) / total, 1 / elements.Count)
                Dim y1 As Double = y0 + share * cell.Height
                If y1 > y0 Then
                    Dim path As New GraphicsPath
                    path.AddPolygon(New PointF() {
                        New PointF(CSng(cx - HalfWidth(y0)), CSng(y0)), New PointF(CSng(cx + HalfWidth(y0)), CSng(y0)),
                        New PointF(CSng(cx + HalfWidth(y1)), CSng(y1)), New PointF(CSng(cx - HalfWidth(y1)), CSng(y1))})
                    DrawSlice(g, path, colours(i), el, drawn, New PointF(cx, CSng((y0 + y1) / 2)))
                End If
                y0 = y1
            Next
        End Sub

#End Region

    End Class

End Namespace
