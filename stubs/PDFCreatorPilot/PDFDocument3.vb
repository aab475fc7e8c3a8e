' Stand-in for the PDFCreatorPilot3 COM library (PDFDocument3): pages hold images placed from image
' files, and EndDoc writes them to FileName as a plain PDF (each image embedded as JPEG), opening it
' afterwards when AutoLaunch is set.
Imports System.IO
Imports System.Text

Namespace PDFCreatorPilot3Lib

    Public Enum TxPDFPageSize
        TxPDFP_A4
        TxPDFP_Letter
    End Enum

    Public Enum TxPDFPageOrientation
        TxPDFO_Portrait
        TxPDFO_Landscape
    End Enum

    Public Enum TxImageCompressionType
        TxPDF_LZW
    End Enum

    Public Class PDFDocument3
        Public Property FileName As String
        Public Property AutoLaunch As Boolean

        Private Class Page
            Public Size As TxPDFPageSize
            Public Orientation As TxPDFPageOrientation
            ' Image index and the place it is shown at, in points from the top left.
            Public Shows As New List(Of Tuple(Of Integer, RectangleF))
        End Class

        Private ReadOnly Pages As New List(Of Page)
        Private ReadOnly Jpegs As New List(Of Byte())
        Private ReadOnly Sizes As New List(Of Size)

        ''' <summary>Nothing to start: the stand-in needs no engine.</summary>
        Public Sub StartEngine(ByVal Licensee As String, ByVal Key As String)
        End Sub

        Public Sub BeginDoc()
            Pages.Clear()
            Jpegs.Clear()
            Sizes.Clear()
            NewPage()
        End Sub

        Public Sub NewPage()
            Pages.Add(New Page)
        End Sub

        Public Property PDFPAGE_Size As TxPDFPageSize
            Get
                Return Pages(Pages.Count - 1).Size
            End Get
            Set(ByVal value As TxPDFPageSize)
                Pages(Pages.Count - 1).Size = value
            End Set
        End Property

        Public Property PDFPAGE_Orientation As TxPDFPageOrientation
            Get
                Return Pages(Pages.Count - 1).Orientation
            End Get
            Set(ByVal value As TxPDFPageOrientation)
                Pages(Pages.Count - 1).Orientation = value
            End Set
        End Property

        ''' <summary>The page's size in points (A4 or Letter), turned for landscape.</summary>
        Private Shared Function Points(ByVal Page As Page) As Size
            Dim s As Size = If(Page.Size = TxPDFPageSize.TxPDFP_Letter, New Size(612, 792), New Size(595, 842))
            Return If(Page.Orientation = TxPDFPageOrientation.TxPDFO_Landscape, New Size(s.Height, s.Width), s)
        End Function

        Public ReadOnly Property PDFPAGE_Width As Integer
            Get
                Return Points(Pages(Pages.Count - 1)).Width
            End Get
        End Property

        Public ReadOnly Property PDFPAGE_Height As Integer
            Get
                Return Points(Pages(Pages.Count - 1)).Height
            End Get
        End Property

        ''' <summary>Reads the image now (the caller may delete the file) and returns its index.</summary>
        Public Function AddImageFromFilename(ByVal ImageFile As String, ByVal Compression As TxImageCompressionType) As Integer
            ' The Compression argument is ignored in this stub: every image is re-encoded and
            ' stored as JPEG, so the PDF holds lossy copies even when LZW is asked for, unlike the
            ' library, which applies the requested compression.
            Using source As New MemoryStream(File.ReadAllBytes(ImageFile)), img As Image = Image.FromStream(source), bmp As New Bitmap(img), jpeg As New MemoryStream
                bmp.Save(jpeg, Imaging.ImageFormat.Jpeg)
                Jpegs.Add(jpeg.ToArray())
                Sizes.Add(bmp.Size)
            End Using
            Return Jpegs.Count - 1
        End Function

        Public Sub PDFPAGE_ShowImage(ByVal ImageIndex As Integer, ByVal X As Double, ByVal Y As Double, ByVal Width As Double, ByVal Height As Double, ByVal Angle As Double)
            ' Angle is ignored in this stub, so each image is drawn unrotated in its rectangle,
            ' whereas the library rotates the image by that angle.
            Pages(Pages.Count - 1).Shows.Add(Tuple.Create(ImageIndex, New RectangleF(CSng(X), CSng(Y), CSng(Width), CSng(Height))))
        End Sub

        ''' <summary>Writes the PDF: catalog, page tree, the images, then each page and its content.</summary>
        Public Sub EndDoc()
            Dim pdf As New MemoryStream
            Dim offsets As New Dictionary(Of Integer, Long)
            Dim Put = Sub(text As String)
                          Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
                          pdf.Write(bytes, 0, bytes.Length)
                      End Sub
            Dim StartObject = Sub(number As Integer)
                                  offsets(number) = pdf.Position
                                  Put(number & " 0 obj" & vbLf)
                              End Sub
            Dim firstPage As Integer = 3 + Jpegs.Count
            Put("%PDF-1.4" & vbLf)
            StartObject(1)
            Put("<< /Type /Catalog /Pages 2 0 R >>" & vbLf & "endobj" & vbLf)
            StartObject(2)
            Dim kids As New StringBuilder
            For p As Integer = 0 To Pages.Count - 1
                kids.Append(firstPage + 2 * p & " 0 R ")
            Next
            Put("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & Pages.Count & " >>" & vbLf & "endobj" & vbLf)
            For i As Integer = 0 To Jpegs.Count - 1
                StartObject(3 + i)
                Put("<< /Type /XObject /Subtype /Image /Width " & Sizes(i).Width & " /Height " & Sizes(i).Height &
                    " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & Jpegs(i).Length & " >>" & vbLf & "stream" & vbLf)
                pdf.Write(Jpegs(i), 0, Jpegs(i).Length)
                Put(vbLf & "endstream" & vbLf & "endobj" & vbLf)
            Next
            For p As Integer = 0 To Pages.Count - 1
                Dim w As Integer = Points(Pages(p)).Width
                Dim h As Integer = Points(Pages(p)).Height
                Dim content As New StringBuilder, images As New StringBuilder
                For Each show In Pages(p).Shows
                    Dim r As RectangleF = show.Item2
                    content.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "q {0} 0 0 {1} {2} {3} cm /Im{4} Do Q" & vbLf, r.Width, r.Height, r.X, h - r.Y - r.Height, show.Item1))
                    images.Append("/Im" & show.Item1 & " " & 3 + show.Item1 & " 0 R ")
                Next
                StartObject(firstPage + 2 * p)
                Put("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & w & " " & h & "] /Resources << /XObject << " & images.ToString() &
                    ">> >> /Contents " & firstPage + 2 * p + 1 & " 0 R >>" & vbLf & "endobj" & vbLf)
                StartObject(firstPage + 2 * p + 1)
                Put("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content.ToString() & vbLf & "endstream" & vbLf & "endobj" & vbLf)
            Next
            Dim xref As Long = pdf.Position
            Put("xref" & vbLf & "0 " & offsets.Count + 1 & vbLf & "0000000000 65535 f " & vbLf)
            For n As Integer = 1 To offsets.Count
                Put(offsets(n).ToString("0000000000") & " 00000 n " & vbLf)
            Next
            Put("trailer" & vbLf & "<< /Size " & offsets.Count + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            File.WriteAllBytes(FileName, pdf.ToArray())
            If AutoLaunch Then
                Try
                    Process.Start(FileName)
                Catch ex As Exception
                    Console.WriteLine("PDF stand-in: could not open " & FileName & ": " & ex.Message)
                End Try
            End If
        End Sub
    End Class

    Public Class PDFDocument3Class
        Inherits PDFDocument3
    End Class

End Namespace
