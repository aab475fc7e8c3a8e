' Prints a dashboard's panels through the Windows Forms printing pipeline, either straight to a
' printer or after a preview, and holds the print settings that are saved to and read from XML.
' Print turns the chosen IDs into panel objects and page-break markers in CurrentPrintList, then
' hands off to a subclass's BeginPrint, which shows a dialog and starts a PrintDocument. Each
' PrintPage event draws the page number, the title on page one and then as many panels as fit,
' removing each finished item from the front of the list. The settings object is shared with the
' parent dashboard, and once the document ends the list is cleared and Complete is raised.
Option Explicit On 
Option Strict On
Imports System.Drawing.Printing
Imports System.Xml
Public MustInherit Class PrintProvider

    ''' <summary>
    ''' Page counter: the BeginPrint implementations reset it to 0, and each PrintPage call adds 1
    ''' before drawing the page number.
    ''' </summary>
    Private _CurrentPage As Int64
    ''' <summary>
    ''' Items still waiting to print, in order: BasePanel objects mixed with "-PageBreak-" strings.
    ''' It is created on first use by the CurrentPrintList property.
    ''' </summary>
    Private _CurrentPrintList As Collection
    Private _DashboardGrid As DashboardGrid

    Public Sub New(ByVal DashboardGrid As DashboardGrid)
        _DashboardGrid = DashboardGrid
    End Sub

    ''' <summary>
    ''' Raised through OnComplete once a PrintDocument reports EndPrint, after the print list has
    ''' been emptied.
    ''' </summary>
    Public Event Complete(ByVal sender As Object, ByVal e As System.EventArgs)

