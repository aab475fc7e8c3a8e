Imports Infragistics.Documents.Report.Projection
Imports Infragistics.Documents.Report


Public Class InfragisticsPrintManager
    ''' <summary>
    ''' Position in _pages of the page being printed; QueryPageSettings reads it to size the paper
    ''' and PrintPage draws that page and then increments it, so both handlers agree on the current
    ''' page.
    ''' </summary>
    Private _index As Integer
    ''' <summary>
    ''' Pages projected from the report once in GenerateReport; their sizes are in points.
    ''' </summary>
    Private _pages As IProjectionPageCollection
    ''' <summary>
    ''' Paper sizes offered by the new document's printer settings, captured once in GenerateReport;
    ''' both GetPaperSize overloads search this list.
    ''' </summary>
    Private _paperSizes As Printing.PrinterSettings.PaperSizeCollection
    Private _pd As Printing.PrintDocument
    Private _report As Report
    ''' <summary>
    ''' Kept so the exporter's InitializeRow handler, which receives no options of its own, can read
    ''' the list separator style.
    ''' </summary>
    Private _printoptions As PrintOptions

	''' <summary>
	''' Must be called before PrintDocument or GeneratePDF are used, because it creates the
	''' document, the report and the page list those members read.
	''' </summary>
	Public Sub GenerateReport(ByVal CurrentPrintList As Collection, ByVal PrintOptions As PrintOptions)
		_printoptions = PrintOptions

		_report = InfragisticsPrint(CurrentPrintList, PrintOptions)

        _pd = New Printing.PrintDocument
        ' Pages are generated once here, so later changes to the report do not reach the printed
        ' output of this document.
        _pages = _report.Generate
        _index = 0

        ' QueryPageSettings is hooked before PrintPage, and the print system raises it before each
        ' page so the paper is chosen before the page is drawn.
        AddHandler _pd.QueryPageSettings, AddressOf QueryPageSettings
        AddHandler _pd.PrintPage, AddressOf PrintPage

        _paperSizes = _pd.PrinterSettings.PaperSizes
    End Sub

    Public ReadOnly Property PrintDocument() As Printing.PrintDocument
        Get
            Return _pd
        End Get
    End Property

    ''' <summary>
    ''' Maps the report's named paper preference to the first printer paper of the matching
    ''' PaperKind; returns Nothing when the printer lacks that kind or when the preference is not
    ''' one of the eleven names handled here, such as Default or UseReportSettings.
    ''' </summary>
    Private Function GetPaperSize() As Printing.PaperSize

        Select Case _report.Preferences.Printing.PaperSize
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Letter
                Dim kind As Printing.PaperKind = Printing.PaperKind.Letter
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Legal
                Dim kind As Printing.PaperKind = Printing.PaperKind.Legal
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Tabloid
                Dim kind As Printing.PaperKind = Printing.PaperKind.Tabloid
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Ledger
                Dim kind As Printing.PaperKind = Printing.PaperKind.Ledger
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Statement
                Dim kind As Printing.PaperKind = Printing.PaperKind.Statement
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Executive
                Dim kind As Printing.PaperKind = Printing.PaperKind.Executive
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Folio
                Dim kind As Printing.PaperKind = Printing.PaperKind.Folio
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Quarto
                Dim kind As Printing.PaperKind = Printing.PaperKind.Quarto
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.A5
                Dim kind As Printing.PaperKind = Printing.PaperKind.A5
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.A4
                Dim kind As Printing.PaperKind = Printing.PaperKind.A4
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.A3
                Dim kind As Printing.PaperKind = Printing.PaperKind.A3
                For Each p As Printing.PaperSize In _paperSizes
                    If kind = p.Kind Then Return p
                Next
        End Select

        ' Reached when no case matched or the matching loop found no paper of that kind.
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the printer paper that best holds a size given in hundredths of an inch: an exact
    ''' match is returned at once; otherwise, among papers at least as wide and as tall, the one
    ''' with the smallest diagonal excess wins. Example: for 800 by 1000, Letter 850 by 1100 gives
    ''' sqrt(50² + 100²) ≈ 112 and Legal 850 by 1400 gives about 403, so Letter is chosen.
    ''' </summary>
    Private Function GetPaperSize(ByVal width As Single, ByVal height As Single) As Printing.PaperSize
        Dim ret As Printing.PaperSize = Nothing
        ' Starting at the largest Double lets the first paper that fits be taken.
        Dim dist As Double = Double.MaxValue
        For Each p As Printing.PaperSize In _paperSizes
            Dim w As Single = p.Width - width
            Dim h As Single = p.Height - height
            If w = 0 AndAlso h = 0 Then Return p
            ' Papers smaller than the request in either direction are skipped, so the result is
            ' Nothing if none is large enough.
            If w >= 0 AndAlso h >= 0 Then
                Dim d As Double = Math.Sqrt(w * w + h * h)
                If dist > d Then
                    dist = d
                    ret = p
                End If
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Draws the page at _index onto the printer graphics, then advances the index and tells the
    ''' print system whether another page follows.
    ''' </summary>
    Private Sub PrintPage(ByVal sender As Object, ByVal ev As Printing.PrintPageEventArgs)
        Dim page As IProjectionPage = _pages(_index)
        ' Wraps the GDI+ printer graphics so the Infragistics page can draw on it.
        Dim g As New Infragistics.Documents.Graphics.Graphics(ev.Graphics)

        ' InfragisticsPrint always turns FitToMargins on, so reports built by GenerateReport take
        ' the scaling branch.
        If _report.Preferences.Printing.FitToMargins Then
            If Not ev.PageSettings.Landscape Then
                ' Scaled to the paper (Mono leaves PrintableArea empty). Example: a paper width of
                ' 827 is 595 pt, so a 612 pt page scales by 595 / 612 ≈ 0.97.
                Dim scaleX As Single = ev.PageSettings.PaperSize.Width * 72.0F / 100.0F / page.Width
                ' Example: a paper height of 1100 is 792 pt, so a 792 pt tall page keeps a scale
                ' of 1.
                Dim scaleY As Single = ev.PageSettings.PaperSize.Height * 72.0F / 100.0F / page.Height

                g.Scale(scaleX, scaleY)
            Else
                ' PaperSize does not follow the Landscape flag, so its height is the landscape
                ' width.
                Dim scaleX As Single = ev.PageSettings.PaperSize.Height * 72.0F / 100.0F / page.Width
                ' Example: Letter paper of 850 by 1100 in landscape against a 792 by 612 pt page
                ' gives 1100 × 0.72 / 792 = 1 and 850 × 0.72 / 612 = 1.
                Dim scaleY As Single = ev.PageSettings.PaperSize.Width * 72.0F / 100.0F / page.Height

                g.Scale(scaleX, scaleY)
            End If
        Else
            ' The hard margins are in hundredths of an inch; converting them to points and
            ' negating moves the page origin back from the printable area's corner to the paper's
            ' corner.
            Dim dx As Single = -ev.PageSettings.HardMarginX * 72.0F / 100.0F
            Dim dy As Single = -ev.PageSettings.HardMarginY * 72.0F / 100.0F

            g.Translate(dx, dy)
        End If

        ' A failed page is reported in a message box, and the index still advances, so printing
        ' goes on with the next page.
        Try
            page.Draw(g)
        Catch ex As Exception
            MsgBox("There was a problem printing the page.  " & ex.ToString)
        End Try

        _index += 1
        ' Example: with three pages, the index becomes 3 after the third page, which equals Count,
        ' so printing stops.
        If _index < _pages.Count Then
            ev.HasMorePages = True
        Else
            ev.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' Chooses the paper and orientation for the page at _index before it is printed, and zeroes
    ''' the margins for every page.
    ''' </summary>
    Private Sub QueryPageSettings(ByVal sender As Object, ByVal ev As Printing.QueryPageSettingsEventArgs)
        Dim paperSize As Printing.PaperSize = Nothing
        Dim w As Single = 0
        Dim h As Single = 0

        Select Case _report.Preferences.Printing.PaperSize
            ' Default leaves the printer's paper and orientation untouched; only the margins below
            ' are changed.
            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Default

            Case Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.UseReportSettings
                Dim page As IProjectionPage = _pages(_index)
                ' Points become hundredths of an inch, so a 612 by 792 pt page becomes 850 by
                ' 1100.
                w = page.Width * 100.0F / 72.0F
                h = page.Height * 100.0F / 72.0F
                ' A wide page is searched in its portrait form while w and h keep the page's
                ' shape; for example, 1100 by 850 searches for 850 by 1100, and Automatic
                ' orientation then picks landscape.
                If w >= h Then
                    paperSize = GetPaperSize(h, w)
                Else
                    paperSize = GetPaperSize(w, h)
                End If

            Case Else
                ' For a named size, w and h come from the paper itself, so Automatic orientation
                ' follows the paper's own shape.
                paperSize = GetPaperSize()
                If paperSize IsNot Nothing Then
                    w = paperSize.Width
                    h = paperSize.Height
                End If
        End Select

        ' Orientation is set only when a paper was found; Vertical and Horizontal override the
        ' size comparison.
        If Not paperSize Is Nothing Then
            ev.PageSettings.PaperSize = paperSize
            Select Case _report.Preferences.Printing.PaperOrientation
                Case Infragistics.Documents.Report.Preferences.Printing.PaperOrientation.Automatic
                    If w <= h Then
                        ev.PageSettings.Landscape = False
                    Else
                        ev.PageSettings.Landscape = True
                    End If

                Case Infragistics.Documents.Report.Preferences.Printing.PaperOrientation.Vertical
                    ev.PageSettings.Landscape = False

                Case Infragistics.Documents.Report.Preferences.Printing.PaperOrientation.Horizontal
                    ev.PageSettings.Landscape = True

            End Select
        End If

        ' Margins are zeroed so that the full page area is available to PrintPage.
        ev.PageSettings.Margins.Left = 0
        ev.PageSettings.Margins.Right = 0
        ev.PageSettings.Margins.Top = 0
        ev.PageSettings.Margins.Bottom = 0
	End Sub

	''' <summary>
	''' Builds a Letter report with one section per item in the list, each holding a grid export or
	''' chart image, a header with the report name, logo and section title, and a repeating footer
	''' with text, a timestamp and page numbers. The logo file is loaded once and reused in every
	''' header.
	''' </summary>
	Public Function InfragisticsPrint(ByVal CurrentPrintList As Collection, ByVal PrintOptions As PrintOptions) As Infragistics.Documents.Report.Report
        Dim PrintImage As Bitmap = Nothing
        If System.IO.File.Exists(InstallPath & "\ReportLogo.png") Then
            PrintImage = New Bitmap(InstallPath & "\ReportLogo.png")
        End If
        Dim Report As New Infragistics.Documents.Report.Report()
        If PrintOptions.IsLandscape Then
            Report.Preferences.Printing.PaperOrientation = Global.Infragistics.Documents.Report.Preferences.Printing.PaperOrientation.Horizontal
        Else
            Report.Preferences.Printing.PaperOrientation = Global.Infragistics.Documents.Report.Preferences.Printing.PaperOrientation.Vertical
        End If
        Report.Preferences.Printing.PaperSize = Global.Infragistics.Documents.Report.Preferences.Printing.PaperSize.Letter
        For Each o As Object In CurrentPrintList
            'Create a new section.
            Dim section As Section.ISection = Report.AddSection()
            If PrintOptions.IsLandscape Then
                section.PageOrientation = PageOrientation.Landscape
            Else
                section.PageOrientation = PageOrientation.Portrait
            End If

            'If a page break is found, skip to the next page.
            If o.ToString() = "-PageBreak-" Then
                Continue For
            End If

            ' Every item other than the page-break marker must convert to BasePanel, otherwise
            ' this implicit conversion throws.
            Dim panel As BasePanel = o
            ' The body is chosen by the display style's name: grid-based styles are exported,
            ' GraphControl becomes an image, and any other style gets only a header and footer.
            If panel.DisplayStyle.Name = "UltraList" OrElse panel.DisplayStyle.Name = "UltraKPIControl" Then
                Dim UltraGridDocumentExporter1 As New Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter
                ' The handler applies the shading or border rule from _printoptions to each
                ' exported row.
                AddHandler UltraGridDocumentExporter1.InitializeRow, AddressOf UltraGridDocumentExporter1_InitializeRow
                UltraGridDocumentExporter1.AutoSize = Infragistics.Win.UltraWinGrid.DocumentExport.AutoSize.FitTotable
                ' Letter matches the paper preference set on the report above.
                UltraGridDocumentExporter1.TargetPaperSize = Infragistics.Documents.Report.PageSizes.Letter

                ' A failed export is logged, and the section still gets its header and footer.
                Try
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    If panel.DisplayStyle.Name = "UltraList" Then
                        UltraGridDocumentExporter1.Export(DirectCast(panel.DisplayStyle, UltraList).List, section)
                    Else
                        UltraGridDocumentExporter1.Export(DirectCast(panel.DisplayStyle, UltraKPIControl).grdList, section)
                    End If
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Catch ex As Exception
                    Logging.WriteToLog("There was a problem printing the list (" & panel.Name & "). " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                End Try
                ' The handler is detached before disposal so that the exporter does not keep a
                ' reference to this manager.
                RemoveHandler UltraGridDocumentExporter1.InitializeRow, AddressOf UltraGridDocumentExporter1_InitializeRow
                UltraGridDocumentExporter1.Dispose()
            ElseIf panel.DisplayStyle.Name = "GraphControl" Then
                ' The chart section gets a margin of 36 pt, half an inch, on every side, and the
                ' chart image is requested at the section's page size in whole points.
                section.PageMargins.All = 36
                Dim graph As New Infragistics.Documents.Graphics.Image(DirectCast(panel.DisplayStyle, GraphControl).GetChartImage(CInt(section.PageSize.Width), CInt(section.PageSize.Height), PrintOptions))
                section.AddImage(graph)
            End If

            'Make the header.
            Dim header As Section.ISectionHeader = section.AddHeader()

            'Get the print font.
            Dim Font As Font
            If PrintOptions.PrintFont Is Nothing Then
                ' If no font is set, the fallback is 8.25 pt sans serif, which also sets the line
                ' height used below.
                Font = New Font(FontFamily.GenericSansSerif, 8.25, FontStyle.Regular, GraphicsUnit.Point)
            Else
                Font = PrintOptions.PrintFont
            End If

            ' Height of one line in points, measured at 72 dpi; it spaces the title and sizes the
            ' header.
            Dim FontHeight As Single = Font.GetHeight(72)

            'Put the report name in the header.
            If PrintOptions.ReportTitle <> "" Then
                ' The report name goes on the first line of the header, centered.
                Dim reportNameText As Text.IText = header.AddText(0, 0)
                reportNameText.Alignment.Horizontal = Infragistics.Documents.Report.Alignment.Center
                reportNameText.Style.Font = New Infragistics.Documents.Graphics.Font(Font)
                reportNameText.AddContent(PrintOptions.ReportTitle)
            End If

            'Put the company logo in the header.
            Dim LogoHeight As Integer = 0
            If PrintImage IsNot Nothing Then
                ' The logo's pixel height feeds the title offset and the header height below.
                LogoHeight = PrintImage.Height
                Dim t As IImage = header.AddImage(New Infragistics.Documents.Graphics.Image(PrintImage), 0, 0)
            End If

            'Put the report title in the header.
            Dim sectionTitle As String = panel.Title
            ' List sections append the grid's filtered, non-group-by row count, as in "Sales |
            ' Total: 42".
            If panel.DisplayStyle.Name = "UltraList" Then sectionTitle &= " | Total: " & DirectCast(panel.DisplayStyle, UltraList).List.Rows.FilteredInNonGroupByRowCount
            ' The test uses panel.Title, so an empty title hides the whole line, including any
            ' total.
            If Not String.IsNullOrEmpty(panel.Title) Then
                Dim titleText As Text.IText
                If PrintImage IsNot Nothing Then
                    ' The title sits below the report name (FontHeight + 8) or near the logo's
                    ' bottom (LogoHeight − 14), whichever is lower; for example, a 10 pt line and
                    ' a 50 px logo give max(18, 36) = 36.
                    titleText = header.AddText(0, Math.Max(FontHeight + 8, LogoHeight - 14))
                Else
                    titleText = header.AddText(0, FontHeight + 8)
                End If
                titleText.Alignment.Horizontal = Infragistics.Documents.Report.Alignment.Left
                titleText.AddContent(sectionTitle)
            End If

            'Make the header as tall as it needs to be.
            If PrintImage IsNot Nothing Then
                ' Example: a 10 pt line with a 50 px logo gives max(34, 50) = 50; without a logo
                ' the header is 34.
                header.Height = Math.Max(FontHeight + 24, LogoHeight)
            Else
                header.Height = FontHeight + 24
            End If

            ' This stays 0 without footer text, so the timestamp then starts at the top of the
            ' footer.
            Dim FooterHeight As Single = 0

            'Create a new footer.
            Dim footer As Section.ISectionFooter = section.AddFooter()

            'Create a new font for the footer.
            Dim smallFont As New Font(Font.FontFamily, 8.25, FontStyle.Regular, GraphicsUnit.Point)

            footer.Repeat = True

            If PrintOptions.FooterText <> "" Then
                'Add the footer text.
                Dim footerText As Text.IText = footer.AddText(0, 0)
                ' The width spans the page between the left and right margins, so centering uses
                ' the usable width rather than the text's own width.
                footerText.Width = New FixedWidth(section.PageSize.Width - section.PageMargins.Left - section.PageMargins.Right)
                footerText.Alignment.Horizontal = Infragistics.Documents.Report.Alignment.Center
                footerText.Style.Font = New Infragistics.Documents.Graphics.Font(smallFont)
                footerText.AddContent(PrintOptions.FooterText)

                FooterHeight = footerText.Measure.Height
                ' The footer grows to the measured text height plus 17 pt of room for the
                ' timestamp line.
                footer.Height = FooterHeight + 17
            End If


            'Now add a named text field to the footer
            Dim namedText As Text.IText
            If PrintOptions.FooterText <> "" Then
                ' With footer text present, the timestamp goes 8.25 pt below it.
                namedText = footer.AddText(0, FooterHeight + 8.25)
            Else
                namedText = footer.AddText(0, FooterHeight)
            End If
            namedText.Alignment.Horizontal = Infragistics.Documents.Report.Alignment.Right
            namedText.Alignment.Vertical = Infragistics.Documents.Report.Alignment.Bottom
            namedText.Style.Font = New Infragistics.Documents.Graphics.Font(smallFont)
            ' The print time is formatted by CStr using the current culture.
            namedText.AddContent(CStr(Now))

            'Put the page numbers in the footer.
            'Common interest for our graded report customers.
            'Get the combination row/column object for page numbering the section.
            Dim pageNumbering As Section.PageNumbering = section.PageNumbering

            'Assign a style to the page numbering object. In this case we're positioning page numbering at the far bottom right of the page
            pageNumbering.Style = New Infragistics.Documents.Report.Text.Style(Infragistics.Documents.Graphics.Fonts.Arial, Infragistics.Documents.Graphics.Brushes.Black)
            ' The bracketed placeholders are filled in per page with the page number and the page
            ' total.
            pageNumbering.Template = "Page [Page #] of [TotalPages]"
            pageNumbering.SkipFirst = False
            pageNumbering.Alignment.Horizontal = Infragistics.Documents.Report.Alignment.Right
            pageNumbering.Alignment.Vertical = Infragistics.Documents.Report.Alignment.Bottom
            ' Negative offsets pull the numbering up and left from the bottom-right corner so it
            ' clears the page edge.
            pageNumbering.OffsetY = -44.25
            pageNumbering.OffsetX = -16
            ' This replaces the Arial font given in the style above, so the page numbers match the
            ' footer's small font.
            pageNumbering.Style.Font = New Infragistics.Documents.Graphics.Font(smallFont)
        Next

        'Actually fit to margins:
        Report.Preferences.Printing.FitToMargins = True

        ' Each section's body, header and footer are only added here; the pages are generated
        ' later by GenerateReport.
        Return Report
    End Function

    ''' <summary>
    ''' With the "Shaded" separator, rows with an even index (0, 2, 4 …) that are not group-by rows
    ''' get a WhiteSmoke background, which alternates the shading. With "None", row borders are made
    ''' transparent, and any other value leaves rows as exported.
    ''' </summary>
    Private Sub UltraGridDocumentExporter1_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DocumentExport.DocumentExportInitializeRowEventArgs)
        If Not _printoptions Is Nothing AndAlso _printoptions.ListItemSeparator = "Shaded" Then
            If e.Row.Index Mod 2 = 0 AndAlso Not e.Row.IsGroupByRow Then
                e.Row.Appearance.BackColor = Color.WhiteSmoke
            End If
        ElseIf _printoptions.ListItemSeparator = "None" Then
            e.Row.Appearance.BorderColor = Color.Transparent
        End If
    End Sub

	''' <summary>
	''' Publishes the report built by the last GenerateReport call, and does nothing if none has
	''' been built yet.
	''' </summary>
	Public Sub GeneratePDF(ByVal Filename As String)
		If Not _report Is Nothing Then
			_report.Publish(Filename, FileFormat.PDF)
		End If
	End Sub
End Class
