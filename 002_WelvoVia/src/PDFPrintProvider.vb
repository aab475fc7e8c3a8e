' Exports the dashboard to PDF by having the base print provider draw each page onto an in-memory
' bitmap, saving that as a temporary image file, and placing it full-page in a document built by a
' COM PDF component. BeginPrint sets up Letter page and margin rectangles, creates and starts the
' engine, and settles the file name, asking with a save dialog when none is set. It then deletes
' any existing file, begins the document and calls PrintDoc_PrintPage directly, without a
' PrintDocument. The shared PDF field means PrintDoc_PrintPage depends on BeginPrint having
' created and begun the document.
Imports System.IO
Imports System.Drawing.Printing

Public Class PDFPrintProvider
    Inherits PrintProvider
    ''' <summary>
    ''' Created in BeginPrint and written to by PrintDoc_PrintPage, which also ends the document.
    ''' </summary>
    Dim PDF As PDFCreatorPilot3Lib.PDFDocument3  'Class, ActiveX-Komponente: PDF-Dokument

    ''' <summary>
    ''' When this is empty, BeginPrint fills it from a save dialog, and the chosen name stays set
    ''' for later exports.
    ''' </summary>
    Public Property PDFFilename() As String
        Get
            Return _PDFFilename
        End Get
        Set(ByVal Value As String)
            _PDFFilename = Value
        End Set
    End Property
    Dim _PDFFilename As String

    ''' <summary>
    ''' Passed to the PDF component's AutoLaunch before the document is begun.
    ''' </summary>
    Public Property OpenWhenDone() As Boolean
        Get
            Return _OpenWhenDone
        End Get
        Set(ByVal Value As Boolean)
            _OpenWhenDone = Value
        End Set
    End Property
    Dim _OpenWhenDone As Boolean

	Public Sub New(ByVal DashboardGrid As DashboardGrid)
		MyBase.New(DashboardGrid)
	End Sub

    Protected Overrides Function BeginPrint() As Boolean
        ' The values are in hundredths of an inch: the page is 850 by 1100 (Letter), and the first
        ' rectangle, passed as the margin bounds, leaves 100 (one inch) on every side.
        Dim pb1 As New Rectangle(100, 100, 650, 900) 'Outerfield
        Dim pb2 As New Rectangle(0, 0, 850, 1100) 'Innerfield

        'test for landscape
        If Me.PrintOptions.IsLandscape Then
            pb1 = New Rectangle(100, 100, 900, 650) 'Outerfield
            pb2 = New Rectangle(0, 0, 1100, 850) 'Innerfield
        End If

        'for custom’s sake we create an Argument-PrinterPage
        Dim ppea As New PrintPageEventArgs(Nothing, pb1, pb2, New PageSettings)

        'initializing the PDF-Engine
        Try
            PDF = New PDFCreatorPilot3Lib.PDFDocument3Class        'Neuen PDF-Arbeitsspeicher anlegen
        Catch e As Exception
            Logging.WriteToLog("Could not load PDF creator COM object.  " & e.ToString, Logging.DiagnosticLevel.ErrorLog)
            Exit Function
        End Try
        PDF.StartEngine("licensee@example.com", "YOUR-LICENSE-KEY")     'PDF-Engine starten
        ' Cancelling the dialog ends the export before any file is touched.
        If PDFFilename = "" Then
            Dim SaveFileName As New System.Windows.Forms.SaveFileDialog
            SaveFileName.AddExtension = True
            SaveFileName.DefaultExt = "pdf"
            SaveFileName.Filter = "PDF|*.pdf"
            SaveFileName.InitialDirectory = [Environment].GetFolderPath([Environment].SpecialFolder.Desktop)
            Dim result As System.Windows.Forms.DialogResult = SaveFileName.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                PDFFilename = SaveFileName.FileName
            Else
                Exit Function
            End If
        End If

        'Check if File is existing
        If File.Exists(PDFFilename) Then
            Try
                File.Delete(PDFFilename) 'If File exist, delete
            Catch ioe As IOException
                Logging.WriteToLog("Error printing to pdf: " & ioe.ToString, Logging.DiagnosticLevel.ErrorLog)
                Exit Function
            End Try
        End If

        PDF.FileName = PDFFilename
        PDF.AutoLaunch = Me.OpenWhenDone
        Try
            PDF.BeginDoc()
        Catch e As Exception
            Logging.WriteToLog("Error printing to pdf: " & e.ToString, Logging.DiagnosticLevel.ErrorLog)
            Exit Function
        End Try
        ' Pages are produced by this direct call rather than by a PrintDocument's events.
        PrintDoc_PrintPage(Nothing, ppea)
    End Function

    Protected Overrides Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Do

            ' One pixel per hundredth of an inch, so a portrait page is 850 by 1100 pixels.
            Dim outputbitmap As New System.Drawing.Bitmap(e.PageBounds.Width, e.PageBounds.Height)

            Dim g As Graphics = Graphics.FromImage(outputbitmap)

            g.Clear(Color.White)

            ' Fresh arguments carry the bitmap graphics, so the base renderer draws into the
            ' bitmap; they also start with HasMorePages cleared.
            e = New PrintPageEventArgs(g, e.MarginBounds, e.PageBounds, New PageSettings)

            MyBase.PrintDoc_PrintPage(sender, e)
            g.Dispose()

            Try

                ' Each page gets its own temporary file named after CurrentPage, and the file is
                ' removed once it has been placed in the PDF.
                outputbitmap.Save(System.IO.Path.GetTempPath & "\dashprint" & CurrentPage & ".bmp", System.Drawing.Imaging.ImageFormat.Jpeg)
                outputbitmap.Dispose()

                Application.DoEvents()

                PDF.PDFPAGE_Size = PDFCreatorPilot3Lib.TxPDFPageSize.TxPDFP_Letter
                If Me.PrintOptions.IsLandscape Then
                    PDF.PDFPAGE_Orientation = PDFCreatorPilot3Lib.TxPDFPageOrientation.TxPDFO_Landscape
                Else
                    PDF.PDFPAGE_Orientation = PDFCreatorPilot3Lib.TxPDFPageOrientation.TxPDFO_Portrait
                End If

                ' The image is looked up below by CurrentPage − 1, so exactly one image must be
                ' added per page, in page order.
                Dim i As Integer = PDF.AddImageFromFilename(System.IO.Path.GetTempPath & "\dashprint" & CurrentPage & ".bmp", PDFCreatorPilot3Lib.TxImageCompressionType.TxPDF_LZW) 'Datei 

                ' The image is stretched from the origin across the whole PDF page width and
                ' height.
                PDF.PDFPAGE_ShowImage(CInt(CurrentPage - 1), 0, 0, PDF.PDFPAGE_Width, PDF.PDFPAGE_Height, 0) ' LeftIndent, RightIndent

                ' Each further page is handled by a recursive call followed by Return, so EndDoc
                ' and OnComplete run once, in the innermost call.
                If e.HasMorePages Then
                    PDF.NewPage()
                    e.HasMorePages = False

                    File.Delete(System.IO.Path.GetTempPath & "\dashprint" & CurrentPage & ".bmp")
                    PrintDoc_PrintPage(Nothing, e)
                    Return
                End If

                File.Delete(System.IO.Path.GetTempPath & "\dashprint" & CurrentPage & ".bmp")
            Catch ioe As IOException
                Logging.WriteToLog("Error printing to pdf: " & ioe.ToString, Logging.DiagnosticLevel.ErrorLog)
            Catch ex As Exception
                Logging.WriteToLog("Error printing to pdf: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            End Try

        Loop While e.HasMorePages

        ' Closing the document writes the file.
        PDF.EndDoc()

        OnComplete(Me, New System.EventArgs())
    End Sub

End Class