#Region "Setup Properties"


    Private ReadOnly Property DashboardGrid() As DashboardGrid
        Get
            Return _DashboardGrid
        End Get
    End Property

    Public ReadOnly Property PrintOptions() As PrintOptions
        Get
            ' Settings come from the parent dashboard rather than being held here, so the item
            ' list and fonts changed through this provider stay with the dashboard.
            Return DashboardGrid.ParentDashboard.PrintOptions
        End Get
    End Property

    ''' <summary>
    ''' Renders one page. Whatever is drawn is taken off the front of CurrentPrintList, so the next
    ''' call carries on where this one stopped, and e.HasMorePages decides whether the framework
    ''' calls again.
    ''' </summary>
    Protected Overridable Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)
        Try
            Dim FooterFormat As StringFormat
            Dim CurrentTop As Single
            Dim PageFooterFont As Drawing.Font
            Dim PageFooterHeight As Single
            Dim PrintTitleFont As Font
            Dim PrintTitleHeight As Single


            FooterFormat = New StringFormat
            CurrentTop = CSng(e.MarginBounds.Top)
            PageFooterFont = New Font(PrintOptions.PrintFont.FontFamily, 8.25, System.Drawing.FontStyle.Regular, GraphicsUnit.Point)
            e.PageSettings.Landscape = PrintOptions.IsLandscape
            Dim grfx As Drawing.Graphics = e.Graphics

            ' Incremented before drawing, so the first page shows "Page: 1", and only that page
            ' gets the report title below.
            CurrentPage += 1

            PageFooterHeight = grfx.MeasureString("Page: " & CurrentPage, PageFooterFont).Height
            FooterFormat.Alignment = Drawing.StringAlignment.Far

            ' The page number is right-aligned at the top margin, and the content starts directly
            ' beneath it.
            grfx.DrawString("Page: " & CurrentPage, PageFooterFont, Drawing.Brushes.Black, New Drawing.RectangleF(e.MarginBounds.Left, CurrentTop, e.MarginBounds.Width, PageFooterHeight), FooterFormat)
            CurrentTop += PageFooterHeight

            If CurrentPage = 1 Then
                If PrintOptions.PrintFont Is Nothing Then PrintTitleFont = PageFooterFont Else PrintTitleFont = PrintOptions.PrintFont
                PrintTitleHeight = grfx.MeasureString(PrintOptions.ReportTitle, PrintTitleFont).Height
                FooterFormat.Alignment = StringAlignment.Center
                grfx.DrawString(PrintOptions.ReportTitle, PrintTitleFont, Drawing.Brushes.Black, New Drawing.RectangleF(e.MarginBounds.Left, CurrentTop, e.MarginBounds.Width, PrintTitleHeight), FooterFormat)
                CurrentTop += PrintTitleHeight
            End If

            ' Panels can read this flag through the options passed to them; it is True only while
            ' the first panel of the current page is being drawn.
            PrintOptions.IsFirstPanelOnPage = True
            For Each item In CurrentPrintList
                ' A page-break marker ends the page. It is dropped first, so a break that is the
                ' last item produces no extra blank page.
                If item.ToString = "-PageBreak-" Then
                    CurrentPrintList.Remove(1)
                    If CurrentPrintList.Count > 0 Then e.HasMorePages = True
                    Exit For
                End If
                Dim args As New PrintEventArgs(e.Graphics, CurrentTop, PrintOptions)
                ' A True result means the panel did not finish on this page. It is not removed, so
                ' the next page offers the same panel again.
                If CType(item, BasePanel).BeginPrint(e, args) Then
                    e.HasMorePages = True
                    Exit For
                End If
                ' The panel reports how far down it drew through args.PrintPosition, and the next
                ' panel starts 50 units below that.
                CurrentTop = args.PrintPosition
                ' Items are always handled from the front, so removing index 1 (the Collection is
                ' 1-based) removes the item just drawn.
                CurrentPrintList.Remove(1)
                CurrentTop += 50
                PrintOptions.IsFirstPanelOnPage = False
            Next

            FooterFormat.Alignment = StringAlignment.Far
            ' The date footer goes below the bottom margin, one text height plus 5 units down,
            ' right-aligned.
            CurrentTop = e.MarginBounds.Bottom + (grfx.MeasureString(Now.ToString(), PageFooterFont).Height + 5)
            grfx.DrawString(Now.ToString, PageFooterFont, Drawing.Brushes.Black, New Drawing.RectangleF(e.MarginBounds.Left, CurrentTop, e.MarginBounds.Width, grfx.MeasureString(Now.ToString, PageFooterFont).Height), FooterFormat)
            PageFooterFont.Dispose()


        Catch ex As Exception
            ' Any drawing failure is logged and the rest of the print job is cancelled.
            Logging.WriteToLog(ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Clears the list before raising Complete, so listeners see no leftover items from this run.
    ''' </summary>
    Protected Sub OnComplete(ByVal sender As Object, ByVal e As EventArgs)
        CurrentPrintList.Clear()
        RaiseEvent Complete(sender, e)
    End Sub

    ''' <summary>
    ''' Passed to each panel's BeginPrint. The constructor copies PrintPosition into a field, so the
    ''' page loop reads the updated value back from the PrintPosition property rather than from its
    ''' own variable.
    ''' </summary>
    Public Class PrintEventArgs
        Public Sub New(ByVal Graphics As Drawing.Graphics, ByRef PrintPosition As Single, ByVal PrintOptions As PrintOptions)
            _Graphics = Graphics
            _PrintPosition = PrintPosition
            _PrintOptions = PrintOptions
        End Sub
        Private _Graphics As Drawing.Graphics
        Private _PrintPosition As Single
        Public ReadOnly Property Graphics() As Drawing.Graphics
            Get
                Return _Graphics
            End Get
        End Property

        Public Property PrintPosition() As Single
            Get
                Return _PrintPosition
            End Get
            Set(ByVal value As Single)
                _PrintPosition = value
            End Set
        End Property

        Private _PrintOptions As PrintOptions
        Public ReadOnly Property PrintOptions() As PrintOptions
            Get
                Return _PrintOptions
            End Get
        End Property
    End Class
#End Region

#Region "Print Functions"

    Public ReadOnly Property PrintItems() As ArrayList
        Get
            Return PrintOptions.PrintItems
        End Get
    End Property
    ''' <summary>
    ''' Page-break markers may repeat, but any other ID is added only once. For example, adding "A",
    ''' "-PageBreak-", "A" and "-PageBreak-" gives A, break, break.
    ''' </summary>
    Public Sub AddPrintItem(ByVal Other As String)
        If Other = "-PageBreak-" OrElse PrintItems.Contains(Other) = False Then PrintItems.Add(Other)
    End Sub
    ''' <summary>
    ''' Panels are stored by ID, not as objects, with the same rule against duplicates.
    ''' </summary>
    Public Sub AddPrintItem(ByVal Panel As BasePanel)
        If PrintItems.Contains(Panel.ID) = False Then PrintItems.Add(Panel.ID)
    End Sub

    Public Sub ClearPrintItems()
        PrintItems.Clear()
    End Sub
    ''' <summary>
    ''' When nothing has been chosen, every panel in the grid is added, and because the list belongs
    ''' to the shared options, that selection stays for later prints.
    ''' </summary>
    Public Function Print() As Boolean

        If PrintItems.Count = 0 Then
            For Each I In DashboardGrid.GetAllPanels
                AddPrintItem(I)
            Next
        End If

        CurrentPrintList.Clear()
        ' An ID that no longer matches a panel in the grid (Panel returns Nothing) is skipped
        ' without notice.
        For Each ID As String In PrintItems
            If ID = "-PageBreak-" Then
                ' The field is used directly because the Clear call above, made through the
                ' property, has already created it.
                _CurrentPrintList.Add(ID)
            Else
                Dim I As BasePanel = DashboardGrid.Panel(ID)
                If Not I Is Nothing Then _CurrentPrintList.Add(I)
            End If

        Next
        Return BeginPrint()
    End Function

    ''' <summary>
    ''' Subclasses show their dialog and start the PrintDocument. The page rendering itself comes
    ''' from the shared PrintDoc_PrintPage.
    ''' </summary>
    Protected MustOverride Function BeginPrint() As Boolean


    Public Property CurrentPage() As Int64
        Get
            Return _CurrentPage
        End Get
        Set(ByVal value As Int64)
            _CurrentPage = value
        End Set
    End Property
    Public ReadOnly Property CurrentPrintList() As Collection
        Get
            ' Created on first access, so callers never get Nothing here.
            If _CurrentPrintList Is Nothing Then _CurrentPrintList = New Collection
            Return _CurrentPrintList
        End Get
    End Property
