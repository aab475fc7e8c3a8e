' Part of the Infragistics.Documents stand-in: writes laid-out report pages as a small PDF 1.4 file
' (Helvetica texts clipped to their boxes, filled boxes, lines, and images as JPEG).
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Infragistics.Documents.Report

    Friend NotInheritable Class PdfWriter

        ''' <summary>Objects 1-4 are the catalog, the page tree and the two fonts; images and pages follow.</summary>
        Friend Shared Sub Write(ByVal fileName As String, ByVal pages As List(Of ProjectionPage))
            Dim objects As New List(Of Byte()) From {Nothing, Nothing, Nothing, Nothing}
            Dim imageIds As New Dictionary(Of System.Drawing.Image, Integer)
            Dim pageIds As New List(Of Integer)
            For Each page In pages
                Dim used As New HashSet(Of Integer)
                Dim content = Latin1(PageContent(page, objects, imageIds, used))
                objects.Add(Concat(Latin1("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf), content, Latin1(vbLf & "endstream")))
                Dim contentId = objects.Count
                Dim images = String.Concat(used.Select(Function(id) " /Im" & id & " " & id & " 0 R"))
                objects.Add(Latin1("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & Num(page.Width) & " " & Num(page.Height) & "]" &
                                   " /Resources << /Font << /F1 3 0 R /F2 4 0 R >> /XObject <<" & images & " >> >> /Contents " & contentId & " 0 R >>"))
                pageIds.Add(objects.Count)
            Next
            objects(0) = Latin1("<< /Type /Catalog /Pages 2 0 R >>")
            objects(1) = Latin1("<< /Type /Pages /Kids [" & String.Join(" ", pageIds.Select(Function(id) id & " 0 R")) & "] /Count " & pageIds.Count & " >>")
            ' Every text is set in Helvetica, or Helvetica-Bold when the font is bold, whatever
            ' family or italic style the report asked for, whereas Infragistics renders text in
            ' the report's own fonts.
            objects(2) = Latin1("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
            objects(3) = Latin1("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>")
            Using file As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Dim offsets As New List(Of Long)
                WriteBytes(file, Latin1("%PDF-1.4" & vbLf))
                For i As Integer = 0 To objects.Count - 1
                    offsets.Add(file.Position)
                    WriteBytes(file, Concat(Latin1((i + 1) & " 0 obj" & vbLf), objects(i), Latin1(vbLf & "endobj" & vbLf)))
                Next
                Dim xref = file.Position
                Dim table As New StringBuilder("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each offset In offsets
                    table.Append(offset.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                table.Append("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                WriteBytes(file, Latin1(table.ToString()))
            End Using
        End Sub

        Private Shared Function PageContent(ByVal page As ProjectionPage, ByVal objects As List(Of Byte()), ByVal imageIds As Dictionary(Of System.Drawing.Image, Integer), ByVal used As HashSet(Of Integer)) As String
            Dim sb As New StringBuilder
            Dim h = page.Height
            For Each op In page.Ops
                Dim r = op.Rect
                Select Case op.Kind
                    Case DrawKind.Fill
                        sb.Append(Rgb(op.Color) & " rg " & Num(r.X) & " " & Num(h - r.Bottom) & " " & Num(r.Width) & " " & Num(r.Height) & " re f" & vbLf)
                    Case DrawKind.Line
                        sb.Append(Rgb(op.Color) & " RG 0.5 w " & Num(r.Left) & " " & Num(h - r.Top) & " m " & Num(r.Right) & " " & Num(h - r.Bottom) & " l S" & vbLf)
                    Case DrawKind.Image
                        Dim id As Integer
                        If Not imageIds.TryGetValue(op.Image, id) Then
                            objects.Add(ImageObject(op.Image))
                            id = objects.Count
                            imageIds.Add(op.Image, id)
                        End If
                        used.Add(id)
                        sb.Append("q " & Num(r.Width) & " 0 0 " & Num(r.Height) & " " & Num(r.X) & " " & Num(h - r.Bottom) & " cm /Im" & id & " Do Q" & vbLf)
                    Case DrawKind.Text
                        Dim size = op.Font.SizeInPoints
                        Dim x = r.X
                        If op.Align <> StringAlignment.Near Then
                            Dim room = r.Width - PageBuilder.TextWidth(op.Text, op.Font)
                            x += If(op.Align = StringAlignment.Center, room / 2, room)
                        End If
                        sb.Append("q " & Num(r.X) & " " & Num(h - r.Bottom) & " " & Num(r.Width) & " " & Num(r.Height) & " re W n BT /" &
                                  If(op.Font.Bold, "F2 ", "F1 ") & Num(size) & " Tf " & Rgb(op.Color) & " rg " & Num(x) & " " & Num(h - r.Y - size * 0.9F) &
                                  " Td (" & Escape(op.Text) & ") Tj ET Q" & vbLf)
                End Select
            Next
            Return sb.ToString()
        End Function

        ''' <summary>The image on white (PDF gets no transparency here), as a JPEG XObject.</summary>
        Private Shared Function ImageObject(ByVal image As System.Drawing.Image) As Byte()
            Using flat As New Bitmap(Math.Max(1, image.Width), Math.Max(1, image.Height), Imaging.PixelFormat.Format24bppRgb), ms As New MemoryStream
                Using g = System.Drawing.Graphics.FromImage(flat)
                    g.Clear(Color.White)
                    g.DrawImage(image, 0, 0, flat.Width, flat.Height)
                End Using
                flat.Save(ms, Imaging.ImageFormat.Jpeg)
                Dim jpeg = ms.ToArray()
                Return Concat(Latin1("<< /Type /XObject /Subtype /Image /Width " & flat.Width & " /Height " & flat.Height &
                                     " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & jpeg.Length & " >>" & vbLf & "stream" & vbLf),
                              jpeg, Latin1(vbLf & "endstream"))
            End Using
        End Function

        Private Shared Function Escape(ByVal text As String) As String
            Dim sb As New StringBuilder
            For Each c In text
                Select Case c
                    Case "\"c, "("c, ")"c : sb.Append("\"c).Append(c)
                    ' Characters below 32 or above 255 become '?', so text outside Latin-1 is lost
                    ' in this stub, unlike Infragistics, whose PDF output carries Unicode text.
                    Case Else : sb.Append(If(AscW(c) < 32 OrElse AscW(c) > 255, "?"c, c))
                End Select
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Rgb(ByVal c As Color) As String
            Return Num(c.R / 255.0F) & " " & Num(c.G / 255.0F) & " " & Num(c.B / 255.0F)
        End Function

        Private Shared Function Num(ByVal value As Single) As String
            Return value.ToString("0.###", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>One byte per character (the texts are already limited to Latin-1).</summary>
        Private Shared Function Latin1(ByVal text As String) As Byte()
            Return text.Select(Function(c) CByte(Math.Min(AscW(c), 255))).ToArray()
        End Function

        Private Shared Function Concat(ByVal ParamArray parts As Byte()()) As Byte()
            Return parts.SelectMany(Function(p) p).ToArray()
        End Function

        Private Shared Sub WriteBytes(ByVal stream As Stream, ByVal bytes As Byte())
            stream.Write(bytes, 0, bytes.Length)
        End Sub
    End Class

End Namespace
