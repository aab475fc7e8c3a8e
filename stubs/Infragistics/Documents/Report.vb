' Stand-in for Infragistics.Documents.Report: a plain report of sections with a header, a footer,
' page numbers, texts, images and table rows. Generate lays the sections out into pages (in points)
' that draw themselves on a Graphics; Publish writes those pages to a PDF file.
Imports TextAlign = Infragistics.Documents.Report.Alignment

Namespace Infragistics.Documents.Report

    Public Enum FileFormat
        PDF
    End Enum

    Public Enum PageOrientation
        Portrait
        Landscape
    End Enum

    Public Enum Alignment
        Left
        Center
        Right
        Top
        Middle
        Bottom
    End Enum

    Public Class ContentAlignment
        Public Property Horizontal As Alignment = Alignment.Left
        Public Property Vertical As Alignment = Alignment.Top
    End Class

    ''' <summary>A page size in points.</summary>
    Public Class PageSize
        Public Sub New(ByVal width As Single, ByVal height As Single)
            Me.Width = width
            Me.Height = height
        End Sub
        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single
    End Class

    Public NotInheritable Class PageSizes
        Public Shared ReadOnly Property Letter As New PageSize(612, 792)
    End Class

    Public Class Margins
        Public Property Left As Single = 36
        Public Property Right As Single = 36
        Public Property Top As Single = 36
        Public Property Bottom As Single = 36

        Public Property All As Single
            Get
                Return Left
            End Get
            Set(ByVal value As Single)
                Left = value
                Right = value
                Top = value
                Bottom = value
            End Set
        End Property
    End Class

    Public MustInherit Class Width
    End Class

    Public Class FixedWidth
        Inherits Width
        Public Sub New(ByVal value As Single)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Single
    End Class

    Public Interface IImage
    End Interface

    Public Class Report
        Private ReadOnly _sections As New List(Of SectionContent)

        Public ReadOnly Property Preferences As New ReportPreferences

        Public Function AddSection() As Section.ISection
            Dim s As New SectionContent
            _sections.Add(s)
            Return s
        End Function

        ''' <summary>Lays out every section: at least one page each, in order.</summary>
        Public Function Generate() As Projection.IProjectionPageCollection
            Return New PageCollection(_sections.SelectMany(Function(s) s.Layout()).ToList())
        End Function

        Public Sub Publish(ByVal fileName As String, ByVal format As FileFormat)
            PdfWriter.Write(fileName, DirectCast(Generate(), PageCollection).Pages)
        End Sub
    End Class

    Public Class ReportPreferences
        Public ReadOnly Property Printing As New PrintingPreferences
    End Class

    Public Class PrintingPreferences
        ''' <summary>
        ''' Nothing in this stub reads these three settings, so Generate and Publish give the same
        ''' pages whatever they hold, whereas Infragistics uses them for the paper and scaling of a
        ''' printed report.
        ''' </summary>
        Public Property PaperSize As Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize
        Public Property PaperOrientation As Global.Infragistics.Documents.Report.Preferences.Printing.PaperOrientation
        Public Property FitToMargins As Boolean
    End Class

#Region " Content and layout "

    ''' <summary>A text placed in a header or footer, one line per line break.</summary>
    Friend Class TextContent
        Implements Text.IText

        Private ReadOnly _content As New System.Text.StringBuilder
        Private _style As New Text.Style(Graphics.Fonts.Arial, Graphics.Brushes.Black)
        Friend ReadOnly X, Y As Single

        Friend Sub New(ByVal x As Single, ByVal y As Single)
            Me.X = x
            Me.Y = y
        End Sub

        Public ReadOnly Property Alignment As New ContentAlignment Implements Text.IText.Alignment

        Public Property Style As Text.Style Implements Text.IText.Style
            Get
                Return _style
            End Get
            Set(ByVal value As Text.Style)
                _style = value
            End Set
        End Property

        Public Property Width As Width Implements Text.IText.Width

        Public Sub AddContent(ByVal text As String) Implements Text.IText.AddContent
            _content.Append(text)
        End Sub

        Public Function Measure() As SizeF Implements Text.IText.Measure
            Dim font = _style.Font.Value
            Return New SizeF(Lines.Select(Function(l) PageBuilder.TextWidth(l, font)).DefaultIfEmpty(0).Max(), Lines.Length * font.GetHeight(72))
        End Function

        Private ReadOnly Property Lines As String()
            Get
                ' Text breaks only at line feeds, and a line wider than its box is clipped rather
                ' than wrapped, whereas Infragistics wraps text to the width of its box.
                Return _content.ToString().Replace(vbCr, "").Split(CChar(vbLf))
            End Get
        End Property

        Friend Sub Emit(ByVal page As ProjectionPage, ByVal areaX As Single, ByVal areaY As Single, ByVal areaWidth As Single, ByVal areaHeight As Single)
            Dim font = _style.Font.Value
            Dim lineHeight = font.GetHeight(72)
            Dim fixed = TryCast(Width, FixedWidth)
            Dim w = If(fixed IsNot Nothing, fixed.Value, areaWidth - X)
            Dim top = areaY + Y
            ' Bottom is the only vertical alignment that moves the text here, and Middle is placed
            ' as Top, whereas Infragistics centres Middle-aligned text in its area.
            If Alignment.Vertical = TextAlign.Bottom Then top = areaY + Math.Max(Y, areaHeight - Lines.Length * lineHeight)
            Dim align = If(Alignment.Horizontal = TextAlign.Center, StringAlignment.Center, If(Alignment.Horizontal = TextAlign.Right, StringAlignment.Far, StringAlignment.Near))
            For Each line In Lines
                page.Ops.Add(DrawOp.ForText(line, font, _style.Brush.Color, New RectangleF(areaX + X, top, w, lineHeight), align))
                top += lineHeight
            Next
        End Sub
    End Class

    Friend Class ImageContent
        Implements IImage

        Friend ReadOnly Image As System.Drawing.Image
        Friend ReadOnly X, Y As Single

        Friend Sub New(ByVal image As System.Drawing.Image, ByVal x As Single, ByVal y As Single)
            Me.Image = image
            Me.X = x
            Me.Y = y
        End Sub

        ''' <summary>The image's size (a pixel taken as a point), shrunk to fit the box if needed.</summary>
        Friend Function FitSize(ByVal maxWidth As Single, ByVal maxHeight As Single) As SizeF
            Dim scale = Math.Min(1.0F, Math.Min(maxWidth / Math.Max(1, Image.Width), maxHeight / Math.Max(1, Image.Height)))
            Return New SizeF(Image.Width * scale, Image.Height * scale)
        End Function
    End Class

    ''' <summary>A line of a table: cells in columns of relative widths.</summary>
    Friend Class TableRow
        Friend Widths As Single()
        Friend Texts As String()
        Friend Bold As Boolean
        Friend Back As Color
        Friend Border As Color
        Friend IsHeader As Boolean

        Friend ReadOnly Property Font As System.Drawing.Font
            Get
                Return If(Bold, PageBuilder.TableBoldFont, PageBuilder.TableFont)
            End Get
        End Property

        Friend ReadOnly Property Height As Single
            Get
                Return Font.GetHeight(72) + 4
            End Get
        End Property

        Friend Sub Emit(ByVal page As ProjectionPage, ByVal x As Single, ByVal y As Single, ByVal width As Single)
            If Not Back.IsEmpty AndAlso Back.A > 0 Then page.Ops.Add(DrawOp.ForFill(Back, New RectangleF(x, y, width, Height)))
            Dim total = Widths.Sum()
            Dim left = x
            For i As Integer = 0 To Math.Min(Widths.Length, Texts.Length) - 1
                Dim w = Widths(i) / total * width
                page.Ops.Add(DrawOp.ForText(If(Texts(i), "").Replace(vbCr, " ").Replace(vbLf, " "), Font, Color.Black,
                                            New RectangleF(x + 2, y + 2, Math.Max(1, w - 4), Height - 4), StringAlignment.Near))
                x += w
            Next
            If Not Border.IsEmpty AndAlso Border.A > 0 Then page.Ops.Add(DrawOp.ForLine(Border, New RectangleF(left, y + Height, width, 0)))
        End Sub
    End Class

    ''' <summary>A header or footer: texts and images placed from its top-left corner.</summary>
    Friend Class BandContent
        Implements Section.ISectionHeader, Section.ISectionFooter

        Friend ReadOnly Items As New List(Of Object)

        Public Property Height As Single Implements Section.ISectionHeader.Height, Section.ISectionFooter.Height
        Public Property Repeat As Boolean = True Implements Section.ISectionFooter.Repeat

        Public Function AddText(ByVal x As Single, ByVal y As Single) As Text.IText Implements Section.ISectionHeader.AddText, Section.ISectionFooter.AddText
            Dim t As New TextContent(x, y)
            Items.Add(t)
            Return t
        End Function

        Public Function AddImage(ByVal image As Graphics.Image, ByVal x As Single, ByVal y As Single) As IImage Implements Section.ISectionHeader.AddImage
            Dim i As New ImageContent(image.Value, x, y)
            Items.Add(i)
            Return i
        End Function

        ''' <summary>The set height, else what its items need.</summary>
        Friend ReadOnly Property UsedHeight As Single
            Get
                If Height > 0 Then Return Height
                Return Items.Select(Function(o) If(TypeOf o Is TextContent, DirectCast(o, TextContent).Y + DirectCast(o, TextContent).Measure().Height,
                                                   DirectCast(o, ImageContent).Y + DirectCast(o, ImageContent).Image.Height)).DefaultIfEmpty(0).Max()
            End Get
        End Property

        Friend Sub Emit(ByVal page As ProjectionPage, ByVal x As Single, ByVal y As Single, ByVal width As Single)
            For Each o In Items
                Dim text = TryCast(o, TextContent)
                If text IsNot Nothing Then
                    text.Emit(page, x, y, width, UsedHeight)
                Else
                    Dim image = DirectCast(o, ImageContent)
                    Dim size = image.FitSize(width - image.X, Single.MaxValue)
                    page.Ops.Add(DrawOp.ForImage(image.Image, New RectangleF(x + image.X, y + image.Y, size.Width, size.Height)))
                End If
            Next
        End Sub
    End Class

    Friend Class SectionContent
        Implements Section.ISection

        Private ReadOnly _body As New List(Of Object)
        Private _header As BandContent
        Private _footer As BandContent

        Public Property PageOrientation As PageOrientation Implements Section.ISection.PageOrientation
        Public ReadOnly Property PageMargins As New Margins Implements Section.ISection.PageMargins
        Public ReadOnly Property PageNumbering As New Section.PageNumbering Implements Section.ISection.PageNumbering

        ''' <summary>Letter, turned for landscape.</summary>
        Public ReadOnly Property PageSize As PageSize Implements Section.ISection.PageSize
            Get
                ' The page is always Letter, 612 by 792 points or 792 by 612 in landscape, and
                ' this property has no setter, whereas an Infragistics section's page size can be
                ' set to other sizes.
                Dim letter = PageSizes.Letter
                If PageOrientation = PageOrientation.Landscape Then Return New PageSize(letter.Height, letter.Width)
                Return letter
            End Get
        End Property

        Public Function AddImage(ByVal image As Graphics.Image) As IImage Implements Section.ISection.AddImage
            Dim i As New ImageContent(image.Value, 0, 0)
            _body.Add(i)
            Return i
        End Function

        Public Function AddHeader() As Section.ISectionHeader Implements Section.ISection.AddHeader
            _header = New BandContent
            Return _header
        End Function

        Public Function AddFooter() As Section.ISectionFooter Implements Section.ISection.AddFooter
            _footer = New BandContent
            Return _footer
        End Function

        ''' <summary>The first row added after other content is the table's header, repeated on each page.</summary>
        Friend Sub AddTableRow(ByVal widths As Single(), ByVal texts As String(), ByVal bold As Boolean, ByVal back As Color, ByVal border As Color)
            _body.Add(New TableRow With {.Widths = widths, .Texts = texts, .Bold = bold, .Back = back, .Border = border,
                                         .IsHeader = _body.Count = 0 OrElse Not TypeOf _body(_body.Count - 1) Is TableRow})
        End Sub

        ''' <summary>
        ''' Flows the body down the space between header and footer, starting a page when it is
        ''' full; then puts the header, footer and page number on every page.
        ''' </summary>
        Friend Function Layout() As List(Of ProjectionPage)
            Dim size = PageSize
            Dim m = PageMargins
            Dim headerHeight = If(_header Is Nothing, 0, _header.UsedHeight)
            Dim footerHeight = If(_footer Is Nothing, 0, _footer.UsedHeight)
            Dim width = size.Width - m.Left - m.Right
            Dim top = m.Top + headerHeight
            Dim bottom = size.Height - m.Bottom - footerHeight
            Dim pages As New List(Of ProjectionPage) From {New ProjectionPage(size)}
            Dim y = top
            Dim tableHeader As TableRow = Nothing
            For Each item In _body
                Dim row = TryCast(item, TableRow)
                Dim image = TryCast(item, ImageContent)
                Dim h = If(row IsNot Nothing, row.Height, image.FitSize(width, bottom - top).Height)
                If y + h > bottom AndAlso y > top Then
                    pages.Add(New ProjectionPage(size))
                    y = top
                    If row IsNot Nothing AndAlso Not row.IsHeader AndAlso tableHeader IsNot Nothing Then
                        tableHeader.Emit(pages.Last(), m.Left, y, width)
                        y += tableHeader.Height
                    End If
                End If
                If row IsNot Nothing Then
                    If row.IsHeader Then tableHeader = row
                    row.Emit(pages.Last(), m.Left, y, width)
                Else
                    Dim fit = image.FitSize(width, bottom - top)
                    pages.Last().Ops.Add(DrawOp.ForImage(image.Image, New RectangleF(m.Left, y, fit.Width, fit.Height)))
                End If
                y += h
            Next
            For i As Integer = 0 To pages.Count - 1
                If _header IsNot Nothing Then _header.Emit(pages(i), m.Left, m.Top, width)
                If _footer IsNot Nothing AndAlso (_footer.Repeat OrElse i = pages.Count - 1) Then _footer.Emit(pages(i), m.Left, bottom, width)
                AddPageNumber(pages(i), i + 1, pages.Count)
            Next
            Return pages
        End Function

        Private Sub AddPageNumber(ByVal page As ProjectionPage, ByVal number As Integer, ByVal total As Integer)
            Dim n = PageNumbering
            If String.IsNullOrEmpty(n.Template) OrElse (n.SkipFirst AndAlso number = 1) Then Return
            Dim text = n.Template.Replace("[Page #]", number.ToString()).Replace("[TotalPages]", total.ToString())
            Dim font = If(n.Style Is Nothing, Graphics.Fonts.Arial, n.Style.Font).Value
            Dim textWidth = PageBuilder.TextWidth(text, font)
            Dim textHeight = font.GetHeight(72)
            Dim m = PageMargins
            Dim x = m.Left, y = m.Top
            Select Case n.Alignment.Horizontal
                Case Alignment.Right : x = page.Width - m.Right - textWidth
                Case Alignment.Center : x = (page.Width - textWidth) / 2
            End Select
            Select Case n.Alignment.Vertical
                Case Alignment.Bottom : y = page.Height - m.Bottom - textHeight
                Case Alignment.Middle : y = (page.Height - textHeight) / 2
            End Select
            Dim color = If(n.Style Is Nothing, System.Drawing.Color.Black, n.Style.Brush.Color)
            page.Ops.Add(DrawOp.ForText(text, font, color, New RectangleF(x + n.OffsetX, y + n.OffsetY, textWidth + 2, textHeight), StringAlignment.Near))
        End Sub
    End Class

    ''' <summary>Measures text in points, as the pages are laid out, on a surface set up like Graphics.</summary>
    Friend NotInheritable Class PageBuilder
        Private Shared ReadOnly Surface As New Graphics.Graphics(System.Drawing.Graphics.FromImage(New Bitmap(1, 1)))
        Private Shared ReadOnly WorldFonts As New Dictionary(Of System.Drawing.Font, System.Drawing.Font)
        Friend Shared ReadOnly TableFont As New System.Drawing.Font("Arial", 8)
        Friend Shared ReadOnly TableBoldFont As New System.Drawing.Font("Arial", 8, FontStyle.Bold)

        Friend Shared Function TextWidth(ByVal text As String, ByVal font As System.Drawing.Font) As Single
            SyncLock Surface
                Return Surface.Target.MeasureString(text, WorldFont(font), PointF.Empty, StringFormat.GenericTypographic).Width
            End SyncLock
        End Function

        ''' <summary>The font sized in world units (points on a page surface).</summary>
        Friend Shared Function WorldFont(ByVal font As System.Drawing.Font) As System.Drawing.Font
            SyncLock WorldFonts
                Dim result As System.Drawing.Font = Nothing
                If Not WorldFonts.TryGetValue(font, result) Then
                    result = New System.Drawing.Font(font.FontFamily, font.SizeInPoints, font.Style, GraphicsUnit.World)
                    WorldFonts.Add(font, result)
                End If
                Return result
            End SyncLock
        End Function
    End Class

    Friend Enum DrawKind
        Text
        Image
        Fill
        Line
    End Enum

    ''' <summary>One drawing step of a page, in points from the page's top-left corner.</summary>
    Friend Class DrawOp
        Friend Kind As DrawKind
        Friend Rect As RectangleF
        Friend Color As Color
        Friend Text As String
        Friend Font As System.Drawing.Font
        Friend Align As StringAlignment
        Friend Image As System.Drawing.Image

        Friend Shared Function ForText(ByVal text As String, ByVal font As System.Drawing.Font, ByVal color As Color, ByVal rect As RectangleF, ByVal align As StringAlignment) As DrawOp
            Return New DrawOp With {.Kind = DrawKind.Text, .Text = text, .Font = font, .Color = color, .Rect = rect, .Align = align}
        End Function

        Friend Shared Function ForImage(ByVal image As System.Drawing.Image, ByVal rect As RectangleF) As DrawOp
            Return New DrawOp With {.Kind = DrawKind.Image, .Image = image, .Rect = rect}
        End Function

        Friend Shared Function ForFill(ByVal color As Color, ByVal rect As RectangleF) As DrawOp
            Return New DrawOp With {.Kind = DrawKind.Fill, .Color = color, .Rect = rect}
        End Function

        Friend Shared Function ForLine(ByVal color As Color, ByVal rect As RectangleF) As DrawOp
            Return New DrawOp With {.Kind = DrawKind.Line, .Color = color, .Rect = rect}
        End Function

        Friend Sub Paint(ByVal g As System.Drawing.Graphics)
            Select Case Kind
                Case DrawKind.Text
                    ' As outlines clipped to the box: Mono's printer surface draws no text in a pixel page unit.
                    Using brush As New SolidBrush(Color), format As New StringFormat(StringFormatFlags.NoWrap) With {.Alignment = Align}, path As New System.Drawing.Drawing2D.GraphicsPath
                        path.AddString(Text, Font.FontFamily, Font.Style, Font.SizeInPoints, Rect, format)
                        Dim state = g.Save()
                        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                        g.IntersectClip(Rect)
                        g.FillPath(brush, path)
                        g.Restore(state)
                    End Using
                Case DrawKind.Image
                    g.DrawImage(Image, Rect)
                Case DrawKind.Fill
                    Using brush As New SolidBrush(Color)
                        g.FillRectangle(brush, Rect)
                    End Using
                Case DrawKind.Line
                    Using pen As New Pen(Color, 0.5F)
                        g.DrawLine(pen, Rect.Left, Rect.Top, Rect.Right, Rect.Bottom)
                    End Using
            End Select
        End Sub
    End Class

    Friend Class ProjectionPage
        Implements Projection.IProjectionPage

        Friend ReadOnly Ops As New List(Of DrawOp)

        Friend Sub New(ByVal size As PageSize)
            Width = size.Width
            Height = size.Height
        End Sub

        Public ReadOnly Property Width As Single Implements Projection.IProjectionPage.Width
        Public ReadOnly Property Height As Single Implements Projection.IProjectionPage.Height

        Public Sub Draw(ByVal graphics As Graphics.Graphics) Implements Projection.IProjectionPage.Draw
            For Each op In Ops
                op.Paint(graphics.Target)
            Next
        End Sub
    End Class

    Friend Class PageCollection
        Implements Projection.IProjectionPageCollection

        Friend ReadOnly Pages As List(Of ProjectionPage)

        Friend Sub New(ByVal pages As List(Of ProjectionPage))
            Me.Pages = pages
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Projection.IProjectionPage Implements Projection.IProjectionPageCollection.Item
            Get
                Return Pages(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements Projection.IProjectionPageCollection.Count
            Get
                Return Pages.Count
            End Get
        End Property
    End Class

#End Region

End Namespace

Namespace Infragistics.Documents.Report.Preferences.Printing

    Public Enum PaperSize
        [Default]
        UseReportSettings
        Letter
        Legal
        Tabloid
        Ledger
        Statement
        Executive
        Folio
        Quarto
        A5
        A4
        A3
    End Enum

    Public Enum PaperOrientation
        Automatic
        Vertical
        Horizontal
    End Enum

End Namespace

Namespace Infragistics.Documents.Report.Section

    Public Interface ISection
        Property PageOrientation As PageOrientation
        ReadOnly Property PageMargins As Margins
        ReadOnly Property PageSize As PageSize
        ReadOnly Property PageNumbering As PageNumbering
        Function AddImage(ByVal image As Graphics.Image) As IImage
        Function AddHeader() As ISectionHeader
        Function AddFooter() As ISectionFooter
    End Interface

    Public Interface ISectionHeader
        Property Height As Single
        Function AddText(ByVal x As Single, ByVal y As Single) As Text.IText
        Function AddImage(ByVal image As Graphics.Image, ByVal x As Single, ByVal y As Single) As IImage
    End Interface

    Public Interface ISectionFooter
        Property Height As Single
        ''' <summary>On every page when True, else on the last page only.</summary>
        Property Repeat As Boolean
        Function AddText(ByVal x As Single, ByVal y As Single) As Text.IText
    End Interface

    ''' <summary>"[Page #]" and "[TotalPages]" in Template count the pages of the section.</summary>
    Public Class PageNumbering
        Public Property Style As Text.Style
        Public Property Template As String
        Public Property SkipFirst As Boolean
        Public ReadOnly Property Alignment As New ContentAlignment
        Public Property OffsetX As Single
        Public Property OffsetY As Single
    End Class

End Namespace

Namespace Infragistics.Documents.Report.Text

    Public Interface IText
        ReadOnly Property Alignment As ContentAlignment
        Property Style As Style
        Property Width As Width
        Sub AddContent(ByVal text As String)
        Function Measure() As SizeF
    End Interface

    Public Class Style
        Public Sub New(ByVal font As Graphics.Font, ByVal brush As Graphics.Brush)
            Me.Font = font
            Me.Brush = brush
        End Sub
        Public Property Font As Graphics.Font
        Public Property Brush As Graphics.Brush
    End Class

End Namespace

Namespace Infragistics.Documents.Report.Projection

    Public Interface IProjectionPageCollection
        Default ReadOnly Property Item(ByVal index As Integer) As IProjectionPage
        ReadOnly Property Count As Integer
    End Interface

    Public Interface IProjectionPage
        ReadOnly Property Width As Single
        ReadOnly Property Height As Single
        Sub Draw(ByVal graphics As Graphics.Graphics)
    End Interface

End Namespace