#End Region

End Class
''' <summary>
''' Sends output to a printer chosen in a PrintDialog. It uses one PrintDocument, created in the
''' constructor, for the life of the provider.
''' </summary>
Public Class PrinterPrintProvider
    Inherits PrintProvider

    Private WithEvents PrintDoc As Drawing.Printing.PrintDocument
    Public Sub New(ByVal DashboardGrid As DashboardGrid)
        MyBase.New(DashboardGrid)
        PrintDoc = New PrintDocument

    End Sub
    Protected Overrides Function BeginPrint() As Boolean

        If PrintItems.Count > 0 Then
            ' Reset before every run, so numbering restarts at 1 when the same provider prints
            ' again.
            CurrentPage = 0

            Dim PrintDia As New PrintDialog
            PrintDoc.DefaultPageSettings.Landscape = PrintOptions.IsLandscape
            PrintDia.Document = PrintDoc

            Try
                ' Orientation is set before the dialog and again after OK, so the saved option is
                ' the one the printed pages use.
                If PrintDia.ShowDialog() = DialogResult.OK Then
                    'SET OPTIONS 
                    PrintDoc.DefaultPageSettings.Landscape = PrintOptions.IsLandscape

                    PrintDoc.Print()
                    ' Returns True only after printing has started. A cancel or an exception
                    ' leaves the Boolean default of False.
                    Return True
                Else : Exit Function

                End If


            Catch ex As Exception
                ' Exceptions from the dialog or from printing are shown to the user rather than
                ' logged.
                MsgBox(ex.ToString)
            Finally
                PrintDia.Dispose()
            End Try
        End If
    End Function

    Private Sub PrintDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDoc.EndPrint
        ' EndPrint fires when the document finishes, and OnComplete then clears the print list and
        ' raises Complete.
        OnComplete(Me, New EventArgs)
    End Sub

    Protected Overrides Sub PrintDoc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage

        MyBase.PrintDoc_PrintPage(sender, e)

    End Sub

End Class
''' <summary>
''' Shows the pages in a maximized PrintPreviewDialog. Rendering the preview uses up
''' CurrentPrintList, so a copy of it is kept and put back whenever the document starts again.
''' </summary>
Public Class PrintPreviewPrintProvider
    Inherits PrintProvider

    Private WithEvents PrintDoc As Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Copy of CurrentPrintList taken before the preview, used to refill the list at the start of
    ''' every print run.
    ''' </summary>
    Private _PreviewItems As Collection

    Public Sub New(ByVal DashboardGrid As DashboardGrid)

        MyBase.New(DashboardGrid)

    End Sub

    Protected Overrides Function BeginPrint() As Boolean

        If PrintItems.Count > 0 Then
            ' A new PrintDocument each time. Assigning it to the WithEvents field connects the
            ' Handles methods below.
            PrintDoc = New Drawing.Printing.PrintDocument()
            CurrentPage = 0
            _PreviewItems = New Collection
            For Each item As Object In CurrentPrintList
                _PreviewItems.Add(item)
            Next

            Dim PrintPreview As New System.Windows.Forms.PrintPreviewDialog

            PrintDoc.DefaultPageSettings.Landscape = PrintOptions.IsLandscape

            PrintPreview.Document = PrintDoc
            PrintPreview.StartPosition = FormStartPosition.CenterParent
            PrintPreview.WindowState = FormWindowState.Maximized

            Try
                If PrintPreview.ShowDialog() = DialogResult.OK Then
                    'SET OPTIONS 
                    PrintDoc.DefaultPageSettings.Landscape = PrintOptions.IsLandscape
                    PrintDoc.Print()
                Else : Exit Function

                End If


            Catch ex As Exception
                MsgBox(ex.ToString)
            Finally
                PrintPreview.Dispose()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Also fires after the preview is rendered, which empties CurrentPrintList through OnComplete.
    ''' This is why the copy in _PreviewItems is needed.
    ''' </summary>
    Private Sub PrintDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDoc.EndPrint
        OnComplete(Me, New EventArgs)
    End Sub
    ''' <summary>
    ''' Runs at the start of each rendering pass (preview or printing from the dialog), putting back
    ''' the full list and page 1 so each pass prints everything.
    ''' </summary>
    Private Sub PrintDoc_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDoc.BeginPrint
        CurrentPrintList.Clear()
        For Each item As Object In _PreviewItems
            CurrentPrintList.Add(item)
        Next
        CurrentPage = 0
    End Sub
    Protected Overrides Sub PrintDoc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage
        MyBase.PrintDoc_PrintPage(sender, e)
    End Sub

End Class
''' <summary>
''' Print settings for a dashboard. Fonts fall back to Arial (12 pt for the report, 8.25 pt for
''' text), and GraphSize falls back to "One Half Page" when it is empty.
''' </summary>
Public Class PrintOptions

    Public Property ReportTitle() As String
        Get
            Return _ReportTitle
        End Get
        Set(ByVal value As String)
            _ReportTitle = value
        End Set
    End Property
    Private _ReportTitle As String

    Public Property PrintFont() As Font
        Get
            If _PrintFont Is Nothing Then
                _PrintFont = New Font(New FontFamily("Arial"), 12.0!, FontStyle.Regular, GraphicsUnit.Point)
            End If
            Return _PrintFont
        End Get
        Set(ByVal value As Font)
            _PrintFont = value
        End Set
    End Property
    Private _PrintFont As Font

    Public Property TextFont() As Font
        Get
            If _TextFont Is Nothing Then
                _TextFont = New Font(New FontFamily("Arial"), 8.25, FontStyle.Regular, GraphicsUnit.Point)
            End If
            Return _TextFont
        End Get
        Set(ByVal value As Font)
            _TextFont = value
        End Set
    End Property
    Private _TextFont As Font


    Public Property IsLandscape() As Boolean
        Get
            Return _IsLandscape
        End Get
        Set(ByVal value As Boolean)
            _IsLandscape = value
        End Set
    End Property
    Private _IsLandscape As Boolean

    Public Property ListItemSeparator() As String
        Get
            Return _ListItemSeparator
        End Get
        Set(ByVal value As String)
            _ListItemSeparator = value
        End Set
    End Property
    Private _ListItemSeparator As String

    ''' <summary>
    ''' Ordered panel IDs and "-PageBreak-" markers, created on first read and filled by the
    ''' provider's AddPrintItem.
    ''' </summary>
    Public Property PrintItems() As ArrayList
        Get
            If _PrintItems Is Nothing Then _PrintItems = New ArrayList
            Return _PrintItems
        End Get
        Set(ByVal value As ArrayList)
            _PrintItems = value
        End Set
    End Property
    Private _PrintItems As ArrayList

    Public Property GraphSize() As String
        Get
            If _GraphSize Is Nothing OrElse _GraphSize = "" Then _GraphSize = "One Half Page"
            Return _GraphSize
        End Get
        Set(ByVal value As String)
            _GraphSize = value
        End Set
    End Property
    Private _GraphSize As String

    ''' <summary>
    ''' Set by the page loop: True at the start of each page, False after the first panel on that
    ''' page is done.
    ''' </summary>
    Public Property IsFirstPanelOnPage() As Boolean
        Get
            Return _IsFirstPanelOnPage
        End Get
        Set(ByVal value As Boolean)
            _IsFirstPanelOnPage = value
        End Set
    End Property
    Private _IsFirstPanelOnPage As Boolean

    Public Property FooterText() As String
        Get
            Return _FooterText
        End Get
        Set(ByVal value As String)
            _FooterText = value
        End Set
    End Property
    Private _FooterText As String
    ''' <summary>
    ''' Writes a PrintSettings element with the scalar settings as attributes and the fonts turned
    ''' into strings by SerializeObject. A PrintItems child is written only when there are items.
    ''' </summary>
    Public Sub Serialize(ByVal xw As XmlWriter)


        xw.WriteStartElement("PrintSettings")
        xw.WriteAttributeString("ReportTitle", ReportTitle)
        xw.WriteAttributeString("Landscape", IsLandscape.ToString)
        xw.WriteAttributeString("ReportFont", SerializeObject(PrintFont))
        xw.WriteAttributeString("TextFont", SerializeObject(TextFont))
        xw.WriteAttributeString("ListItemSeparator", ListItemSeparator)
        xw.WriteAttributeString("GraphSize", GraphSize)
        xw.WriteAttributeString("FooterText", FooterText)

        If PrintItems.Count > 0 Then
            xw.WriteStartElement("PrintItems")
            Dim SavedIDS As New ArrayList
            For Each PrintID As String In PrintItems
                ' Empty IDs and repeated panel IDs are skipped, while page breaks may repeat.
                ' Writing stops once more than 100 IDs are saved: with 150 items, the check fails
                ' at Count 101, so at most 101 are written.
                If Not (SavedIDS.Count > 100 OrElse PrintID = "" OrElse (SavedIDS.Contains(PrintID) AndAlso Not PrintID = "-PageBreak-")) Then
                    xw.WriteStartElement("PrintItem")
                    SavedIDS.Add(PrintID)
                    xw.WriteAttributeString("ID", PrintID)
                    xw.WriteEndElement()
                End If
            Next
            xw.WriteEndElement()

        End If
        xw.WriteEndElement()


    End Sub

    ''' <summary>
    ''' Does nothing unless the reader is on a PrintSettings element. It then reads the attributes
    ''' and goes forward through the child elements until the closing PrintSettings tag or the end
    ''' of input.
    ''' </summary>
    Public Sub Deserialize(ByRef reader As XmlReader)
        If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "PrintSettings" Then

            Try
                ' Cleared first, so saved items replace the current ones instead of being added to
                ' them.
                PrintItems.Clear()
                ReportTitle = CType(reader("ReportTitle"), String)
                IsLandscape = CType(reader("Landscape"), Boolean)
                ListItemSeparator = CType(reader("ListItemSeparator"), String)
                GraphSize = CType(reader("GraphSize"), String)
                FooterText = CType(reader("FooterText"), String)

                Try
                    PrintFont = CType(DeserializeObject(reader("ReportFont")), Font)
                Catch
                    ' If the stored font cannot be restored, it is set to Nothing, so the getter
                    ' later gives the Arial default.
                    PrintFont = Nothing
                End Try

                Try
                    TextFont = CType(DeserializeObject(reader("TextFont")), Font)
                Catch
                    TextFont = Nothing
                End Try

                Do
                    reader.Read()
                    If reader.NodeType = XmlNodeType.Element Then
                        Dim ElementName As String
                        ElementName = reader.LocalName
                        If ElementName = "PrintItems" Then

                            ' PrintItem elements are written as empty elements, so this loop
                            ' collects each ID until it reaches the closing PrintItems tag.
                            Do
                                reader.Read()
                                If reader.NodeType = XmlNodeType.Element Then
                                    Dim ListItemName As String
                                    ListItemName = reader.LocalName
                                    If ListItemName = "PrintItem" Then
                                        PrintItems.Add(reader("ID"))
                                    End If
                                End If
                            Loop While (reader.NodeType <> XmlNodeType.EndElement OrElse reader.LocalName <> "PrintItem") AndAlso reader.LocalName <> "PrintItems"
                        End If
                    End If

                Loop While reader.NodeType <> XmlNodeType.None AndAlso (reader.NodeType <> XmlNodeType.EndElement OrElse reader.LocalName <> "PrintSettings")
            Catch ex As Exception
                ' A failure part-way through is logged. Settings already read stay set, and the
                ' item list stays as far as it was filled.
                Logging.WriteToLog(ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            End Try
        End If
    End Sub

End Class
